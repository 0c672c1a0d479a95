' Fetches one address row from the Enderecos table by client code and address code and maps it to
' a Model.Endereços. consultarEndereçoPorCódigo sets the shared MySql and calls Consultar, which
' binds both codes, opens ConexaoGarmevio, reads through the shared MyDrEndereço and calls
' AtualizaCampos on the first row. Failures show a message box and return Nothing, as does a
' lookup with no match.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Endereços

    ''' <summary>
    ''' The two arguments are bound in this order to codcli and codigo, so swapping them searches
    ''' the wrong columns; for example ("15", "2") looks for codcli 15 and codigo 2.
    ''' </summary>
    Public Function consultarEndereçoPorCódigo(códigodoCliente As String, código As String)
        MySql = "select * from Enderecos where codcli= ? and codigo= ?"
        Return Consultar(MySql, códigodoCliente, código)
    End Function

    Private Function Consultar(mysql As String, ParamArray parametros() As Object)

        ' The connection is released when MyDrEndereço is closed, because CloseConnection
        ' ties the two together; both are closed before this method returns.
        ConexaoGarmevio = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, ConexaoGarmevio)
        For Each parametro As Object In parametros
            ' A Nothing argument is sent as an empty string, so it matches only rows whose code is
            ' an empty string.
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            'abre conexao com o banco
            cmd.Connection.Open()


            'cria a dataReader passando pra ela o comando a ser executado no banco
            MyDrEndereço = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            'if ternario caso seja encontrado algo na consulta
            If MyDrEndereço.Read Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            ' Closing the reader also closes the connection; the next line closes the connection
            ' directly for the case where no reader was obtained, and closing an already closed
            ' connection does nothing.
            If MyDrEndereço IsNot Nothing Then MyDrEndereço.Close()
            ConexaoGarmevio.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the current MyDrEndereço row, so it runs only after a successful Read. Null text
    ''' columns become a single space rather than an empty string, while codigo is copied as read.
    ''' </summary>
    Private Function AtualizaCampos()
        Dim endereço As New Model.Endereços

        endereço.Codigo = MyDrEndereço("codigo")

        If IsDBNull(MyDrEndereço("bairro")) Then
            endereço.Bairro = " "
        Else
            endereço.Bairro = MyDrEndereço("bairro")
        End If

        If IsDBNull(MyDrEndereço("cep")) Then
            endereço.CEP = " "
        Else
            endereço.CEP = MyDrEndereço("cep")
        End If

        If IsDBNull(MyDrEndereço("cidade")) Then
            endereço.Cidade = " "
        Else
            endereço.Cidade = MyDrEndereço("cidade")
        End If

        If IsDBNull(MyDrEndereço("codcli")) Then
            endereço.CodCli = " "
        Else
            endereço.CodCli = MyDrEndereço("codcli")
        End If

        If IsDBNull(MyDrEndereço("codmunicípio")) Then
            endereço.CodMunicípio = " "
        Else
            endereço.CodMunicípio = MyDrEndereço("codmunicípio")
        End If

        If IsDBNull(MyDrEndereço("complemento")) Then
            endereço.Complemento = " "
        Else
            endereço.Complemento = MyDrEndereço("complemento")
        End If

        If IsDBNull(MyDrEndereço("descricao")) Then
            endereço.Descricao = " "
        Else
            endereço.Descricao = MyDrEndereço("descricao")
        End If

        If IsDBNull(MyDrEndereço("estado")) Then
            endereço.Estado = " "
        Else
            endereço.Estado = MyDrEndereço("estado")
        End If

        If IsDBNull(MyDrEndereço("numero")) Then
            endereço.Numero = " "
        Else
            endereço.Numero = MyDrEndereço("numero")
        End If

        If IsDBNull(MyDrEndereço("rua")) Then
            endereço.Rua = " "
        Else
            endereço.Rua = MyDrEndereço("rua")
        End If

        Return endereço
    End Function


End Class
End Namespace
