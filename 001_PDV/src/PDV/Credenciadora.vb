' Form that asks for a card network and an authorisation code for one caixa row. Pressing Enter in
' the list moves focus to the code box, and pressing Enter in the code box triggers Button1.
' Button1 checks both inputs and writes them with a parameterised update, using the shared
' Conexao, cmd and MySql from CaixaModulo. The form then closes, and ws_erro tells the caller
' whether the update was cancelled or failed.
Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Saves the chosen card network and authorisation code on the caixa row matching lançamento.
''' ws_erro holds 0 after Load and "1" after Button2 or a failed update.
''' </summary>
Public Class Credenciadora

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If ListCredenciadora.SelectedItem IsNot Nothing Then
            Dim selectedOption As String = ListCredenciadora.SelectedItem.ToString()
        Else
            MessageBox.Show("Nenhum item selecionado!")
            ListCredenciadora.Focus()
            Exit Sub
        End If

        If txtAutorização.Text.Trim = "" Then
            MsgBox("Atenção! Preencher código de autorização do pagamento.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Try
            ' The lançamento value is appended to the SQL as text, while the two column values go
            ' in as parameters.
            Conexao = New OleDbConnection(ConnectionString)
            MySql = " update caixa set " _
                & "credenciadora=?," _
                & "autorização=?" _
                & " where lançamento =" & lançamento

            cmd = New OleDbCommand(MySql, Conexao)
            ' OleDb binds "?" parameters by position, so these two additions must stay in the same
            ' order as the columns in the SET list.
            cmd.Parameters.AddWithValue("?", ListCredenciadora.SelectedItem.ToString())
            cmd.Parameters.AddWithValue("?", txtAutorização.Text.Trim)
            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro atualizando caixa. " & Err.Description)
            ws_erro = "1"
        Finally
            ' Runs on success and failure alike, so the connection is released even when the
            ' update throws.
            Conexao.Close()
        End Try
        ' The form closes even after a failed update, and only ws_erro records the failure.
        ListCredenciadora.Focus()
        Me.Close()

    End Sub

    Private Sub Credenciadora_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The Integer 0 is stored as "0" in the String field, which resets any "1" left from an
        ' earlier use.
        ws_erro = 0
        ListCredenciadora.Focus()
        If ListCredenciadora.Items.Count > 0 Then
            ListCredenciadora.SelectedIndex = 0
        End If
    End Sub

    Private Sub ListCredenciadora_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListCredenciadora.SelectedIndexChanged
    End Sub


    Private Sub ListCredenciadora_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ListCredenciadora.KeyPress
    End Sub

    Private Sub ListCredenciadora_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ListCredenciadora.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtAutorização.Focus()
        End If
    End Sub

    Private Sub txtAutorização_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAutorização.TextChanged
    End Sub

    Private Sub txtAutorização_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtAutorização.KeyDown
        If e.KeyCode = Keys.Enter Then
            If txtAutorização.Text.Trim = "" Then
                MsgBox("Atenção! Preencher código de autorização do pagamento.", MsgBoxStyle.Critical)
                Exit Sub
            Else
                ' Runs the same validation and update as a mouse click. That path closes the form,
                ' so the focus call after it only has an effect when validation stops early.
                Me.Button1.PerformClick()

                ListCredenciadora.Focus()
            End If
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ws_erro = "1"
        Me.Close()
    End Sub
End Class
End Namespace
