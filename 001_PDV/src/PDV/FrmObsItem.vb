' Lets the user type a note for the row selected in FrmPrincipal's item grid; Enter saves it and
' refreshes the grid, while Escape closes without saving.
Namespace Pdv
Public Class FrmObsItem

    Private Sub FrmObsItem_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtObsItem_KeyDown(sender As Object, e As KeyEventArgs) Handles txtObsItem.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

        If e.KeyCode = Keys.Enter Then
            ' Needs a selected row; that row's first two cell values are passed along with the
            ' trimmed note.
            FrmPrincipal.RegravarItemComplemento(FrmPrincipal.DataGridViewItens.SelectedRows(0).Cells(0).Value, FrmPrincipal.DataGridViewItens.SelectedRows(0).Cells(1).Value, txtObsItem.Text.Trim)
            FrmPrincipal.ExibirDatagrid()
            txtObsItem.Text = ""
            Close()
        End If
    End Sub
End Class
End Namespace
