Namespace Pdv
''' <summary>
''' Password before the Caixa program's settings (Config button of Caixa).
''' The password is [PDV]SenhaMaster; with none in the ini, no password opens them, as in FrmSenha.
''' </summary>
Public Class SenhaConfigCaixa

    Private Sub txtSenha_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSenha.KeyDown
        If e.KeyCode = Keys.Escape Then
            txtSenha.Text = ""
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            Dim Senha As String = ""
            If Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim <> "" Then
                Senha = Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim
            End If
            If Senha <> "" AndAlso txtSenha.Text.Trim = Senha Then
                txtSenha.Text = ""
                Me.Close()
                frmConfigCaixa.ShowDialog()
            Else
                MsgBox("Senha Inválida!", MsgBoxStyle.Critical, "Erro")
                txtSenha.Text = ""
                txtSenha.Select()
            End If
        End If
    End Sub
End Class
End Namespace
