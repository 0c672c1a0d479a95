Namespace Pdv
''' <summary>
''' Password before the SAT settings (Config SAT of frmSATExplore): opens the Caixa settings on the SAT tab.
''' The password is [PDV]SenhaMaster, "MASTER" when the ini has none, as in FrmSenha.
''' </summary>
Public Class FrmSenha_ConfigSAT

    Private Sub txtSenha_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSenha.KeyDown
        If e.KeyCode = Keys.Escape Then
            txtSenha.Text = ""
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            Dim Senha As String = "MASTER"
            If Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim <> "" Then
                Senha = Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim
            End If
            If txtSenha.Text.Trim = Senha Then
                txtSenha.Text = ""
                Me.Close()
                frmConfigCaixa.tabControl.SelectedTab = frmConfigCaixa.tbSAT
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
