Imports System.Data.OleDb
Namespace Pdv
Public Class FrmSenhaADM

    ''' <summary>
    ''' Escape and Enter are checked separately. Escape closes with ValidaSenha False, and Enter
    ''' leaves ValidaSenha True only when the typed text matches.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSenha.KeyDown
        Dim wsSenha As String
        If e.KeyCode = Keys.Escape Then
            ValidaSenha = False
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then
            ' When PermitirExcluirPedidos is N, SenhaMaster is the only accepted password and the
            ' fixed password below is never reached. Any other value falls through to the fixed
            ' comparison.
            If Fu_le_Meuini("PDV", "PermitirExcluirPedidos", 3).Trim.ToUpper = "N" Then
                wsSenha = ""
                If Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim <> "" Then
                    wsSenha = Fu_le_Meuini("PDV", "SenhaMaster", 50).Trim
                End If
                ' An empty SenhaMaster rejects every entry, so while the setting is N the dialog
                ' cannot be passed until a master password exists.
                If wsSenha = "" OrElse TxtSenha.Text.Trim <> wsSenha Then
                    MsgBox("Senha não confere.", MsgBoxStyle.Critical)
                    ValidaSenha = False
                    TxtSenha.Text = ""
                    Exit Sub
                Else
                    ValidaSenha = True
                    TxtSenha.Text = ""
                    Me.Close()
                    Exit Sub
                End If
            End If

            If TxtSenha.Text.Trim <> "SenhaNova" Then
                MsgBox("Senha não confere.", MsgBoxStyle.Critical)
                ValidaSenha = False
                TxtSenha.Text = ""
            Else
                ValidaSenha = True
                TxtSenha.Text = ""
                Me.Close()
            End If
        End If

    End Sub

    Private Sub TxtSenha_TextChanged(sender As Object, e As EventArgs) Handles TxtSenha.TextChanged

    End Sub

    Private Sub FrmSenhaADM_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
