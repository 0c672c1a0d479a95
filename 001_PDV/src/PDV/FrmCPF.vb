Namespace Pdv
Public Class FrmCPF

    ''' <summary>
    ''' Escape and Enter both close the dialog; only Enter can set EmitirSat to True. Escape sets
    ''' ws_erro, which stops the NFC-e that frmProcurarPedido would emit next.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtCPF.KeyDown
        If e.KeyCode = Keys.Escape Then
            EmitirSat = False
            ws_erro = 1
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then

            ' Blank input skips both checks but still sets EmitirSat True, with ws_cpf left empty.
            If Trim(TxtCPF.Text.Trim) <> "" Then
                ' More than 11 trimmed characters is checked as CNPJ, otherwise as CPF.
                If Len(Trim(TxtCPF.Text.Trim)) > 11 Then 'CNPJ
                    If testacgc(TxtCPF.Text) = 0 Then
                        MsgBox("Número de CNPJ inválido.", vbCritical, "Garmevio")
                        ' An invalid number clears the box and keeps the dialog open.
                        TxtCPF.Text = ""
                        TxtCPF.Focus()
                        Exit Sub
                    End If
                Else
                    If testacpf(TxtCPF.Text) = 0 Then
                        MsgBox("Número de CPF inválido.", vbCritical, "Garmevio")
                        TxtCPF.Text = ""
                        TxtCPF.Focus()
                        Exit Sub
                    End If
                End If

            End If
            ws_cpf = TxtCPF.Text.Trim
            EmitirSat = True
            Me.Close()

        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TxtCPF.TextChanged

    End Sub

    Private Sub FrmCPF_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
