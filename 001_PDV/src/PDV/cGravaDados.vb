' Saves the settings tabs of frmConfigCaixa into the INI file ArquivoIni through
' WritePrivateProfileString, with one method per tab that reads that tab's controls. Checkbox
' options are stored as "S" or "N", and combo options as fixed codes. Several options are also
' copied into shared globals and enable or disable buttons on Caixa, so a change takes effect in
' the open cash screen without reloading the file. The methods share no state of their own and
' need no call order. The SAT and general methods both write BaixarEstoque from the same checkbox,
' so either one leaves the same value.
Namespace Pdv
Public Class cGravaDados

    Public Sub GravaDadosAbas_CupomFiscal()
        With frmConfigCaixa

            ' The printer text is written as-is, even when empty.
            WritePrivateProfileString("Sistema", "ImpressoraFiscal  ", .cboxImpressoraECF.Text, ArquivoIni)

            ' Each option below is saved to the file and, where shown, also applied at once to the
            ' live Caixa screen.
            If .chkImpManual.Checked = True Then
                WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "S", ArquivoIni)
                Caixa.cmdCFe.Enabled = True
            Else
                WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "N", ArquivoIni)
                Caixa.cmdCFe.Enabled = False
            End If

            ' Automatic SAT printing also decides whether BtnReceber on the cash screen can be
            ' used, as well as setting the ImpressaoAutoSAT global.
            If .chkImpAutoSAT.Checked = True Then
                WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "S", ArquivoIni)
                ImpressaoAutoSAT = "S"
                Caixa.BtnReceber.Enabled = True
            Else
                WritePrivateProfileString("SAT", "ImpAutomaticaSAT", "N", ArquivoIni)
                ImpressaoAutoSAT = "N"
                Caixa.BtnReceber.Enabled = False
            End If

            If .chkPerguntarImprimir.Checked = True Then
                WritePrivateProfileString("Caixa", "PerguntarImprimir ", "S", ArquivoIni)
                PerguntarImprimirCFe = "S"
            Else
                WritePrivateProfileString("Caixa", "PerguntarImprimir ", "N", ArquivoIni)
                PerguntarImprimirCFe = "N"
            End If

            ' Only the file is updated here; no global or control follows this option.
            If .chkCodBarras.Checked = True Then
                WritePrivateProfileString("Cupom", "ImprimeBarras ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Cupom", "ImprimeBarras ", "N", ArquivoIni)
            End If

        End With

    End Sub

    Public Sub GravandoDadosAbas_CupomSimples()
        With frmConfigCaixa

            If .chkSelecionaImpCupVen.Checked = True Then
                WritePrivateProfileString("Caixa", "SelecionarImpressora ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "SelecionarImpressora ", "N", ArquivoIni)
            End If

            If .chkVisualizaPedImpresso.Checked = True Then
                WritePrivateProfileString("Caixa", "VisualizarPedido ", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "VisualizarPedido ", "N", ArquivoIni)
            End If

            If .chkPerguntarImprimir.Checked = True Then
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "PerguntarImprimir", "N", ArquivoIni)
            End If

            If .chkImpDiretaNaoFical.Checked = True Then
                WritePrivateProfileString("Caixa", "Imprime", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "Imprime", "N", ArquivoIni)
            End If

            ' The five receipt header lines are saved exactly as typed, so a blank box stores an
            ' empty header line.
            WritePrivateProfileString("Pedido", "CabPed1", .txtCab1.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed2", .txtCab2.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed3", .txtCab3.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed4", .txtCab4.Text, ArquivoIni)
            WritePrivateProfileString("Pedido", "CabPed5", .txtCab5.Text, ArquivoIni)

        End With
    End Sub

    Public Sub GravandoDadosAbas_SAT()
        With frmConfigCaixa

            If .chkBaixaEstoque.Checked = True Then
                WritePrivateProfileString("Caixa", "BaixarEstoque", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "BaixarEstoque", "N", ArquivoIni)
            End If

            ' The active flag also enables or disables gbSAT on the config form itself, besides
            ' the SAT button on Caixa.
            If .chkSATAtivo.Checked = True Then
                WritePrivateProfileString("SAT", "Ativo", "S", ArquivoIni)
                SATEcfAtivo = "S"
                Caixa.cmdSATCFe.Enabled = True
                .gbSAT.Enabled = True
            Else
                WritePrivateProfileString("SAT", "Ativo", "N", ArquivoIni)
                SATEcfAtivo = "N"
                Caixa.cmdSATCFe.Enabled = False
                .gbSAT.Enabled = False
            End If

            ' An empty or blank text is skipped. Any other text is saved as the module name.
            If .cboxModuloSat.Text.Trim() <> "" Then
                WritePrivateProfileString("SAT", "ModuloSAT", .cboxModuloSat.Text, ArquivoIni)

                ' Após GRAVAR o Modulo Para trabalhar, deve se instaciar a Dll
                If .cboxModuloSat.Text = "Bematech" Then
                    FuncaoSAT = New classFuncoesSAT_BemaSAT

                ElseIf .cboxModuloSat.Text = "Dimep" Then
                    FuncaoSAT = New classFuncoesSAT_DSAT

                ElseIf .cboxModuloSat.Text = "Sweda" Then
                    FuncaoSAT = New classFuncoesSAT_Sweda

                End If

            End If

            If .chkVisualizaCupomSAT.Checked = True Then
                WritePrivateProfileString("SAT", "VisualizaCupomSAT", "S", ArquivoIni)
                VisualizaCupomSAT = "S"
            Else
                WritePrivateProfileString("SAT", "VisualizaCupomSAT", "N", ArquivoIni)
                VisualizaCupomSAT = "N"
            End If


        End With
    End Sub

    Public Sub GravandoDadosAbas_Geral()


        With frmConfigCaixa

            ' This is the same key and checkbox that GravandoDadosAbas_SAT writes.
            If .chkBaixaEstoque.Checked = True Then
                WritePrivateProfileString("Caixa", "BaixarEstoque", "S", ArquivoIni)
            Else
                WritePrivateProfileString("Caixa", "BaixarEstoque", "N", ArquivoIni)
            End If

            ' Only an empty box is refused, and the stored limit then stays as before. Spaces or
            ' non-numeric text pass this test and are saved unchanged.
            If .txtTotalLinhasGrid.Text <> "" Then
                WritePrivateProfileString("Caixa", "LimiteLinhasGrid", .txtTotalLinhasGrid.Text, ArquivoIni)
            Else
                MsgBox("Não é Possivel Gravar Um Valor Nulo no Campo Total de Linhas Grid! NÃO Será Alterado! ", vbCritical, "Atenção")

            End If

            ' Aba Pedidos
            'Não Atualizar;01 Minuto;03 Minutos;05 Minutos;10 Minutos;15 Minutos;30 Minutos
            If .cboxAtualizaPedidos.Text = "Não Atualizar" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "NaoAtualizar", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "NaoAtualizar"
                Caixa.Timer1.Enabled = False

            ElseIf .cboxAtualizaPedidos.Text = "01 Minuto" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "60000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "60000"
                Caixa.Timer1.Enabled = True

            ElseIf .cboxAtualizaPedidos.Text = "03 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "180000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "180000"
                Caixa.Timer1.Enabled = True

            ElseIf .cboxAtualizaPedidos.Text = "05 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "300000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "300000"
                Caixa.Timer1.Enabled = True

            ElseIf .cboxAtualizaPedidos.Text = "10 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "600000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "600000"
                Caixa.Timer1.Enabled = True

            ElseIf .cboxAtualizaPedidos.Text = "15 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "900000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "900000"
                Caixa.Timer1.Enabled = True

            ElseIf .cboxAtualizaPedidos.Text = "30 Minutos" Then
                WritePrivateProfileString("Caixa", "TempoAtualizaPedAuto", "1800000", ArquivoIni)
                TempoDeAtualizacaoDePedidos = "1800000"
                Caixa.Timer1.Enabled = True

            End If

            ' Aba Baixados 
            If .cboxDiasBaixados.Text = "1 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1D", ArquivoIni)
                MostraBaixados = "1D"
            ElseIf .cboxDiasBaixados.Text = "2 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "2D", ArquivoIni)
                MostraBaixados = "2D"
            ElseIf .cboxDiasBaixados.Text = "3 dia atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "3D", ArquivoIni)
                MostraBaixados = "3D"
            ElseIf .cboxDiasBaixados.Text = "1 semana atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1S", ArquivoIni)
                MostraBaixados = "1S"
            ElseIf .cboxDiasBaixados.Text = "2 semanas atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "2S", ArquivoIni)
                MostraBaixados = "2S"
            ElseIf .cboxDiasBaixados.Text = "1 mês atrás" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "1M", ArquivoIni)
                MostraBaixados = "1M"
            ElseIf .cboxDiasBaixados.Text = "todos" Then
                WritePrivateProfileString("Caixa", "MostrarMaximoBaixados", "todos", ArquivoIni)
                MostraBaixados = "todos"
            End If

        End With

    End Sub

    Sub New()
    End Sub

End Class
End Namespace
