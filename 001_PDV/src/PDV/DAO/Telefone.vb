Imports Pdv.Model
Imports System.Data.OleDb

Namespace Pdv.DAO
''' <summary>
''' Reads contact phone entries from the Telefones table and maps a row to Model.Telefone.
''' </summary>
Public Class Telefone

    ''' <summary>
    ''' Consulta o cod de telefone a partir do codigoo do cliente
    ''' </summary>
    ''' <returns>Descrição Telefone Contato e Ramal</returns>
    Public Function consultarTelefonePorCódigo(ByVal códigodoCliente As String)
        ' The codigo>=1 condition leaves out entries whose codigo is zero or negative.
        MySql = "select * from Telefones where codcli= ? and codigo>=1"

        Return Consultar(MySql, códigodoCliente)


    End Function

    ''' <summary>
    ''' Returns a single Model.Telefone built from the first result row. It returns Nothing when
    ''' there is no row or the query fails.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        ConexaoGarmevio = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, ConexaoGarmevio)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' Only the first row is mapped, and any further phones of the client are ignored. The
            ' query has no order by, so which row comes first is decided by the database.
            If MyDR.Read Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If ConexaoGarmevio.State = ConnectionState.Open Then
                ConexaoGarmevio.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' codcli and codigo are read without a null check. The four text columns turn DBNull into "".
    ''' </summary>
    Private Function AtualizaCampos()

        Dim vv As New Model.Telefone

        vv.CodCli = MyDR("codcli")
        vv.Codigo = MyDR("codigo")
        If IsDBNull(MyDR("Descricao")) Then
            vv.Descricao = ""
        Else
            vv.Descricao = MyDR("Descricao")
        End If
        If IsDBNull(MyDR("Telefone")) Then
            vv.Telefone = ""
        Else
            vv.Telefone = MyDR("Telefone")
        End If
        If IsDBNull(MyDR("Contato")) Then
            vv.Contato = ""
        Else
            vv.Contato = MyDR("Contato")
        End If
        If IsDBNull(MyDR("Ramal")) Then
            vv.Ramal = ""
        Else
            vv.Ramal = MyDR("Ramal")
        End If

        Return vv

    End Function

End Class

End Namespace
