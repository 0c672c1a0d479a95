Namespace Pdv
''' <summary>
''' Settings of the Caixa program in estoque.ini. The tabs show what the ini holds; Gravar
''' writes them back through cGravaDados, and the receipt printer through cPrintManagement_SAT.
''' </summary>
Public Class frmConfigCaixa
    ''' <summary>
    ''' A single instance serves both the load of the form and the printer combo event.
    ''' </summary>
    Dim Impressoras As New cPrintManagement_SAT
    ' [Caixa]TempoAtualizaPedAuto and [Caixa]MostrarMaximoBaixados, in the order of the combos.
    Dim Tempos() As String = {"NaoAtualizar", "60000", "180000", "300000", "600000", "900000", "1800000"}
    Dim Baixados() As String = {"1D", "2D", "3D", "1S", "2S", "1M", "todos"}

    ''' <summary>
    ''' The ini is re-read on every showing, so changes left by Sair or Escape are gone the next
    ''' time. Hiding the form does nothing.
    ''' </summary>
    Private Sub frmConfigCaixa_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        cboxImpressoraECF.Text = Fu_le_Meuini("Sistema", "ImpressoraFiscal", 20).Trim
        chkImpManual.Checked = Ligado("Caixa", "ImpressaoManualCFe")
        chkImpAutoSAT.Checked = Ligado("SAT", "ImpAutomaticaSAT")
        chkPerguntarImprimir.Checked = Ligado("Caixa", "PerguntarImprimir")
        chkCodBarras.Checked = Ligado("Cupom", "ImprimeBarras")

        chkSelecionaImpCupVen.Checked = Ligado("Caixa", "SelecionarImpressora")
        chkVisualizaPedImpresso.Checked = Ligado("Caixa", "VisualizarPedido")
        chkImpDiretaNaoFical.Checked = Ligado("Caixa", "Imprime")
        ' The header lines are kept as stored, leading spaces included; they are not trimmed like
        ' the other fields.
        txtCab1.Text = Fu_le_Meuini("Pedido", "CabPed1", 100)
        txtCab2.Text = Fu_le_Meuini("Pedido", "CabPed2", 100)
        txtCab3.Text = Fu_le_Meuini("Pedido", "CabPed3", 100)
        txtCab4.Text = Fu_le_Meuini("Pedido", "CabPed4", 100)
        txtCab5.Text = Fu_le_Meuini("Pedido", "CabPed5", 100)

        chkSATAtivo.Checked = Ligado("SAT", "Ativo")
        ' CheckedChanged is not raised when Checked keeps its value, so the group is enabled here
        ' explicitly as well.
        gbSAT.Enabled = chkSATAtivo.Checked
        chkBaixaEstoque.Checked = Ligado("Caixa", "BaixarEstoque")
        cboxModuloSat.Text = Fu_le_Meuini("SAT", "ModuloSAT", 20).Trim
        chkVisualizaCupomSAT.Checked = Ligado("SAT", "VisualizaCupomSAT")

        txtTotalLinhasGrid.Text = Fu_le_Meuini("Caixa", "LimiteLinhasGrid", 5).Trim
        ' IndexOf gives -1 for a value that is not in the array, which leaves the combo with no
        ' selection. "60000" selects item 1.
        cboxAtualizaPedidos.SelectedIndex = Array.IndexOf(Tempos, Fu_le_Meuini("Caixa", "TempoAtualizaPedAuto", 15).Trim)
        cboxDiasBaixados.SelectedIndex = Array.IndexOf(Baixados, Fu_le_Meuini("Caixa", "MostrarMaximoBaixados", 10).Trim)

        Impressoras.DefaultPrintReport()
    End Sub

    ''' <summary>
    ''' Only "S" counts as on, in either case and after trimming. A blank, missing or any other
    ''' value is off, e.g. " s " gives True and "N" gives False.
    ''' </summary>
    Private Function Ligado(Secao As String, Chave As String) As Boolean
        Return Fu_le_Meuini(Secao, Chave, 3).Trim.ToUpper = "S"
    End Function

    Private Sub chkSATAtivo_CheckedChanged(sender As Object, e As EventArgs) Handles chkSATAtivo.CheckedChanged
        gbSAT.Enabled = chkSATAtivo.Checked
    End Sub

    Private Sub cboxImpPadraoSAT_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboxImpPadraoSAT.SelectionChangeCommitted
        ' SelectionChangeCommitted is raised by the user's choice, not by code setting the
        ' selection, so filling the form does not trigger it.
        Impressoras.SelecionaImpressora(cboxImpPadraoSAT)
    End Sub

    Private Sub cmdGravar_Click(sender As Object, e As EventArgs) Handles cmdGravar.Click
        Dim Grava As New cGravaDados
        ' The four groups of tabs are written one after another, and the confirmation appears only
        ' after all of them return.
        Grava.GravaDadosAbas_CupomFiscal()
        Grava.GravandoDadosAbas_CupomSimples()
        Grava.GravandoDadosAbas_SAT()
        Grava.GravandoDadosAbas_Geral()
        MsgBox("Configurações gravadas.", MsgBoxStyle.Information)
        Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub

    Private Sub frmConfigCaixa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape leaves like Sair, writing nothing.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
End Namespace
