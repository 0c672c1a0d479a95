' Loads every description from the documentos table into a list box when the form opens, and lets
' the operator choose one with Enter. The chosen text goes into the shared ws_CodDocumento. If the
' receipt form's received field is blank, the main form's header is rewritten before this form
' closes. When only one document exists, it is preselected and an Enter keystroke is sent, so the
' choice is made without typing.
Imports System.Data.OleDb

Namespace Pdv
Public Class FrmDocumentos
    Public ODocumentos As New BLL.documentos
    Public Documentos As New Model.Documentos
    Private Sub FrmMaquina_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        carregaListBox(ListBoxDocumentos, "Select descrição  from documentos")

    End Sub

    ''' <summary>
    ''' Each row becomes one item whose columns are joined by tab characters (Chr(9)), so a row with
    ''' columns A and B becomes "A&lt;tab&gt;B". The shared Conexao is replaced with a new
    ''' connection on each call.
    ''' </summary>
    Private Sub carregaListBox(lst As ListBox, query As String)
        lst.Items.Clear()

        Conexao = New OleDbConnection(ConnectionString)

        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        Dim Cmd As OleDbCommand = New OleDbCommand(query, Conexao)
        Dim readerDt As OleDbDataReader

        readerDt = Cmd.ExecuteReader(CommandBehavior.Default)
        Do While readerDt.Read()

            Dim linha As String = readerDt(0).ToString

            For i As Integer = 1 To readerDt.FieldCount - 1

                linha = linha & Chr(9) & readerDt(i).ToString

            Next

            lst.Items.Add(linha)

        Loop


        Conexao.Close()

        If ListBoxDocumentos.Items.Count = 1 Then
            ListBoxDocumentos.SelectedIndex = 0
            SendKeys.Send("{ENTER}")

            Exit Sub
        End If

    End Sub

    Private Sub ListBoxVendedor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxDocumentos.SelectedIndexChanged

    End Sub

    Private Sub ListBoxVendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBoxDocumentos.KeyDown
        If e.KeyCode = Keys.Enter Then

            ' An index of -1 means nothing is selected, so the form stays open after the error
            ' message.
            If ListBoxDocumentos.SelectedIndex = -1 Then
                MsgBox("Documento não selecionado, selecione documento e tecle ENTER", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' This stores the item's text as loaded, which is the document description and not a
            ' separate code.
            ws_CodDocumento = ListBoxDocumentos.SelectedItem

            If FrmRecebimento.TxtRecebido.Text.Trim = "" Then
                FrmPrincipal.RegravarHeader()
            End If

            Me.Close()
        End If
    End Sub
End Class
End Namespace
