' Reads company records from the database behind ConnectionStringEmpresa: one by código or by
' fantasia, or the list of those whose ativo is empty or 'S'. Each public method puts its SQL in
' MySql and passes it to Consultar for a single record or ConsultarLista for many. Both open a new
' connection on ConexaoEmpresa and read through the shared cmd and MyDR, and AtualizaCampos maps
' the reader's current row to a Model.Empresa, filling defaults for null columns. Failures are
' shown in a message box and returned as Nothing, which also stands for no rows.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Empresa

    ''' <summary>
    ''' The código is bound to the ? placeholder as text, and only the first matching row comes
    ''' back.
    ''' </summary>
    Public Function ConsultarEmpresaPorCódigo(códigodaEmpresa As String)
        CaixaModulo.MySql = "select * from Empresa where código= ?"
        Return Consultar(MySql, códigodaEmpresa)

    End Function

    Public Function ConsultarEmpresaPorFantasia(fantasia As String)
        MySql = "select * from Empresa where fantasia= ?"
        Return Consultar(MySql, fantasia)

    End Function

    Public Function ConsultarListaDeEmpresas()
        ' A company with ativo NULL counts as active, so only rows holding some value other than
        ' 'S' are left out.
        MySql = "select * from Empresa where ativo is NULL or ativo ='S' "
        Return ConsultarLista(MySql)
    End Function

    ''' <summary>
    ''' Each argument is added in order under the name ?, because OleDb binds placeholders by
    ''' position; Nothing becomes an empty string. For ConsultarEmpresaPorFantasia("Loja") the query
    ''' matches fantasia = 'Loja' and returns the first such row.
    ''' </summary>
    Private Function Consultar(mysql As String, ParamArray parametros() As Object)

        ConexaoEmpresa = New OleDbConnection(ConnectionStringEmpresa)
        cmd = New OleDbCommand(mysql, ConexaoEmpresa)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            'abre conexao com o banco
            cmd.Connection.Open()


            'cria a dataReader passando pra ela o comando a ser executado no banco
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            'if ternario caso seja encontrado algo na consulta
            If MyDR.Read Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            ' Returning Nothing here means a connection or SQL error looks the same to the caller
            ' as a missing company.
            Return Nothing
        Finally
            If ConexaoEmpresa.State = ConnectionState.Open Then
                ConexaoEmpresa.Close()
            End If
        End Try
    End Function

    Private Function ConsultarLista(mysql As String)

        ConexaoEmpresa = New OleDbConnection(ConnectionStringEmpresa)
        cmd = New OleDbCommand(mysql, ConexaoEmpresa)
        Try
            'abre conexao com o banco
            cmd.Connection.Open()

            'cria a dataReader passando pra ela o comando a ser executado no banco
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            'if ternario caso seja encontrado algo na consulta
            If MyDR.HasRows Then
                ' The list is built only when the reader has rows; with none, the method returns
                ' Nothing instead of an empty list.
                Dim Lista As New List(Of Model.Empresa)

                While MyDR.Read
                    Lista.Add(AtualizaCampos())

                End While

                Return Lista
            Else
                Return Nothing

            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If ConexaoEmpresa.State = ConnectionState.Open Then
                ConexaoEmpresa.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps the current MyDR row field by field and assumes Read already returned True. The código
    ''' and Empresa columns are copied as read, without the null check the other columns get.
    ''' </summary>
    Private Function AtualizaCampos() As Object
        Dim emp As New Model.Empresa

        emp.Código = MyDR("código")
        emp.m = MyDR("Empresa")

        If IsDBNull(MyDR("cgc")) Then
            emp.cgc = ""
        Else
            emp.cgc = MyDR("cgc")
        End If

        If IsDBNull(MyDR("IEstadual")) Then
            emp.IEstadual = ""
        Else
            emp.IEstadual = MyDR("IEstadual")
        End If

        If IsDBNull(MyDR("Endereço")) Then
            emp.Endereço = ""
        Else
            emp.Endereço = MyDR("Endereço")
        End If

        If IsDBNull(MyDR("Numero")) Then
            emp.Numero = ""
        Else
            emp.Numero = MyDR("Numero")
        End If

        If IsDBNull(MyDR("Bairro")) Then
            emp.Bairro = ""
        Else
            emp.Bairro = MyDR("Bairro")
        End If

        If IsDBNull(MyDR("Cidade")) Then
            emp.Cidade = ""
        Else
            emp.Cidade = MyDR("Cidade")
        End If

        If IsDBNull(MyDR("Estado")) Then
            emp.Estado = ""
        Else
            emp.Estado = MyDR("Estado")
        End If

        If IsDBNull(MyDR("Cep")) Then
            emp.Cep = ""
        Else
            emp.Cep = MyDR("Cep")
        End If

        If IsDBNull(MyDR("Contato")) Then
            emp.Contato = ""
        Else
            emp.Contato = MyDR("Contato")
        End If

        If IsDBNull(MyDR("Fone")) Then
            emp.Fone = ""
        Else
            emp.Fone = MyDR("Fone")
        End If

        If IsDBNull(MyDR("Fax")) Then
            emp.Fax = ""
        Else
            emp.Fax = MyDR("Fax")
        End If

        If IsDBNull(MyDR("EndCobrança")) Then
            emp.EndCobrança = ""
        Else
            emp.EndCobrança = MyDR("EndCobrança")
        End If

        If IsDBNull(MyDR("EndEntrega")) Then
            emp.EndEntrega = ""
        Else
            emp.EndEntrega = MyDR("EndEntrega")
        End If

        ' A missing Atualiza_Pedido defaults to "N" rather than an empty string.
        If IsDBNull(MyDR("Atualiza_Pedido")) Then
            emp.Atualiza_Pedido = "N"
        Else
            emp.Atualiza_Pedido = MyDR("Atualiza_Pedido")
        End If

        If IsDBNull(MyDR("IBGE")) Then
            emp.Ibge = ""
        Else
            emp.Ibge = MyDR("IBGE")
        End If

        If IsDBNull(MyDR("Fantasia")) Then
            emp.Fantasia = ""
        Else
            emp.Fantasia = MyDR("Fantasia")
        End If

        If IsDBNull(MyDR("CodMunicipio")) Then
            emp.CodMunicipio = ""
        Else
            emp.CodMunicipio = MyDR("CodMunicipio")
        End If
        ' A missing Regime defaults to "1".
        If IsDBNull(MyDR("Regime")) Then
            emp.Regime = "1"
        Else
            emp.Regime = MyDR("Regime")
        End If

        ' With no BancoDeDados value, the path falls back to emp01.mdb appended to what App_Path
        ' returns.
        If IsDBNull(MyDR("BancoDeDados")) Then
            emp.BancoDeDados = App_Path() & "emp01.mdb"
        Else
            emp.BancoDeDados = MyDR("BancoDeDados")
        End If

        ' From here through porta, every null column becomes an empty string.
        If IsDBNull(MyDR("NomeDoUsuario")) Then
            emp.NomeDoUsuario = ""
        Else
            emp.NomeDoUsuario = MyDR("NomeDoUsuario")
        End If

        If IsDBNull(MyDR("Servidor")) Then
            emp.Servidor = ""
        Else
            emp.Servidor = MyDR("Servidor")
        End If

        If IsDBNull(MyDR("NomeDoBanco")) Then
            emp.NomeDoBanco = ""
        Else
            emp.NomeDoBanco = MyDR("NomeDoBanco")
        End If

        If IsDBNull(MyDR("Usuario")) Then
            emp.Usuario = ""
        Else
            emp.Usuario = MyDR("Usuario")
        End If

        If IsDBNull(MyDR("Senha")) Then
            emp.Senha = ""
        Else
            emp.Senha = MyDR("Senha")
        End If

        If IsDBNull(MyDR("TipoDataSQL")) Then
            emp.TipoDataSQL = ""
        Else
            emp.TipoDataSQL = MyDR("TipoDataSQL")
        End If

        If IsDBNull(MyDR("TipoBcoDados")) Then
            emp.TipoBcoDados = ""
        Else
            emp.TipoBcoDados = MyDR("TipoBcoDados")
        End If

        If IsDBNull(MyDR("porta")) Then
            emp.Porta = ""
        Else
            emp.Porta = MyDR("porta")
        End If
        Return emp
    End Function
End Class
End Namespace
