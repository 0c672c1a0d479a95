' Loads payment-method descriptions into a list box and lets the user confirm one with Enter.
' Loading fills the list from the formapagto table. The key handler looks up the selected text
' through the business layer, then stores the code and description. The description goes into the
' shared ws_FormaPagamento so other code can read the chosen method after the form closes.
Imports System.Data.OleDb
Imports Pdv

Namespace Pdv
Public Class FrmFormaPagamento

    Public oFormaPagto As New Pdv.BLL.FormaPagto
    Public FormaPagamento As New Pdv.Model.FormaPagto

    Private codpagamento As Integer
    Private Sub FrmVendedor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        carregaListBox(Me.ListBoxFormaPagamento, "Select descriçãopagto from formapagto  ")

    End Sub

    ''' <summary>
    ''' Opens its own connection in the shared Conexao and adds one list item per row, joining the
    ''' columns with tabs. With the single-column load query, each item is just the description.
    ''' </summary>
    Private Sub carregaListBox(ByVal lst As ListBox, ByVal query As String)
        lst.Items.Clear()

        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()

        Dim Comando As OleDbCommand = New OleDbCommand(query, Conexao)

        Dim DR As OleDbDataReader = Comando.ExecuteReader(CommandBehavior.Default)

        Do While DR.Read() = True
            Dim Str As String = DR(0).ToString

            Dim I As Integer

            For I = 1 To DR.FieldCount - 1

                Str = Str & Chr(9) & DR(I).ToString
            Next

            lst.Items.Add(Str)
        Loop
        Conexao.Close()

    End Sub

    Private Sub ListBoxVendedor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxFormaPagamento.SelectedIndexChanged

    End Sub

    Private Sub ListBoxVendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBoxFormaPagamento.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' A lookup that returns Nothing leaves the form open and shows the warning, so the
            ' user must pick a valid entry and press Enter again.
            FormaPagamento = oFormaPagto.ConsultarTransportePorNome(CStr(ListBoxFormaPagamento.SelectedItem))
            If FormaPagamento Is Nothing Then
                MsgBox("Selecionar forma de pagamento e tecle ENTER.", vbCritical)
            Else
                codpagamento = FormaPagamento.CódigoPagto
                ws_FormaPagamento = FormaPagamento.DescriçãoPagto
                Me.Close()
            End If
        End If
        If e.KeyCode = Keys.Escape Then
            ' Escape closes the form only when WS_Opção is non-empty; otherwise the user must
            ' choose a method with Enter.
            If WS_Opção <> "" Then
                Me.Close()
            End If
        End If
    End Sub
End Class
End Namespace
