' Validates two text boxes when Enter is pressed and closes the dialog, reporting the outcome
' through the shared ws_erro flag: 0 means the input was accepted, 1 means it was cancelled or
' rejected. Esc always sets 1, resets its box and closes.
Namespace Pdv
Public Class FrmComanda
    Private Sub txtvalor_KeyDown1(sender As Object, e As KeyEventArgs) Handles txtvalor.KeyDown

        'Teclou Enter
        If e.KeyCode = 13 Then
            If txtvalor.Text.Trim = "" Then
                ' A blank box becomes 0 so the CDbl calls below cannot fail on an empty string,
                ' and the zero branch then returns with ws_erro = 1 while the form stays open.
                txtvalor.Text = 0
            End If

            'Verificar se ultrapssou o limite do campo
            If CDbl(txtvalor.Text) > 9999 Then
                ' The form stays open and ws_erro is left unchanged, so the user can correct the
                ' value.
                MsgBox("Verificar Valor R$ " & txtvalor.Text, MsgBoxStyle.Critical)
                Exit Sub
            End If

            'Qnd for zero ...apenas sair
            If CDbl(txtvalor.Text) = 0 Then
                ws_erro = 1
                Exit Sub
            End If

            'formatar
            txtvalor.Text = FormatNumber(txtvalor.Text, 2)
            ws_erro = 0
            Me.Close()
        End If

        'Teclou ESC
        If e.KeyCode = 27 Then
            ws_erro = 1
            txtvalor.Text = 0

            Me.Close()
        End If
    End Sub

    Private Sub txtvalor_KeyPress1(sender As Object, e As KeyPressEventArgs) Handles txtvalor.KeyPress

    End Sub

    Private Sub TxtComanda_TextChanged(sender As Object, e As EventArgs) Handles TxtComanda.TextChanged

    End Sub

    Private Sub TxtComanda_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtComanda.KeyDown
        'Teclou Enter
        If e.KeyCode = 13 Then
            If TxtComanda.Text.Trim = "" Then
                ws_erro = 1
                Exit Sub
            End If
            ' OrElse skips CDbl when the text is not numeric, so no conversion error is raised; a
            ' number such as 150 is rejected.
            If Not IsNumeric(TxtComanda.Text) OrElse CDbl(TxtComanda.Text) > 100 Then
                MsgBox("Número Inválido.", MsgBoxStyle.Critical)
                ws_erro = 1
                Exit Sub
            End If


            ws_erro = 0
            Me.Close()
        End If

        'Teclou ESC
        If e.KeyCode = 27 Then
            ws_erro = 1
            TxtComanda.Text = ""
            Me.Close()
        End If
    End Sub
End Class
End Namespace
