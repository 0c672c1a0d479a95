Imports Pdv.Model
Imports System.Data.OleDb

Namespace Pdv.DAO
''' <summary>
''' Queries the retirada table through ConnectionString. The list queries go through consultar, and
''' the open-balance total goes through ConsultarTotal. Both share the MyDR reader and cmd.
''' </summary>
Public Class Retira
    ''' <summary>
    ''' Returns every retirada row of the client as a list of Model.Retira, or Nothing if there are
    ''' none.
    ''' </summary>
    Public Function ConsultarRetiraporCliente(ByVal código As String)
        MySql = "select * from retirada where  cliente= ?"

        Return consultar(MySql, código)
    End Function
    Public Function ConsultarRetiraporClienteEmAberto(ByVal código As String)
        ' Sums qte*valor over the client's rows whose flag is not 'P'. For example, open rows (qte
        ' 2, valor 10) and (qte 1, valor 5) give 25. Rows with a NULL flag do not satisfy <> under
        ' SQL comparison rules and are left out.
        MySql = "select sum(qte*valor) as total from retirada where flag<>'P' and  cliente= ?"

        Return ConsultarTotal(MySql, código)
    End Function
    Public Function ConsultarRetiraPorPeríodo(ByVal cliente As String, ByVal período As String)
        ' período is pasted as raw SQL after the bound client condition. It must continue the
        ' where clause, for example starting with "and". Only cliente is a parameter.
        MySql = "select * from retirada where cliente= ? " & período

        Return consultar(MySql, cliente)
    End Function
    Public Function ConsultarRetiraPorPeríodoTodos(ByVal período As String)
        ' Here período is the entire where condition. No parameters are bound.
        MySql = "select * from retirada where " & período

        Return consultar(MySql)
    End Function
    Public Function ConsultarRetiraPorPedido(ByVal número As String)
        MySql = "select * from retirada where pedido =?"

        Return consultar(MySql, número)
    End Function
    Public Function ConsultarRetiraPorPedidoProduto(ByVal número As String, ByVal Produto As String)
        ' Arguments are bound in the order pedido, then produto.
        MySql = "select * from retirada where pedido =? and produto=?"

        Return consultar(MySql, número, Produto)
    End Function
    ''' <summary>
    ''' Reads only the first row's total column. It returns 0 when there is no row or when SUM
    ''' yields NULL, as it does when nothing matches. On an error it shows a message and returns
    ''' Nothing.
    ''' </summary>
    Private Function ConsultarTotal(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' AndAlso keeps the total column from being read when Read finds no row.
            If MyDR.Read AndAlso Not IsDBNull(MyDR("total")) Then
                Return MyDR("total")
            Else
                Return 0
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens a new connection, binds arguments by position with Nothing sent as "", and collects
    ''' every row through AtualizaCampos. It returns Nothing when the result is empty or an error
    ''' occurs.
    ''' </summary>
    Private Function consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' An empty result yields Nothing, not an empty list.
            If MyDR.HasRows Then
                Dim listagem As New List(Of Model.Retira)
                While MyDR.Read
                    listagem.Add(AtualizaCampos())
                End While

                Return listagem
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a Model.Retira from the reader's current row. cliente and pedido are read without a
    ''' null check. Null numeric columns become 0, null text becomes "", and null data, hora and
    ''' pagto become Nothing.
    ''' </summary>
    Private Function AtualizaCampos()
        Dim linhadefatura As New Model.Retira
        linhadefatura.cliente = MyDR("cliente")
        linhadefatura.pedido = MyDR("pedido")
        If IsDBNull(MyDR("produto")) Then
            linhadefatura.produto = ""
        Else
            linhadefatura.produto = MyDR("produto")
        End If
        If IsDBNull(MyDR("lançamento")) Then
            linhadefatura.lançamento = 0
        Else
            linhadefatura.lançamento = MyDR("lançamento")
        End If
        If IsDBNull(MyDR("referência")) Then
            linhadefatura.referência = ""
        Else
            linhadefatura.referência = MyDR("referência")
        End If
        If IsDBNull(MyDR("qte")) Then
            linhadefatura.qte = 0
        Else
            linhadefatura.qte = MyDR("qte")
        End If
        If IsDBNull(MyDR("data")) Then
            linhadefatura.data = Nothing
        Else
            linhadefatura.data = MyDR("data")
        End If
        If IsDBNull(MyDR("hora")) Then
            linhadefatura.hora = Nothing
        Else
            linhadefatura.hora = MyDR("hora")
        End If
        If IsDBNull(MyDR("valor")) Then
            linhadefatura.valor = 0
        Else
            linhadefatura.valor = MyDR("valor")
        End If

        If IsDBNull(MyDR("vendedor")) Then
            linhadefatura.vendedor = 0
        Else
            linhadefatura.vendedor = MyDR("vendedor")
        End If
        If IsDBNull(MyDR("flag")) Then
            linhadefatura.flag = ""
        Else
            linhadefatura.flag = MyDR("flag")
        End If
        If IsDBNull(MyDR("desconto")) Then
            linhadefatura.desconto = 0
        Else
            linhadefatura.desconto = MyDR("desconto")
        End If
        If IsDBNull(MyDR("acrescimo")) Then
            linhadefatura.acrescimo = 0
        Else
            linhadefatura.acrescimo = MyDR("acrescimo")
        End If
        If IsDBNull(MyDR("pagto")) Then
            linhadefatura.pagto = Nothing
        Else
            linhadefatura.pagto = MyDR("pagto")
        End If
        Return linhadefatura
    End Function
End Class
End Namespace
