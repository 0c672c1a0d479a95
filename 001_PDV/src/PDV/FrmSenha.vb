Namespace Pdv
Public Class FrmSenha

    ''' <summary>
    ''' Escape cancels and Enter checks the typed text against the SenhaMaster setting, leaving the
    ''' result in ValidaSenha.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSenha.KeyDown
        If e.KeyCode = Keys.Escape Then
            ValidaSenha = False
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then

            Dim net As String = ""
            ' The setting is read twice, and net stays empty when the stored value is blank or
            ' whitespace.
            If Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim <> "" Then
                net = Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim
            End If

            ' Both sides are trimmed, so " 123 " matches "123". An empty stored password always
            ' fails, and on a mismatch the form stays open for another try.
            If net = "" OrElse txtSenha.Text.Trim <> net Then
                MsgBox("Senha não confere.", MsgBoxStyle.Critical)
                ValidaSenha = False
                txtSenha.Text = ""
            Else
                ValidaSenha = True
                txtSenha.Text = ""
                Me.Close()
            End If
        End If
    End Sub

    Private Sub txtSenha_TextChanged(sender As Object, e As EventArgs) Handles txtSenha.TextChanged

    End Sub

    Private Sub FrmSenha_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
