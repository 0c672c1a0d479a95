Namespace Pdv
Partial Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcurarPedido))
        Me.DataGridProcuraPed = New GradePdv()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConsultasNFCeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LimparDadosDaNFCeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboxFiltroClass = New System.Windows.Forms.ComboBox()
        Me.txtFiltroProcura = New System.Windows.Forms.TextBox()
        Me.lblFiltro = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.BtnImprimir = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboStatus = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioSAT = New System.Windows.Forms.RadioButton()
        Me.radioDevolução = New System.Windows.Forms.RadioButton()
        Me.RadioPedidosRecebidos = New System.Windows.Forms.RadioButton()
        Me.RadioComandasAberto = New System.Windows.Forms.RadioButton()
        Me.RadioProdutos = New System.Windows.Forms.RadioButton()
        Me.RadioResumo = New System.Windows.Forms.RadioButton()
        Me.radioPedidos = New System.Windows.Forms.RadioButton()
        Me.ComboProcura = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboFiltro = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtDataFinalFiltro = New System.Windows.Forms.DateTimePicker()
        Me.dtDataInicialFiltro = New System.Windows.Forms.DateTimePicker()
        Me.BotãoFiltrar = New System.Windows.Forms.Button()
        Me.txtTESTEE = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DataGridViewItens = New GradePdv()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LblRetira = New System.Windows.Forms.Label()
        Me.LblSangria = New System.Windows.Forms.Label()
        Me.LblSdoCaixa = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        CType(Me.DataGridProcuraPed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridViewItens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridProcuraPed
        '
        Me.DataGridProcuraPed.AllowUserToAddRows = False
        Me.DataGridProcuraPed.AllowUserToDeleteRows = False
        Me.DataGridProcuraPed.AllowUserToResizeColumns = False
        Me.DataGridProcuraPed.AllowUserToResizeRows = False
        Me.DataGridProcuraPed.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridProcuraPed.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridProcuraPed.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridProcuraPed.Location = New System.Drawing.Point(12, 115)
        Me.DataGridProcuraPed.Name = "DataGridProcuraPed"
        Me.DataGridProcuraPed.ReadOnly = True
        Me.DataGridProcuraPed.RowHeadersVisible = False
        Me.DataGridProcuraPed.Size = New System.Drawing.Size(1008, 266)
        Me.DataGridProcuraPed.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ConsultasNFCeToolStripMenuItem, Me.LimparDadosDaNFCeToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(200, 92)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.ToolStripMenuItem1.Text = "Inserir e-mail"
        '
        'ConsultasNFCeToolStripMenuItem
        '
        Me.ConsultasNFCeToolStripMenuItem.Name = "ConsultasNFCeToolStripMenuItem"
        Me.ConsultasNFCeToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ConsultasNFCeToolStripMenuItem.Text = "Consultar NFC-e"
        '
        'LimparDadosDaNFCeToolStripMenuItem
        '
        Me.LimparDadosDaNFCeToolStripMenuItem.Name = "LimparDadosDaNFCeToolStripMenuItem"
        Me.LimparDadosDaNFCeToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LimparDadosDaNFCeToolStripMenuItem.Text = "Limpar dados da NFC-e"
        '
        'cboxFiltroClass
        '
        Me.cboxFiltroClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxFiltroClass.FormattingEnabled = True
        Me.cboxFiltroClass.Location = New System.Drawing.Point(58, 41)
        Me.cboxFiltroClass.Name = "cboxFiltroClass"
        Me.cboxFiltroClass.Size = New System.Drawing.Size(230, 21)
        Me.cboxFiltroClass.Sorted = True
        Me.cboxFiltroClass.TabIndex = 1
        '
        'txtFiltroProcura
        '
        Me.txtFiltroProcura.Location = New System.Drawing.Point(308, 42)
        Me.txtFiltroProcura.Name = "txtFiltroProcura"
        Me.txtFiltroProcura.Size = New System.Drawing.Size(122, 20)
        Me.txtFiltroProcura.TabIndex = 2
        '
        'lblFiltro
        '
        Me.lblFiltro.AutoSize = True
        Me.lblFiltro.ForeColor = System.Drawing.Color.Blue
        Me.lblFiltro.Location = New System.Drawing.Point(309, 26)
        Me.lblFiltro.Name = "lblFiltro"
        Me.lblFiltro.Size = New System.Drawing.Size(0, 13)
        Me.lblFiltro.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Período:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.BtnImprimir)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.cmdSair)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboStatus)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.ComboProcura)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboFiltro)
        Me.GroupBox1.Controls.Add(Me.txtFiltroProcura)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.dtDataFinalFiltro)
        Me.GroupBox1.Controls.Add(Me.dtDataInicialFiltro)
        Me.GroupBox1.Controls.Add(Me.BotãoFiltrar)
        Me.GroupBox1.Controls.Add(Me.txtTESTEE)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboxFiltroClass)
        Me.GroupBox1.Controls.Add(Me.lblFiltro)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1014, 107)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button5.ForeColor = System.Drawing.Color.Black
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button5.Location = New System.Drawing.Point(702, 5)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(51, 71)
        Me.Button5.TabIndex = 30
        Me.Button5.Text = "SAT e-mail"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Button5, "Enviar SAT por e-mail ")
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button4.ForeColor = System.Drawing.Color.Black
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button4.Location = New System.Drawing.Point(816, 5)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(63, 71)
        Me.Button4.TabIndex = 29
        Me.Button4.Text = "Reimprimir SAT"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Button4, "Reimprimir Cupom SAT Fiscal")
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button3.Location = New System.Drawing.Point(754, 5)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(61, 71)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "Cancelar SAT"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Button3, "Cancelar Cupom SAT Fiscal")
        Me.Button3.UseVisualStyleBackColor = True
        '
        'BtnImprimir
        '
        Me.BtnImprimir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnImprimir.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnImprimir.ForeColor = System.Drawing.Color.Black
        Me.BtnImprimir.Image = CType(resources.GetObject("BtnImprimir.Image"), System.Drawing.Image)
        Me.BtnImprimir.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnImprimir.Location = New System.Drawing.Point(582, 5)
        Me.BtnImprimir.Name = "BtnImprimir"
        Me.BtnImprimir.Size = New System.Drawing.Size(58, 71)
        Me.BtnImprimir.TabIndex = 27
        Me.BtnImprimir.Text = "Imprimir Pedido"
        Me.BtnImprimir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.BtnImprimir, "Reimprimir pedido")
        Me.BtnImprimir.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.Location = New System.Drawing.Point(880, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(60, 71)
        Me.Button2.TabIndex = 27
        Me.Button2.Text = "Emitir SAT"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Button2, "Gerar Cupom SAT Fiscal")
        Me.Button2.UseVisualStyleBackColor = True
        '
        'cmdSair
        '
        Me.cmdSair.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSair.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSair.Image = My.Resources.Resources.Sair__1_
        Me.cmdSair.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSair.Location = New System.Drawing.Point(941, 5)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(65, 71)
        Me.cmdSair.TabIndex = 26
        Me.cmdSair.Text = "Sair"
        Me.cmdSair.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSair.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(309, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(10, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = " "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(291, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(12, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "x"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(291, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(12, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "x"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(6, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Filtro:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(6, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Status:"
        '
        'ComboStatus
        '
        Me.ComboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboStatus.FormattingEnabled = True
        Me.ComboStatus.Location = New System.Drawing.Point(58, 66)
        Me.ComboStatus.Name = "ComboStatus"
        Me.ComboStatus.Size = New System.Drawing.Size(230, 21)
        Me.ComboStatus.Sorted = True
        Me.ComboStatus.TabIndex = 19
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RadioSAT)
        Me.GroupBox2.Controls.Add(Me.radioDevolução)
        Me.GroupBox2.Controls.Add(Me.RadioPedidosRecebidos)
        Me.GroupBox2.Controls.Add(Me.RadioComandasAberto)
        Me.GroupBox2.Controls.Add(Me.RadioProdutos)
        Me.GroupBox2.Controls.Add(Me.RadioResumo)
        Me.GroupBox2.Controls.Add(Me.radioPedidos)
        Me.GroupBox2.Location = New System.Drawing.Point(392, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(618, 28)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'RadioSAT
        '
        Me.RadioSAT.AutoSize = True
        Me.RadioSAT.ForeColor = System.Drawing.Color.Blue
        Me.RadioSAT.Location = New System.Drawing.Point(145, 11)
        Me.RadioSAT.Name = "RadioSAT"
        Me.RadioSAT.Size = New System.Drawing.Size(46, 17)
        Me.RadioSAT.TabIndex = 14
        Me.RadioSAT.TabStop = True
        Me.RadioSAT.Text = "SAT"
        Me.RadioSAT.UseVisualStyleBackColor = True
        '
        'radioDevolução
        '
        Me.radioDevolução.AutoSize = True
        Me.radioDevolução.ForeColor = System.Drawing.Color.Blue
        Me.radioDevolução.Location = New System.Drawing.Point(208, 12)
        Me.radioDevolução.Name = "radioDevolução"
        Me.radioDevolução.Size = New System.Drawing.Size(77, 17)
        Me.radioDevolução.TabIndex = 13
        Me.radioDevolução.TabStop = True
        Me.radioDevolução.Text = "Devolução"
        Me.radioDevolução.UseVisualStyleBackColor = True
        '
        'RadioPedidosRecebidos
        '
        Me.RadioPedidosRecebidos.AutoSize = True
        Me.RadioPedidosRecebidos.ForeColor = System.Drawing.Color.Blue
        Me.RadioPedidosRecebidos.Location = New System.Drawing.Point(492, 13)
        Me.RadioPedidosRecebidos.Name = "RadioPedidosRecebidos"
        Me.RadioPedidosRecebidos.Size = New System.Drawing.Size(117, 17)
        Me.RadioPedidosRecebidos.TabIndex = 12
        Me.RadioPedidosRecebidos.TabStop = True
        Me.RadioPedidosRecebidos.Text = "Pedidos Recebidos"
        Me.RadioPedidosRecebidos.UseVisualStyleBackColor = True
        '
        'RadioComandasAberto
        '
        Me.RadioComandasAberto.AutoSize = True
        Me.RadioComandasAberto.ForeColor = System.Drawing.Color.Blue
        Me.RadioComandasAberto.Location = New System.Drawing.Point(361, 13)
        Me.RadioComandasAberto.Name = "RadioComandasAberto"
        Me.RadioComandasAberto.Size = New System.Drawing.Size(125, 17)
        Me.RadioComandasAberto.TabIndex = 11
        Me.RadioComandasAberto.TabStop = True
        Me.RadioComandasAberto.Text = "Comandas em aberto"
        Me.RadioComandasAberto.UseVisualStyleBackColor = True
        '
        'RadioProdutos
        '
        Me.RadioProdutos.AutoSize = True
        Me.RadioProdutos.ForeColor = System.Drawing.Color.Blue
        Me.RadioProdutos.Location = New System.Drawing.Point(291, 12)
        Me.RadioProdutos.Name = "RadioProdutos"
        Me.RadioProdutos.Size = New System.Drawing.Size(64, 17)
        Me.RadioProdutos.TabIndex = 10
        Me.RadioProdutos.TabStop = True
        Me.RadioProdutos.Text = "Resumo"
        Me.RadioProdutos.UseVisualStyleBackColor = True
        '
        'RadioResumo
        '
        Me.RadioResumo.AutoSize = True
        Me.RadioResumo.ForeColor = System.Drawing.Color.Blue
        Me.RadioResumo.Location = New System.Drawing.Point(75, 11)
        Me.RadioResumo.Name = "RadioResumo"
        Me.RadioResumo.Size = New System.Drawing.Size(51, 17)
        Me.RadioResumo.TabIndex = 9
        Me.RadioResumo.TabStop = True
        Me.RadioResumo.Text = "Caixa"
        Me.RadioResumo.UseVisualStyleBackColor = True
        '
        'radioPedidos
        '
        Me.radioPedidos.AutoSize = True
        Me.radioPedidos.ForeColor = System.Drawing.Color.Blue
        Me.radioPedidos.Location = New System.Drawing.Point(6, 11)
        Me.radioPedidos.Name = "radioPedidos"
        Me.radioPedidos.Size = New System.Drawing.Size(63, 17)
        Me.radioPedidos.TabIndex = 8
        Me.radioPedidos.TabStop = True
        Me.radioPedidos.Text = "Pedidos"
        Me.radioPedidos.UseVisualStyleBackColor = True
        '
        'ComboProcura
        '
        Me.ComboProcura.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProcura.FormattingEnabled = True
        Me.ComboProcura.Location = New System.Drawing.Point(308, 41)
        Me.ComboProcura.Name = "ComboProcura"
        Me.ComboProcura.Size = New System.Drawing.Size(122, 21)
        Me.ComboProcura.Sorted = True
        Me.ComboProcura.TabIndex = 17
        Me.ComboProcura.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(640, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(61, 71)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "Relatório Caixa"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Button1, "Filtrar recebimentos no caixa")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(305, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Exibir pedidos:"
        '
        'ComboFiltro
        '
        Me.ComboFiltro.FormattingEnabled = True
        Me.ComboFiltro.Location = New System.Drawing.Point(386, 17)
        Me.ComboFiltro.Name = "ComboFiltro"
        Me.ComboFiltro.Size = New System.Drawing.Size(44, 21)
        Me.ComboFiltro.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(168, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "a"
        '
        'dtDataFinalFiltro
        '
        Me.dtDataFinalFiltro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDataFinalFiltro.Location = New System.Drawing.Point(187, 18)
        Me.dtDataFinalFiltro.Name = "dtDataFinalFiltro"
        Me.dtDataFinalFiltro.Size = New System.Drawing.Size(101, 20)
        Me.dtDataFinalFiltro.TabIndex = 10
        '
        'dtDataInicialFiltro
        '
        Me.dtDataInicialFiltro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDataInicialFiltro.Location = New System.Drawing.Point(58, 18)
        Me.dtDataInicialFiltro.Name = "dtDataInicialFiltro"
        Me.dtDataInicialFiltro.Size = New System.Drawing.Size(104, 20)
        Me.dtDataInicialFiltro.TabIndex = 10
        '
        'BotãoFiltrar
        '
        Me.BotãoFiltrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotãoFiltrar.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BotãoFiltrar.ForeColor = System.Drawing.Color.Black
        Me.BotãoFiltrar.Image = CType(resources.GetObject("BotãoFiltrar.Image"), System.Drawing.Image)
        Me.BotãoFiltrar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotãoFiltrar.Location = New System.Drawing.Point(523, 5)
        Me.BotãoFiltrar.Name = "BotãoFiltrar"
        Me.BotãoFiltrar.Size = New System.Drawing.Size(58, 71)
        Me.BotãoFiltrar.TabIndex = 13
        Me.BotãoFiltrar.Text = "Filtrar Pedidos"
        Me.BotãoFiltrar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotãoFiltrar.UseVisualStyleBackColor = True
        '
        'txtTESTEE
        '
        Me.txtTESTEE.Enabled = False
        Me.txtTESTEE.Location = New System.Drawing.Point(439, 17)
        Me.txtTESTEE.Name = "txtTESTEE"
        Me.txtTESTEE.Size = New System.Drawing.Size(80, 20)
        Me.txtTESTEE.TabIndex = 6
        Me.txtTESTEE.Visible = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(12, 490)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Total R$"
        '
        'DataGridViewItens
        '
        Me.DataGridViewItens.AllowUserToAddRows = False
        Me.DataGridViewItens.AllowUserToDeleteRows = False
        Me.DataGridViewItens.AllowUserToResizeColumns = False
        Me.DataGridViewItens.AllowUserToResizeRows = False
        Me.DataGridViewItens.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewItens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewItens.Location = New System.Drawing.Point(12, 387)
        Me.DataGridViewItens.Name = "DataGridViewItens"
        Me.DataGridViewItens.ReadOnly = True
        Me.DataGridViewItens.RowHeadersVisible = False
        Me.DataGridViewItens.Size = New System.Drawing.Size(1006, 100)
        Me.DataGridViewItens.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(544, 490)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 16)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Total R$"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.Location = New System.Drawing.Point(333, 490)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 16)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Total R$"
        '
        'LblRetira
        '
        Me.LblRetira.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblRetira.AutoSize = True
        Me.LblRetira.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRetira.ForeColor = System.Drawing.Color.Blue
        Me.LblRetira.Location = New System.Drawing.Point(180, 490)
        Me.LblRetira.Name = "LblRetira"
        Me.LblRetira.Size = New System.Drawing.Size(59, 16)
        Me.LblRetira.TabIndex = 11
        Me.LblRetira.Text = "Total R$"
        '
        'LblSangria
        '
        Me.LblSangria.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblSangria.AutoSize = True
        Me.LblSangria.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSangria.ForeColor = System.Drawing.Color.Blue
        Me.LblSangria.Location = New System.Drawing.Point(724, 490)
        Me.LblSangria.Name = "LblSangria"
        Me.LblSangria.Size = New System.Drawing.Size(59, 16)
        Me.LblSangria.TabIndex = 12
        Me.LblSangria.Text = "Total R$"
        '
        'LblSdoCaixa
        '
        Me.LblSdoCaixa.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblSdoCaixa.AutoSize = True
        Me.LblSdoCaixa.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSdoCaixa.ForeColor = System.Drawing.Color.Blue
        Me.LblSdoCaixa.Location = New System.Drawing.Point(897, 490)
        Me.LblSdoCaixa.Name = "LblSdoCaixa"
        Me.LblSdoCaixa.Size = New System.Drawing.Size(59, 16)
        Me.LblSdoCaixa.TabIndex = 28
        Me.LblSdoCaixa.Text = "Total R$"
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(263, 506)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "F2 - Log Sat "
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(376, 506)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 13)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "F3 - Pdf Sat "
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(461, 506)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 13)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "F4 - Receber"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(544, 506)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 13)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "F6 - Sangria"
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(638, 506)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 13)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "F7 - Vr. Cupons"
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(749, 506)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(94, 13)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "F9-Recebe Retira "
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(875, 506)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(138, 13)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "F11-Resumo Recebimentos"
        '
        'frmProcurarPedido
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FloralWhite
        Me.ClientSize = New System.Drawing.Size(1030, 523)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.LblSdoCaixa)
        Me.Controls.Add(Me.LblSangria)
        Me.Controls.Add(Me.LblRetira)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DataGridViewItens)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DataGridProcuraPed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "frmProcurarPedido"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Procurar Pedido"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridProcuraPed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridViewItens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
