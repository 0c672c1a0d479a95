' Closes the command-number form when Enter is pressed in its generated-number text box, and the
' key-press handler does nothing.
Namespace Pdv
Public Class FrmNúmeroComanda

    Private Sub TxtComandaGerada_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtComandaGerada.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If

    End Sub

    Private Sub TxtComandaGerada_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtComandaGerada.KeyPress

    End Sub
End Class
End Namespace
