' Handles the Button1 click that starts the cash closing, first asking for a password if
' configured, then choosing the closing routine.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.PowerPacks
Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The setting is trimmed and upper-cased, so "s" or " S " also asks for the password, and
        ' any other value skips it.
        Dim PedirSenhaFechamento As String = Fu_le_Meuini("pdv", "SenhaFechamentoCaixa", 3).Trim.ToUpper
        If PedirSenhaFechamento = "S" Then
            FrmSenha.ShowDialog()
            If ValidaSenha = False Then Exit Sub
        End If
        Dim PedirOperador = Fu_le_Meuini("pdv", "PedirOperador", 3).Trim.ToUpper
        If PedirOperador = "S" Then
            ' Both answers call FechamentoComOperador; only WS_Opção differs: "Operador" on Yes,
            ' empty on No.
            If MsgBox("Fechamento por operador ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                WS_Opção = "Operador"
                FechamentoComOperador()
            Else
                WS_Opção = ""
                FechamentoComOperador()
            End If
        Else
            FechamentoSemOperador()
        End If
    End Sub

End Class
End Namespace
