' Sets the current sale's customer on FrmPrincipal from a code typed into the badge box. Escape
' resets it to "Consumidor" with ws_codcli 0. Enter on a blank box closes without changing either.
' Enter with a found code copies the customer's name and code, and an unknown code keeps the
' dialog open.
Namespace Pdv
Public Class FrmCracha
    Dim Oclientes As New BLL.Clientes
    Dim Clientes As New Model.Clientes
    Private Sub txtCracha_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCracha.KeyDown
        If e.KeyCode = Keys.Escape Then
            FrmPrincipal.Label10.Text = "Consumidor"
            ws_codcli = 0
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            If txtCracha.Text.Trim = "" Then
                ' A blank Enter stores "0" in the box and closes, leaving Label10 and ws_codcli as
                ' they were.
                txtCracha.Text = 0
                Me.Close()
                Exit Sub
            End If

            ' Val reads the leading number and ignores any text after it, so "12ab" looks up code
            ' 12 and "abc" looks up 0.
            Clientes = Oclientes.ConsultarClientePorCódigo(Val(txtCracha.Text))

            If Clientes Is Nothing Then
                MsgBox("Cliente não localizado.", vbCritical)
                txtCracha.Text = ""
                ' Exit Sub without Close leaves the dialog open for another try.
                Exit Sub
            Else
                FrmPrincipal.Label10.Text = Clientes.RazaoSocial
                ws_codcli = Clientes.CodigoCliente
                txtCracha.Text = ""
                Me.Close()
            End If


        End If
    End Sub

    Private Sub txtCracha_TextChanged(sender As Object, e As EventArgs) Handles txtCracha.TextChanged

    End Sub

    Private Sub FrmCracha_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
