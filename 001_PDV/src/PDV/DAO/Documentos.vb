' Looks up rows of the documentos table, either one by its descrição or all of them sorted by
' descrição, and turns each row into a Model.Documentos. The public methods put their SQL in the
' shared MySql and hand it to a private runner, which opens a fresh connection, executes through
' the shared cmd and MyDR, and calls AtualizaCampos while the reader sits on a row. Errors are
' shown in a message box and come back as Nothing, the same value used for no match.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Documentos

    ''' <summary>
    ''' Nome is bound to the single ? placeholder; when several rows share that descrição, only the
    ''' first one read is returned.
    ''' </summary>
    Public Function ConsultarDocumentosPorNome(Nome As String)
        MySql = "select * from documentos where descrição = ?"
        Return Consultar(MySql, Nome)
    End Function

    Public Function ConsultarDocumentos()
        MySql = "select * from documentos order by descrição "
        Return ConsultarDocumentos(MySql)

    End Function


    ''' <summary>
    ''' OleDb placeholders are positional, so parametros must come in the order their ? marks appear
    ''' in mysql; a Nothing argument is sent as an empty string.
    ''' </summary>
    Private Function Consultar(mysql As String, ParamArray parametros() As Object)

        Conexao = New OleDbConnection(PdvModulo.ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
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
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    Private Function ConsultarDocumentos(mysql As String) As List(Of Model.Documentos)
        ' var Lista para armazenar os dados da consulta
        Conexao = New OleDbConnection(PdvModulo.ConnectionString)

        cmd = New OleDbCommand(mysql, Conexao)

        Try
            'abre conexao com o banco
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            'if ternario caso seja encontrado algo na consulta
            If MyDR.HasRows Then
                ' The list is created only when rows exist; an empty table yields Nothing rather
                ' than an empty list, so callers must check for Nothing before iterating.
                Dim Lista As New List(Of Model.Documentos)
                'percorre linhas da consulta
                While MyDR.Read

                    'adiciona os documentos a minha lista de retorno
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
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads the row MyDR is currently on, so it is only valid after a Read that returned True;
    ''' each DBNull column becomes an empty string.
    ''' </summary>
    Private Function AtualizaCampos()
        Dim Documentos As New Model.Documentos


        If IsDBNull(MyDR("documento")) Then
            Documentos.documento = ""
        Else
            Documentos.documento = MyDR("documento")
        End If

        If IsDBNull(MyDR("descrição")) Then
            Documentos.descrição = ""
        Else
            Documentos.descrição = MyDR("descrição")
        End If

        If IsDBNull(MyDR("insererecebimento")) Then
            Documentos.insererecebimento = ""
        Else
            Documentos.insererecebimento = MyDR("insererecebimento")
        End If

        If IsDBNull(MyDR("receberpago")) Then
            Documentos.receberpago = ""
        Else
            Documentos.receberpago = MyDR("receberpago")
        End If

        Return Documentos
    End Function

End Class
End Namespace
