' Asks the user to pick an installment option and, on Enter, stores the chosen count in
' WS_PARCELAS before closing.
Namespace Pdv
Public Class FrmParcelamento
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxParcelamento.SelectedIndexChanged

    End Sub

    Private Sub ListBoxParcelamento_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBoxParcelamento.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ListBoxParcelamento.SelectedIndex = -1 Then
                MsgBox("Selecione parcela e tecle ENTER", vbCritical)
                Exit Sub
            Else
                ' Only the item's first character becomes the count, so an item starting with "3"
                ' gives 3; a non-digit first character makes CInt throw.
                WS_PARCELAS = CInt(Mid(ListBoxParcelamento.SelectedItem, 1, 1))
                Close()
            End If
        End If
    End Sub

    Private Sub FrmParcelamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
