' Collects a free-text description. Enter copies it, trimmed, into FrmPrincipal.TxtDescrição1 and
' closes. Escape closes without copying and sets ws_erro to 1.
Namespace Pdv
Public Class FrmDescrição

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TxtDescrição.TextChanged

    End Sub

    Private Sub FrmDescrição_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TxtDescrição.Text = ""

    End Sub

    Private Sub FrmDescrição_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Enter Then
            FrmPrincipal.TxtDescrição1.Text = TxtDescrição.Text.Trim
            Me.Close()
        End If

        If e.KeyCode = Keys.Escape Then
            ws_erro = 1
            Me.Close()
        End If
    End Sub
End Class
End Namespace
