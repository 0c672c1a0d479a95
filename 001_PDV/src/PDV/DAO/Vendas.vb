Imports System.Data.OleDb
Imports Pdv.Model

Namespace Pdv.DAO
''' <summary>
''' Reads and runs commands against the vendas data through ConnectionStringSaldo. Single-row
''' lookups use consultar, date lists use ConsultarLista, and free SQL goes through Executar.
''' </summary>
Public Class Vendas
    Public Function consultarVendaPorRGM(ByVal RGM As Double)
        ' RGM is written into the SQL text rather than bound. Only the first matching sale is
        ' returned.
        MySql = "select * from vendas where a_rgm= " & RGM

        Return consultar(MySql)


    End Function
    Public Function consultarVendaPorProduto(ByVal produto As String)
        ' Returns just the first sale of the product, or Nothing.
        MySql = "select * from vendas where produto= ?"

        Return consultar(MySql, produto)


    End Function

    Public Function consultarListaData(ByVal data As Date)
        MySql = " select * from vendas where data >= ? and data < ?"

        ' The range is half-open over one calendar day. A value at 14:30 becomes midnight of that
        ' day up to, but not including, midnight of the next, so every time within the day
        ' matches.
        Return ConsultarLista(MySql, data.Date, data.Date.AddDays(1))
    End Function
    Public Function EcetutarConsulta(ByVal Mysql As String)
        Return Executar(Mysql)
    End Function
    ''' <summary>
    ''' Runs the statement as a non-query. It returns True on success whatever the affected-row
    ''' count, and Nothing after showing the error message.
    ''' </summary>
    Public Function Executar(ByVal mysql As String)
        ConexaoSQL = New OleDbConnection(ConnectionStringSaldo)
        cmd = New OleDbCommand(mysql, ConexaoSQL)
        Try
            cmd.Connection.Open()
            Dim i As Integer = cmd.ExecuteNonQuery
            Return True
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If ConexaoSQL.State = ConnectionState.Open Then
                ConexaoSQL.Close()
            End If
        End Try
    End Function
    Private Function consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        ConexaoSQL = New OleDbConnection(ConnectionStringSaldo)
        cmd = New OleDbCommand(mysql, ConexaoSQL)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If MyDR.Read Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If ConexaoSQL.State = ConnectionState.Open Then
                ConexaoSQL.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Parameters are bound as given, without replacing Nothing, so the Date values keep their
    ''' type. It returns a list, Nothing for no rows, or Nothing after a caught error.
    ''' </summary>
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray parametros() As Object) As List(Of Model.Vendas)
        ConexaoSQL = New OleDbConnection(ConnectionStringSaldo)
        cmd = New OleDbCommand(mysql, ConexaoSQL)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", parametro)
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            Dim listagem As New List(Of Model.Vendas)

            If MyDR.HasRows Then
                While MyDR.Read()
                    ws_erro = 0
                    listagem.Add(AtualizaCampos())
                End While
                Return listagem
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
        Finally
            If ConexaoSQL.State = ConnectionState.Open Then
                ConexaoSQL.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' All seven columns are read without null checks, so a DBNull in any of them raises an error
    ''' inside the calling query's Catch.
    ''' </summary>
    Private Function AtualizaCampos()
        Return New Model.Vendas With {
            .a_rgm = MyDR("a_rgm"),
            .pedido = MyDR("pedido"),
            .produto = MyDR("produto"),
            .descrição = MyDR("descrição"),
            .data = MyDR("data"),
            .qtde = MyDR("qtde"),
            .valor = MyDR("valor")
        }
    End Function

End Class
End Namespace
