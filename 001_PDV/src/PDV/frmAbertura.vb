' Startup selection form where choosing a list entry with Enter or a mouse click sets the shared
' TipoTerminal to "TERMINAL" or "CAIXA", then shows FrmPrincipal and hides itself; Escape ends the
' program.
Namespace Pdv
Public Class FrmAbertura

    Private Sub ListBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        'Chama o formulário principal

        If e.KeyCode = Keys.Return Then

            ' Any selection other than exactly "Terminal", including no selection, results in
            ' "CAIXA".
            If ListBox1.SelectedItem = "Terminal" Then
                TipoTerminal = "TERMINAL"
            Else
                TipoTerminal = "CAIXA"
            End If

            FrmPrincipal.Show()
            Me.Hide()
        End If

        If e.KeyCode = Keys.Escape Then
            End
        End If

    End Sub

    ''' <summary>
    ''' Same choice as the Enter key, applied as soon as the list is clicked.
    ''' </summary>
    Private Sub ListBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseClick
        'Quando um item da lista é clicado, o formulário principal é chamado

        If ListBox1.SelectedItem = "Terminal" Then
            TipoTerminal = "TERMINAL"
        Else
            TipoTerminal = "CAIXA"
        End If
        FrmPrincipal.Show()
        Me.Hide()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
End Class
End Namespace
