Namespace Pdv
Public Class FrmSenhaINI

    Private Sub FrmSenhaINI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles txtSenha.TextChanged
       
    End Sub

    ''' <summary>
    ''' Escape closes without opening the configuration form. Only a matching password reaches
    ''' FrmConfigurarINI.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSenha.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            If Trim(txtSenha.Text) = "SenhaNova" Then
                txtSenha.Text = ""
                ' This form closes first, and FrmConfigurarINI then opens modally on its own.
                Me.Close()
                FrmConfigurarINI.ShowDialog()
            Else
                MsgBox("Senha Inválida!", MsgBoxStyle.Critical, "Erro")
                txtSenha.Text = ""
                ' After a wrong entry the field is cleared and refocused so the user can retry at
                ' once.
                txtSenha.Select()
            End If
        End If

    End Sub
End Class
End Namespace
