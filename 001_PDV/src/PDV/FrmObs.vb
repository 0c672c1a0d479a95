' Closes the observations form when Escape or Enter reaches the form's KeyDown handler, and the
' load and text-change handlers are empty.
Namespace Pdv
Public Class FrmObs

    Private Sub FrmObs_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub FrmObs_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            Me.Close()
        End If
    End Sub

    Private Sub txtObs_TextChanged(sender As Object, e As EventArgs) Handles txtObs.TextChanged

    End Sub
End Class
End Namespace
