Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCaixa
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tbCupomFiscal = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboxImpressoraECF = New System.Windows.Forms.ComboBox()
        Me.chkImpManual = New System.Windows.Forms.CheckBox()
        Me.chkImpAutoSAT = New System.Windows.Forms.CheckBox()
        Me.chkPerguntarImprimir = New System.Windows.Forms.CheckBox()
        Me.chkCodBarras = New System.Windows.Forms.CheckBox()
        Me.tbCupomSimples = New System.Windows.Forms.TabPage()
        Me.chkSelecionaImpCupVen = New System.Windows.Forms.CheckBox()
        Me.chkVisualizaPedImpresso = New System.Windows.Forms.CheckBox()
        Me.chkImpDiretaNaoFical = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCab1 = New System.Windows.Forms.TextBox()
        Me.txtCab2 = New System.Windows.Forms.TextBox()
        Me.txtCab3 = New System.Windows.Forms.TextBox()
        Me.txtCab4 = New System.Windows.Forms.TextBox()
        Me.txtCab5 = New System.Windows.Forms.TextBox()
        Me.tbSAT = New System.Windows.Forms.TabPage()
        Me.chkSATAtivo = New System.Windows.Forms.CheckBox()
        Me.chkBaixaEstoque = New System.Windows.Forms.CheckBox()
        Me.gbSAT = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboxModuloSat = New System.Windows.Forms.ComboBox()
        Me.chkVisualizaCupomSAT = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboxImpPadraoSAT = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblImpSATDefault = New System.Windows.Forms.Label()
        Me.tbGeral = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtTotalLinhasGrid = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboxAtualizaPedidos = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboxDiasBaixados = New System.Windows.Forms.ComboBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.tabControl.SuspendLayout()
        Me.tbCupomFiscal.SuspendLayout()
        Me.tbCupomSimples.SuspendLayout()
        Me.tbSAT.SuspendLayout()
        Me.gbSAT.SuspendLayout()
        Me.tbGeral.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tbCupomFiscal)
        Me.tabControl.Controls.Add(Me.tbCupomSimples)
        Me.tabControl.Controls.Add(Me.tbSAT)
        Me.tabControl.Controls.Add(Me.tbGeral)
        Me.tabControl.Location = New System.Drawing.Point(8, 8)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.Size = New System.Drawing.Size(444, 260)
        Me.tabControl.TabIndex = 0
        '
        'tbCupomFiscal
        '
        Me.tbCupomFiscal.Controls.Add(Me.Label1)
        Me.tbCupomFiscal.Controls.Add(Me.cboxImpressoraECF)
        Me.tbCupomFiscal.Controls.Add(Me.chkImpManual)
        Me.tbCupomFiscal.Controls.Add(Me.chkImpAutoSAT)
        Me.tbCupomFiscal.Controls.Add(Me.chkPerguntarImprimir)
        Me.tbCupomFiscal.Controls.Add(Me.chkCodBarras)
        Me.tbCupomFiscal.Location = New System.Drawing.Point(4, 22)
        Me.tbCupomFiscal.Name = "tbCupomFiscal"
        Me.tbCupomFiscal.Size = New System.Drawing.Size(436, 234)
        Me.tbCupomFiscal.TabIndex = 0
        Me.tbCupomFiscal.Text = "Cupom Fiscal"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Impressora fiscal"
        Me.Label1.AutoSize = True
        '
        'cboxImpressoraECF
        '
        Me.cboxImpressoraECF.Location = New System.Drawing.Point(140, 14)
        Me.cboxImpressoraECF.Name = "cboxImpressoraECF"
        Me.cboxImpressoraECF.Size = New System.Drawing.Size(180, 21)
        Me.cboxImpressoraECF.TabIndex = 1
        Me.cboxImpressoraECF.Items.AddRange(New Object() {"", "Bematech", "Sweda"})
        '
        'chkImpManual
        '
        Me.chkImpManual.Location = New System.Drawing.Point(12, 50)
        Me.chkImpManual.Name = "chkImpManual"
        Me.chkImpManual.Size = New System.Drawing.Size(300, 20)
        Me.chkImpManual.TabIndex = 2
        Me.chkImpManual.Text = "Impressão manual do CF-e"
        '
        'chkImpAutoSAT
        '
        Me.chkImpAutoSAT.Location = New System.Drawing.Point(12, 76)
        Me.chkImpAutoSAT.Name = "chkImpAutoSAT"
        Me.chkImpAutoSAT.Size = New System.Drawing.Size(300, 20)
        Me.chkImpAutoSAT.TabIndex = 3
        Me.chkImpAutoSAT.Text = "Impressão automática do CF-e ao receber"
        '
        'chkPerguntarImprimir
        '
        Me.chkPerguntarImprimir.Location = New System.Drawing.Point(12, 102)
        Me.chkPerguntarImprimir.Name = "chkPerguntarImprimir"
        Me.chkPerguntarImprimir.Size = New System.Drawing.Size(300, 20)
        Me.chkPerguntarImprimir.TabIndex = 4
        Me.chkPerguntarImprimir.Text = "Perguntar antes de imprimir"
        '
        'chkCodBarras
        '
        Me.chkCodBarras.Location = New System.Drawing.Point(12, 128)
        Me.chkCodBarras.Name = "chkCodBarras"
        Me.chkCodBarras.Size = New System.Drawing.Size(300, 20)
        Me.chkCodBarras.TabIndex = 5
        Me.chkCodBarras.Text = "Imprimir código de barras no cupom"
        '
        'tbCupomSimples
        '
        Me.tbCupomSimples.Controls.Add(Me.chkSelecionaImpCupVen)
        Me.tbCupomSimples.Controls.Add(Me.chkVisualizaPedImpresso)
        Me.tbCupomSimples.Controls.Add(Me.chkImpDiretaNaoFical)
        Me.tbCupomSimples.Controls.Add(Me.Label2)
        Me.tbCupomSimples.Controls.Add(Me.txtCab1)
        Me.tbCupomSimples.Controls.Add(Me.txtCab2)
        Me.tbCupomSimples.Controls.Add(Me.txtCab3)
        Me.tbCupomSimples.Controls.Add(Me.txtCab4)
        Me.tbCupomSimples.Controls.Add(Me.txtCab5)
        Me.tbCupomSimples.Location = New System.Drawing.Point(4, 22)
        Me.tbCupomSimples.Name = "tbCupomSimples"
        Me.tbCupomSimples.Size = New System.Drawing.Size(436, 234)
        Me.tbCupomSimples.TabIndex = 1
        Me.tbCupomSimples.Text = "Cupom Não Fiscal"
        '
        'chkSelecionaImpCupVen
        '
        Me.chkSelecionaImpCupVen.Location = New System.Drawing.Point(12, 10)
        Me.chkSelecionaImpCupVen.Name = "chkSelecionaImpCupVen"
        Me.chkSelecionaImpCupVen.Size = New System.Drawing.Size(300, 20)
        Me.chkSelecionaImpCupVen.TabIndex = 0
        Me.chkSelecionaImpCupVen.Text = "Selecionar impressora"
        '
        'chkVisualizaPedImpresso
        '
        Me.chkVisualizaPedImpresso.Location = New System.Drawing.Point(12, 34)
        Me.chkVisualizaPedImpresso.Name = "chkVisualizaPedImpresso"
        Me.chkVisualizaPedImpresso.Size = New System.Drawing.Size(300, 20)
        Me.chkVisualizaPedImpresso.TabIndex = 1
        Me.chkVisualizaPedImpresso.Text = "Visualizar pedido antes de imprimir"
        '
        'chkImpDiretaNaoFical
        '
        Me.chkImpDiretaNaoFical.Location = New System.Drawing.Point(12, 58)
        Me.chkImpDiretaNaoFical.Name = "chkImpDiretaNaoFical"
        Me.chkImpDiretaNaoFical.Size = New System.Drawing.Size(300, 20)
        Me.chkImpDiretaNaoFical.TabIndex = 2
        Me.chkImpDiretaNaoFical.Text = "Impressão direta"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Cabeçalho do pedido"
        Me.Label2.AutoSize = True
        '
        'txtCab1
        '
        Me.txtCab1.Location = New System.Drawing.Point(12, 104)
        Me.txtCab1.Name = "txtCab1"
        Me.txtCab1.Size = New System.Drawing.Size(410, 20)
        Me.txtCab1.TabIndex = 4
        '
        'txtCab2
        '
        Me.txtCab2.Location = New System.Drawing.Point(12, 128)
        Me.txtCab2.Name = "txtCab2"
        Me.txtCab2.Size = New System.Drawing.Size(410, 20)
        Me.txtCab2.TabIndex = 5
        '
        'txtCab3
        '
        Me.txtCab3.Location = New System.Drawing.Point(12, 152)
        Me.txtCab3.Name = "txtCab3"
        Me.txtCab3.Size = New System.Drawing.Size(410, 20)
        Me.txtCab3.TabIndex = 6
        '
        'txtCab4
        '
        Me.txtCab4.Location = New System.Drawing.Point(12, 176)
        Me.txtCab4.Name = "txtCab4"
        Me.txtCab4.Size = New System.Drawing.Size(410, 20)
        Me.txtCab4.TabIndex = 7
        '
        'txtCab5
        '
        Me.txtCab5.Location = New System.Drawing.Point(12, 200)
        Me.txtCab5.Name = "txtCab5"
        Me.txtCab5.Size = New System.Drawing.Size(410, 20)
        Me.txtCab5.TabIndex = 8
        '
        'tbSAT
        '
        Me.tbSAT.Controls.Add(Me.chkSATAtivo)
        Me.tbSAT.Controls.Add(Me.chkBaixaEstoque)
        Me.tbSAT.Controls.Add(Me.gbSAT)
        Me.tbSAT.Location = New System.Drawing.Point(4, 22)
        Me.tbSAT.Name = "tbSAT"
        Me.tbSAT.Size = New System.Drawing.Size(436, 234)
        Me.tbSAT.TabIndex = 2
        Me.tbSAT.Text = "SAT"
        '
        'chkSATAtivo
        '
        Me.chkSATAtivo.Location = New System.Drawing.Point(12, 10)
        Me.chkSATAtivo.Name = "chkSATAtivo"
        Me.chkSATAtivo.Size = New System.Drawing.Size(200, 20)
        Me.chkSATAtivo.TabIndex = 0
        Me.chkSATAtivo.Text = "SAT ativo"
        '
        'chkBaixaEstoque
        '
        Me.chkBaixaEstoque.Location = New System.Drawing.Point(220, 10)
        Me.chkBaixaEstoque.Name = "chkBaixaEstoque"
        Me.chkBaixaEstoque.Size = New System.Drawing.Size(200, 20)
        Me.chkBaixaEstoque.TabIndex = 1
        Me.chkBaixaEstoque.Text = "Baixar estoque ao receber"
        '
        'gbSAT
        '
        Me.gbSAT.Controls.Add(Me.Label3)
        Me.gbSAT.Controls.Add(Me.cboxModuloSat)
        Me.gbSAT.Controls.Add(Me.chkVisualizaCupomSAT)
        Me.gbSAT.Controls.Add(Me.Label4)
        Me.gbSAT.Controls.Add(Me.cboxImpPadraoSAT)
        Me.gbSAT.Controls.Add(Me.Label5)
        Me.gbSAT.Controls.Add(Me.lblImpSATDefault)
        Me.gbSAT.Location = New System.Drawing.Point(12, 36)
        Me.gbSAT.Name = "gbSAT"
        Me.gbSAT.Size = New System.Drawing.Size(410, 190)
        Me.gbSAT.TabIndex = 2
        Me.gbSAT.Text = "Equipamento SAT"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Módulo SAT"
        Me.Label3.AutoSize = True
        '
        'cboxModuloSat
        '
        Me.cboxModuloSat.Location = New System.Drawing.Point(130, 22)
        Me.cboxModuloSat.Name = "cboxModuloSat"
        Me.cboxModuloSat.Size = New System.Drawing.Size(150, 21)
        Me.cboxModuloSat.TabIndex = 1
        Me.cboxModuloSat.Items.AddRange(New Object() {"Bematech", "Dimep", "Sweda"})
        '
        'chkVisualizaCupomSAT
        '
        Me.chkVisualizaCupomSAT.Location = New System.Drawing.Point(10, 54)
        Me.chkVisualizaCupomSAT.Name = "chkVisualizaCupomSAT"
        Me.chkVisualizaCupomSAT.Size = New System.Drawing.Size(300, 20)
        Me.chkVisualizaCupomSAT.TabIndex = 2
        Me.chkVisualizaCupomSAT.Text = "Visualizar cupom SAT antes de imprimir"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Impressora do cupom"
        Me.Label4.AutoSize = True
        '
        'cboxImpPadraoSAT
        '
        Me.cboxImpPadraoSAT.Location = New System.Drawing.Point(130, 84)
        Me.cboxImpPadraoSAT.Name = "cboxImpPadraoSAT"
        Me.cboxImpPadraoSAT.Size = New System.Drawing.Size(270, 21)
        Me.cboxImpPadraoSAT.TabIndex = 4
        Me.cboxImpPadraoSAT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Impressora atual:"
        Me.Label5.AutoSize = True
        '
        'lblImpSATDefault
        '
        Me.lblImpSATDefault.Location = New System.Drawing.Point(130, 120)
        Me.lblImpSATDefault.Name = "lblImpSATDefault"
        Me.lblImpSATDefault.Size = New System.Drawing.Size(270, 20)
        Me.lblImpSATDefault.TabIndex = 6
        Me.lblImpSATDefault.Text = ""
        '
        'tbGeral
        '
        Me.tbGeral.Controls.Add(Me.Label6)
        Me.tbGeral.Controls.Add(Me.txtTotalLinhasGrid)
        Me.tbGeral.Controls.Add(Me.Label7)
        Me.tbGeral.Controls.Add(Me.cboxAtualizaPedidos)
        Me.tbGeral.Controls.Add(Me.Label8)
        Me.tbGeral.Controls.Add(Me.cboxDiasBaixados)
        Me.tbGeral.Location = New System.Drawing.Point(4, 22)
        Me.tbGeral.Name = "tbGeral"
        Me.tbGeral.Size = New System.Drawing.Size(436, 234)
        Me.tbGeral.TabIndex = 3
        Me.tbGeral.Text = "Geral"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Linhas no grid"
        Me.Label6.AutoSize = True
        '
        'txtTotalLinhasGrid
        '
        Me.txtTotalLinhasGrid.Location = New System.Drawing.Point(160, 14)
        Me.txtTotalLinhasGrid.Name = "txtTotalLinhasGrid"
        Me.txtTotalLinhasGrid.Size = New System.Drawing.Size(80, 20)
        Me.txtTotalLinhasGrid.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Atualizar pedidos"
        Me.Label7.AutoSize = True
        '
        'cboxAtualizaPedidos
        '
        Me.cboxAtualizaPedidos.Location = New System.Drawing.Point(160, 46)
        Me.cboxAtualizaPedidos.Name = "cboxAtualizaPedidos"
        Me.cboxAtualizaPedidos.Size = New System.Drawing.Size(160, 21)
        Me.cboxAtualizaPedidos.TabIndex = 3
        Me.cboxAtualizaPedidos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxAtualizaPedidos.Items.AddRange(New Object() {"Não Atualizar", "01 Minuto", "03 Minutos", "05 Minutos", "10 Minutos", "15 Minutos", "30 Minutos"})
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Mostrar baixados de"
        Me.Label8.AutoSize = True
        '
        'cboxDiasBaixados
        '
        Me.cboxDiasBaixados.Location = New System.Drawing.Point(160, 78)
        Me.cboxDiasBaixados.Name = "cboxDiasBaixados"
        Me.cboxDiasBaixados.Size = New System.Drawing.Size(160, 21)
        Me.cboxDiasBaixados.TabIndex = 5
        Me.cboxDiasBaixados.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxDiasBaixados.Items.AddRange(New Object() {"1 dia atrás", "2 dia atrás", "3 dia atrás", "1 semana atrás", "2 semanas atrás", "1 mês atrás", "todos"})
        '
        'cmdGravar
        '
        Me.cmdGravar.Location = New System.Drawing.Point(246, 278)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(100, 40)
        Me.cmdGravar.TabIndex = 1
        Me.cmdGravar.Text = "Gravar"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(352, 278)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 40)
        Me.cmdSair.TabIndex = 2
        Me.cmdSair.Text = "Sair"
        '
        'frmConfigCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 330)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "frmConfigCaixa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurações do Caixa"
        Me.tbGeral.ResumeLayout(False)
        Me.tbGeral.PerformLayout()
        Me.gbSAT.ResumeLayout(False)
        Me.gbSAT.PerformLayout()
        Me.tbSAT.ResumeLayout(False)
        Me.tbSAT.PerformLayout()
        Me.tbCupomSimples.ResumeLayout(False)
        Me.tbCupomSimples.PerformLayout()
        Me.tbCupomFiscal.ResumeLayout(False)
        Me.tbCupomFiscal.PerformLayout()
        Me.tabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tbCupomFiscal As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboxImpressoraECF As System.Windows.Forms.ComboBox
    Friend WithEvents chkImpManual As System.Windows.Forms.CheckBox
    Friend WithEvents chkImpAutoSAT As System.Windows.Forms.CheckBox
    Friend WithEvents chkPerguntarImprimir As System.Windows.Forms.CheckBox
    Friend WithEvents chkCodBarras As System.Windows.Forms.CheckBox
    Friend WithEvents tbCupomSimples As System.Windows.Forms.TabPage
    Friend WithEvents chkSelecionaImpCupVen As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisualizaPedImpresso As System.Windows.Forms.CheckBox
    Friend WithEvents chkImpDiretaNaoFical As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCab1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab4 As System.Windows.Forms.TextBox
    Friend WithEvents txtCab5 As System.Windows.Forms.TextBox
    Friend WithEvents tbSAT As System.Windows.Forms.TabPage
    Friend WithEvents chkSATAtivo As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaixaEstoque As System.Windows.Forms.CheckBox
    Friend WithEvents gbSAT As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboxModuloSat As System.Windows.Forms.ComboBox
    Friend WithEvents chkVisualizaCupomSAT As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboxImpPadraoSAT As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblImpSATDefault As System.Windows.Forms.Label
    Friend WithEvents tbGeral As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTotalLinhasGrid As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboxAtualizaPedidos As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboxDiasBaixados As System.Windows.Forms.ComboBox
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
