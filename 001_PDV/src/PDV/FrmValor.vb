Namespace Pdv
Public Class FrmValor

    Private Sub txtValor_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValor.KeyDown
        If e.KeyCode = Keys.Enter Then
            If txtValor.Text.Trim = "" Then
                txtValor.Text = 0
            End If
            ' The text is compared as a number of cents. The largest accepted entry, 999999, means
            ' 9,999.99, and anything above it warns and keeps the form open.
            If txtValor.Text > 999999 Then
                MsgBox("Verificar Valor R$ " & txtValor.Text, MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Zero, including an empty field turned into 0 above, sets ws_erro to 1 but keeps the
            ' form open.
            If txtValor.Text = 0 Then
                ws_erro = 1
                Exit Sub
            End If
            ' Digits are read as cents, so typing 1234 leaves 12.34 in the field after the
            ' division by 100.
            txtValor.Text = FormatNumber(txtValor.Text) / 100

            ws_erro = 0
            Me.Close()
        End If

        If e.KeyCode = Keys.Escape Then
            ws_erro = 1
            txtValor.Text = 0
            Me.Close()
        End If

    End Sub

    Private Sub txtValor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValor.KeyPress
        ' Only digits and control keys such as Backspace get through, so the text never holds a
        ' separator.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtValor_TextChanged(sender As Object, e As EventArgs) Handles txtValor.TextChanged

    End Sub

    Private Sub txtValor_MarginChanged(sender As Object, e As EventArgs) Handles txtValor.MarginChanged

    End Sub
End Class
End Namespace
