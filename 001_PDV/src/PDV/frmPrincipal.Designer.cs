namespace PDV
{
    public partial class frmPrincipal
    {
        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPrincipal));
            this.panelFrameSuperior = new DevExpress.XtraEditors.PanelControl();
            this.pictureLogoEmpresa = new System.Windows.Forms.PictureBox();
            this.pnlOperador = new System.Windows.Forms.Panel();
            this.lblOperador = new System.Windows.Forms.Label();
            this.lblCodigoOperador = new System.Windows.Forms.Label();
            this.lbl10 = new System.Windows.Forms.Label();
            this.lbl11 = new System.Windows.Forms.Label();
            this.pnlData = new System.Windows.Forms.Panel();
            this.lblDataConteudo = new System.Windows.Forms.Label();
            this.lblHoraConteudo = new System.Windows.Forms.Label();
            this.lbl5 = new System.Windows.Forms.Label();
            this.lbl6 = new System.Windows.Forms.Label();
            this.lblNumeroCaixa = new System.Windows.Forms.Label();
            this.lblCaixa = new System.Windows.Forms.Label();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.pnlBotoes = new System.Windows.Forms.Panel();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.btnSair = new MetroFramework.Controls.MetroButton();
            this.panel7 = new System.Windows.Forms.Panel();
            this.btnInfo = new MetroFramework.Controls.MetroButton();
            this.panel6 = new System.Windows.Forms.Panel();
            this.btnFechar = new MetroFramework.Controls.MetroButton();
            this.panel5 = new System.Windows.Forms.Panel();
            this.btnSuprimento = new MetroFramework.Controls.MetroButton();
            this.panelF12 = new System.Windows.Forms.Panel();
            this.btnSangria = new MetroFramework.Controls.MetroButton();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnCancelarItem = new MetroFramework.Controls.MetroButton();
            this.panel4 = new System.Windows.Forms.Panel();
            this.btnCancelarVenda = new MetroFramework.Controls.MetroButton();
            this.pnlEsquerda = new System.Windows.Forms.Panel();
            this.pnlCentral = new System.Windows.Forms.Panel();
            this.panelFrameProdutos = new DevExpress.XtraEditors.PanelControl();
            this.metroGridProdutos = new MetroFramework.Controls.MetroGrid();
            this.cpfPROCOD = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cpfPRONOM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cpfPROEM = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cpfPROPR = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cpfPROUN = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cpfPROEAN = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlProdutos = new System.Windows.Forms.Panel();
            this.lblProdutos = new System.Windows.Forms.Label();
            this.lblProdutosTitulo = new System.Windows.Forms.Label();
            this.pnlGridProdutos = new System.Windows.Forms.Panel();
            this.panelFrameVenda = new DevExpress.XtraEditors.PanelControl();
            this.gridControlItensVenda = new DevExpress.XtraGrid.GridControl();
            this.gridViewCPI = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.colPROCOD = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colPRONOM = new DevExpress.XtraGrid.Columns.GridColumn();
            this.txtPROCOD = new DevExpress.XtraEditors.ButtonEdit();
            this.txtPRONOM = new DevExpress.XtraEditors.ButtonEdit();
            this.txtPROEM = new DevExpress.XtraEditors.ButtonEdit();
            this.txtPROPR = new DevExpress.XtraEditors.ButtonEdit();
            this.lblCodItemNome = new System.Windows.Forms.Label();
            this.lblValorItem = new System.Windows.Forms.Label();
            this.lblEmbalagem = new System.Windows.Forms.Label();
            this.lblQuantidade = new System.Windows.Forms.Label();
            this.pnlLeft = new System.Windows.Forms.Panel();
            this.panelFrameInferior = new DevExpress.XtraEditors.PanelControl();
            this.lblTotal = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.pnlRight = new DevExpress.XtraEditors.PanelControl();
            this.lblTotalFotter = new System.Windows.Forms.Label();
            this.lblQuantidadeItensFotter = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameSuperior)).BeginInit();
            this.panelFrameSuperior.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureLogoEmpresa)).BeginInit();
            this.pnlOperador.SuspendLayout();
            this.pnlData.SuspendLayout();
            this.pnlBotoes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            this.panel2.SuspendLayout();
            this.pnlEsquerda.SuspendLayout();
            this.pnlCentral.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameProdutos)).BeginInit();
            this.panelFrameProdutos.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.metroGridProdutos)).BeginInit();
            this.pnlProdutos.SuspendLayout();
            this.pnlGridProdutos.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameVenda)).BeginInit();
            this.panelFrameVenda.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlItensVenda)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewCPI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROCOD.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPRONOM.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROEM.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROPR.Properties)).BeginInit();
            this.pnlLeft.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameInferior)).BeginInit();
            this.panelFrameInferior.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlRight)).BeginInit();
            this.pnlRight.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelFrameSuperior
            // 
            this.panelFrameSuperior.Appearance.BackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            this.panelFrameSuperior.Appearance.BackColor2 = System.Drawing.Color.FromArgb(0, 80, 120);
            this.panelFrameSuperior.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.panelFrameSuperior.Appearance.Options.UseBackColor = true;
            this.panelFrameSuperior.Controls.Add(this.pictureLogoEmpresa);
            this.panelFrameSuperior.Controls.Add(this.pnlOperador);
            this.panelFrameSuperior.Controls.Add(this.pnlData);
            this.panelFrameSuperior.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelFrameSuperior.Location = new System.Drawing.Point(0, 0);
            this.panelFrameSuperior.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Office2003;
            this.panelFrameSuperior.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelFrameSuperior.Margin = new System.Windows.Forms.Padding(4);
            this.panelFrameSuperior.Name = "panelFrameSuperior";
            this.panelFrameSuperior.Size = new System.Drawing.Size(1344, 96);
            this.panelFrameSuperior.TabIndex = 9;
            // 
            // pictureLogoEmpresa
            // 
            this.pictureLogoEmpresa.BackColor = System.Drawing.Color.Transparent;
            this.pictureLogoEmpresa.Image = global::PDV.Properties.Resources.Logo;
            this.pictureLogoEmpresa.Location = new System.Drawing.Point(28, 26);
            this.pictureLogoEmpresa.Margin = new System.Windows.Forms.Padding(4);
            this.pictureLogoEmpresa.Name = "pictureLogoEmpresa";
            this.pictureLogoEmpresa.Size = new System.Drawing.Size(197, 38);
            this.pictureLogoEmpresa.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureLogoEmpresa.TabIndex = 6;
            this.pictureLogoEmpresa.TabStop = false;
            // 
            // pnlOperador
            // 
            this.pnlOperador.BackColor = System.Drawing.Color.Transparent;
            this.pnlOperador.Controls.Add(this.lblOperador);
            this.pnlOperador.Controls.Add(this.lblCodigoOperador);
            this.pnlOperador.Controls.Add(this.lbl10);
            this.pnlOperador.Controls.Add(this.lbl11);
            this.pnlOperador.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlOperador.Location = new System.Drawing.Point(768, 2);
            this.pnlOperador.Margin = new System.Windows.Forms.Padding(4);
            this.pnlOperador.Name = "pnlOperador";
            this.pnlOperador.Size = new System.Drawing.Size(267, 92);
            this.pnlOperador.TabIndex = 5;
            // 
            // lblOperador
            // 
            this.lblOperador.AutoSize = true;
            this.lblOperador.Font = new System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOperador.ForeColor = System.Drawing.Color.White;
            this.lblOperador.Location = new System.Drawing.Point(4, 64);
            this.lblOperador.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblOperador.Name = "lblOperador";
            this.lblOperador.Size = new System.Drawing.Size(55, 17);
            this.lblOperador.TabIndex = 5;
            this.lblOperador.Text = "CAIXA 1";
            // 
            // lblCodigoOperador
            // 
            this.lblCodigoOperador.AutoSize = true;
            this.lblCodigoOperador.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCodigoOperador.ForeColor = System.Drawing.Color.LightGray;
            this.lblCodigoOperador.Location = new System.Drawing.Point(4, 48);
            this.lblCodigoOperador.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblCodigoOperador.Name = "lblCodigoOperador";
            this.lblCodigoOperador.Size = new System.Drawing.Size(71, 14);
            this.lblCodigoOperador.TabIndex = 4;
            this.lblCodigoOperador.Text = "Operador";
            // 
            // lbl10
            // 
            this.lbl10.AutoSize = true;
            this.lbl10.Font = new System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl10.ForeColor = System.Drawing.Color.White;
            this.lbl10.Location = new System.Drawing.Point(4, 16);
            this.lbl10.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lbl10.Name = "lbl10";
            this.lbl10.Size = new System.Drawing.Size(41, 17);
            this.lbl10.TabIndex = 3;
            this.lbl10.Text = "00:00";
            // 
            // lbl11
            // 
            this.lbl11.AutoSize = true;
            this.lbl11.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl11.ForeColor = System.Drawing.Color.LightGray;
            this.lbl11.Location = new System.Drawing.Point(4, 0);
            this.lbl11.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lbl11.Name = "lbl11";
            this.lbl11.Size = new System.Drawing.Size(76, 14);
            this.lbl11.TabIndex = 2;
            this.lbl11.Text = "Hora atual";
            // 
            // pnlData
            // 
            this.pnlData.BackColor = System.Drawing.Color.Transparent;
            this.pnlData.Controls.Add(this.lblDataConteudo);
            this.pnlData.Controls.Add(this.lblHoraConteudo);
            this.pnlData.Controls.Add(this.lbl5);
            this.pnlData.Controls.Add(this.lbl6);
            this.pnlData.Controls.Add(this.lblNumeroCaixa);
            this.pnlData.Controls.Add(this.lblCaixa);
            this.pnlData.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlData.Location = new System.Drawing.Point(1035, 2);
            this.pnlData.Margin = new System.Windows.Forms.Padding(4);
            this.pnlData.Name = "pnlData";
            this.pnlData.Size = new System.Drawing.Size(307, 92);
            this.pnlData.TabIndex = 4;
            // 
            // lblDataConteudo
            // 
            this.lblDataConteudo.AutoSize = true;
            this.lblDataConteudo.Font = new System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDataConteudo.ForeColor = System.Drawing.Color.White;
            this.lblDataConteudo.Location = new System.Drawing.Point(-1, 64);
            this.lblDataConteudo.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblDataConteudo.Name = "lblDataConteudo";
            this.lblDataConteudo.Size = new System.Drawing.Size(103, 17);
            this.lblDataConteudo.TabIndex = 8;
            this.lblDataConteudo.Text = " xx/xx/xxxx";
            // 
            // lblHoraConteudo
            // 
            this.lblHoraConteudo.AutoSize = true;
            this.lblHoraConteudo.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHoraConteudo.ForeColor = System.Drawing.Color.LightGray;
            this.lblHoraConteudo.Location = new System.Drawing.Point(-1, 48);
            this.lblHoraConteudo.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblHoraConteudo.Name = "lblHoraConteudo";
            this.lblHoraConteudo.Size = new System.Drawing.Size(69, 14);
            this.lblHoraConteudo.TabIndex = 7;
            this.lblHoraConteudo.Text = "Horario 00:00";
            // 
            // lbl5
            // 
            this.lbl5.AutoSize = true;
            this.lbl5.Font = new System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl5.ForeColor = System.Drawing.Color.White;
            this.lbl5.Location = new System.Drawing.Point(-1, 14);
            this.lbl5.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lbl5.Name = "lbl5";
            this.lbl5.Size = new System.Drawing.Size(41, 17);
            this.lbl5.TabIndex = 6;
            this.lbl5.Text = "00:00";
            // 
            // lbl6
            // 
            this.lbl6.AutoSize = true;
            this.lbl6.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl6.ForeColor = System.Drawing.Color.LightGray;
            this.lbl6.Location = new System.Drawing.Point(-3, 0);
            this.lbl6.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lbl6.Name = "lbl6";
            this.lbl6.Size = new System.Drawing.Size(136, 14);
            this.lbl6.TabIndex = 6;
            this.lbl6.Text = "Data/Hora de Operação";
            // 
            // lblNumeroCaixa
            // 
            this.lblNumeroCaixa.AutoSize = true;
            this.lblNumeroCaixa.Font = new System.Drawing.Font("Trebuchet MS", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblNumeroCaixa.ForeColor = System.Drawing.Color.White;
            this.lblNumeroCaixa.Location = new System.Drawing.Point(183, 20);
            this.lblNumeroCaixa.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblNumeroCaixa.Name = "lblNumeroCaixa";
            this.lblNumeroCaixa.Size = new System.Drawing.Size(102, 29);
            this.lblNumeroCaixa.TabIndex = 5;
            this.lblNumeroCaixa.Text = "";
            // 
            // lblCaixa
            // 
            this.lblCaixa.AutoSize = true;
            this.lblCaixa.Font = new System.Drawing.Font("Trebuchet MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCaixa.ForeColor = System.Drawing.Color.White;
            this.lblCaixa.Location = new System.Drawing.Point(171, 0);
            this.lblCaixa.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblCaixa.Name = "lblCaixa";
            this.lblCaixa.Size = new System.Drawing.Size(142, 21);
            this.lblCaixa.TabIndex = 4;
            this.lblCaixa.Text = "";
            // 
            // timer1
            // 
            this.timer1.Interval = 10000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // pnlBotoes
            // 
            this.pnlBotoes.Controls.Add(this.pictureBox3);
            this.pnlBotoes.Controls.Add(this.btnSair);
            this.pnlBotoes.Controls.Add(this.panel7);
            this.pnlBotoes.Controls.Add(this.btnInfo);
            this.pnlBotoes.Controls.Add(this.panel6);
            this.pnlBotoes.Controls.Add(this.btnFechar);
            this.pnlBotoes.Controls.Add(this.panel5);
            this.pnlBotoes.Controls.Add(this.btnSuprimento);
            this.pnlBotoes.Controls.Add(this.panelF12);
            this.pnlBotoes.Controls.Add(this.btnSangria);
            this.pnlBotoes.Controls.Add(this.panel3);
            this.pnlBotoes.Controls.Add(this.panel2);
            this.pnlBotoes.Controls.Add(this.btnCancelarVenda);
            this.pnlBotoes.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBotoes.Location = new System.Drawing.Point(13, 711);
            this.pnlBotoes.Margin = new System.Windows.Forms.Padding(4);
            this.pnlBotoes.Name = "pnlBotoes";
            this.pnlBotoes.Padding = new System.Windows.Forms.Padding(0, 6, 0, 0);
            this.pnlBotoes.Size = new System.Drawing.Size(1304, 65);
            this.pnlBotoes.TabIndex = 12;
            // 
            // pictureBox3
            // 
            this.pictureBox3.Dock = System.Windows.Forms.DockStyle.Right;
            this.pictureBox3.Image = global::PDV.Properties.Resources.Info_24x24;
            this.pictureBox3.Location = new System.Drawing.Point(1263, 6);
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.Padding = new System.Windows.Forms.Padding(0, 30, 0, 0);
            this.pictureBox3.Size = new System.Drawing.Size(41, 59);
            this.pictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBox3.TabIndex = 25;
            this.pictureBox3.TabStop = false;
            this.pictureBox3.Visible = false;
            // 
            // btnSair
            // 
            this.btnSair.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnSair.Highlight = true;
            this.btnSair.Location = new System.Drawing.Point(1110, 6);
            this.btnSair.Margin = new System.Windows.Forms.Padding(4);
            this.btnSair.Name = "btnSair";
            this.btnSair.Size = new System.Drawing.Size(184, 59);
            this.btnSair.TabIndex = 24;
            this.btnSair.Text = "Sair       [F12]";
            this.btnSair.UseSelectable = true;
            this.btnSair.Click += new System.EventHandler(this.btnSair_Click);
            // 
            // panel7
            // 
            this.panel7.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel7.Location = new System.Drawing.Point(1097, 6);
            this.panel7.Margin = new System.Windows.Forms.Padding(4);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(13, 59);
            this.panel7.TabIndex = 23;
            // 
            // btnInfo
            // 
            this.btnInfo.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnInfo.Highlight = true;
            this.btnInfo.Location = new System.Drawing.Point(886, 6);
            this.btnInfo.Margin = new System.Windows.Forms.Padding(4);
            this.btnInfo.Name = "btnInfo";
            this.btnInfo.Size = new System.Drawing.Size(211, 59);
            this.btnInfo.TabIndex = 22;
            this.btnInfo.Text = "Consultar [F8]";
            this.btnInfo.UseSelectable = true;
            this.btnInfo.Click += new System.EventHandler(this.btnInfo_Click);
            // 
            // panel6
            // 
            this.panel6.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel6.Location = new System.Drawing.Point(873, 6);
            this.panel6.Margin = new System.Windows.Forms.Padding(4);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(13, 59);
            this.panel6.TabIndex = 19;
            // 
            // btnFechar
            // 
            this.btnFechar.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnFechar.Highlight = true;
            this.btnFechar.Location = new System.Drawing.Point(688, 6);
            this.btnFechar.Margin = new System.Windows.Forms.Padding(4);
            this.btnFechar.Name = "btnFechar";
            this.btnFechar.Size = new System.Drawing.Size(185, 59);
            this.btnFechar.TabIndex = 18;
            this.btnFechar.Text = "Finalizar [F7]";
            this.btnFechar.UseSelectable = true;
            this.btnFechar.Click += new System.EventHandler(this.btnFechar_Click);
            // 
            // panel5
            // 
            this.panel5.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel5.Location = new System.Drawing.Point(675, 6);
            this.panel5.Margin = new System.Windows.Forms.Padding(4);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(13, 59);
            this.panel5.TabIndex = 17;
            // 
            // btnSuprimento
            // 
            this.btnSuprimento.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnSuprimento.Highlight = true;
            this.btnSuprimento.Location = new System.Drawing.Point(503, 6);
            this.btnSuprimento.Margin = new System.Windows.Forms.Padding(4);
            this.btnSuprimento.Name = "btnSuprimento";
            this.btnSuprimento.Size = new System.Drawing.Size(172, 59);
            this.btnSuprimento.TabIndex = 16;
            this.btnSuprimento.Text = "Suprimento [F9]";
            this.btnSuprimento.UseSelectable = true;
            this.btnSuprimento.Click += new System.EventHandler(this.btnSuprimento_Click);
            // 
            // panelF12
            // 
            this.panelF12.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelF12.Location = new System.Drawing.Point(490, 6);
            this.panelF12.Margin = new System.Windows.Forms.Padding(4);
            this.panelF12.Name = "panelF12";
            this.panelF12.Size = new System.Drawing.Size(13, 59);
            this.panelF12.TabIndex = 15;
            // 
            // btnSangria
            // 
            this.btnSangria.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnSangria.Highlight = true;
            this.btnSangria.Location = new System.Drawing.Point(349, 6);
            this.btnSangria.Margin = new System.Windows.Forms.Padding(4);
            this.btnSangria.Name = "btnSangria";
            this.btnSangria.Size = new System.Drawing.Size(141, 59);
            this.btnSangria.TabIndex = 14;
            this.btnSangria.Text = "Sangria [F10]";
            this.btnSangria.UseSelectable = true;
            this.btnSangria.Click += new System.EventHandler(this.btnSangria_Click);
            // 
            // panel3
            // 
            this.panel3.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel3.Location = new System.Drawing.Point(336, 6);
            this.panel3.Margin = new System.Windows.Forms.Padding(4);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(13, 59);
            this.panel3.TabIndex = 13;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnCancelarItem);
            this.panel2.Controls.Add(this.panel4);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(189, 6);
            this.panel2.Margin = new System.Windows.Forms.Padding(4);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(147, 59);
            this.panel2.TabIndex = 7;
            // 
            // btnCancelarItem
            // 
            this.btnCancelarItem.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnCancelarItem.Highlight = true;
            this.btnCancelarItem.Location = new System.Drawing.Point(13, 0);
            this.btnCancelarItem.Margin = new System.Windows.Forms.Padding(4);
            this.btnCancelarItem.Name = "btnCancelarItem";
            this.btnCancelarItem.Size = new System.Drawing.Size(134, 59);
            this.btnCancelarItem.TabIndex = 29;
            this.btnCancelarItem.Text = "Cancelar item [F4]";
            this.btnCancelarItem.UseSelectable = true;
            this.btnCancelarItem.Click += new System.EventHandler(this.btnCancelarItem_Click);
            // 
            // panel4
            // 
            this.panel4.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel4.Location = new System.Drawing.Point(0, 0);
            this.panel4.Margin = new System.Windows.Forms.Padding(4);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(13, 59);
            this.panel4.TabIndex = 28;
            // 
            // btnCancelarVenda
            // 
            this.btnCancelarVenda.Dock = System.Windows.Forms.DockStyle.Left;
            this.btnCancelarVenda.Highlight = true;
            this.btnCancelarVenda.Location = new System.Drawing.Point(0, 6);
            this.btnCancelarVenda.Margin = new System.Windows.Forms.Padding(4);
            this.btnCancelarVenda.Name = "btnCancelarVenda";
            this.btnCancelarVenda.Size = new System.Drawing.Size(189, 59);
            this.btnCancelarVenda.TabIndex = 6;
            this.btnCancelarVenda.Text = "Cancelar venda [F3]";
            this.btnCancelarVenda.UseSelectable = true;
            this.btnCancelarVenda.Click += new System.EventHandler(this.btnCancelarVenda_Click);
            // 
            // pnlEsquerda
            // 
            this.pnlEsquerda.BackColor = System.Drawing.Color.FromArgb(245, 239, 248);
            this.pnlEsquerda.Controls.Add(this.pnlCentral);
            this.pnlEsquerda.Controls.Add(this.pnlGridProdutos);
            this.pnlEsquerda.Controls.Add(this.pnlLeft);
            this.pnlEsquerda.Controls.Add(this.pnlBotoes);
            this.pnlEsquerda.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlEsquerda.Location = new System.Drawing.Point(0, 96);
            this.pnlEsquerda.Margin = new System.Windows.Forms.Padding(4);
            this.pnlEsquerda.Name = "pnlEsquerda";
            this.pnlEsquerda.Padding = new System.Windows.Forms.Padding(13, 25, 27, 25);
            this.pnlEsquerda.Size = new System.Drawing.Size(1344, 801);
            this.pnlEsquerda.TabIndex = 11;
            // 
            // pnlCentral
            // 
            this.pnlCentral.Controls.Add(this.panelFrameProdutos);
            this.pnlCentral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlCentral.Location = new System.Drawing.Point(350, 25);
            this.pnlCentral.Margin = new System.Windows.Forms.Padding(4);
            this.pnlCentral.Name = "pnlCentral";
            this.pnlCentral.Padding = new System.Windows.Forms.Padding(0, 0, 0, 15);
            this.pnlCentral.Size = new System.Drawing.Size(967, 468);
            this.pnlCentral.TabIndex = 30;
            // 
            // panelFrameProdutos
            // 
            this.panelFrameProdutos.Appearance.BackColor = System.Drawing.Color.White;
            this.panelFrameProdutos.Appearance.Options.UseBackColor = true;
            this.panelFrameProdutos.Controls.Add(this.metroGridProdutos);
            this.panelFrameProdutos.Controls.Add(this.pnlProdutos);
            this.panelFrameProdutos.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFrameProdutos.Location = new System.Drawing.Point(0, 0);
            this.panelFrameProdutos.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelFrameProdutos.LookAndFeel.UseWindowsXPTheme = true;
            this.panelFrameProdutos.Margin = new System.Windows.Forms.Padding(0);
            this.panelFrameProdutos.Name = "panelFrameProdutos";
            this.panelFrameProdutos.Size = new System.Drawing.Size(967, 453);
            this.panelFrameProdutos.TabIndex = 18;
            // 
            // metroGridProdutos
            // 
            this.metroGridProdutos.AllowUserToResizeRows = false;
            this.metroGridProdutos.BackgroundColor = System.Drawing.Color.FromArgb(255, 255, 255);
            this.metroGridProdutos.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.metroGridProdutos.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.metroGridProdutos.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(17, 17, 17);
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.metroGridProdutos.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.metroGridProdutos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.metroGridProdutos.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.cpfPROCOD,
            this.cpfPRONOM,
            this.cpfPROEM,
            this.cpfPROPR,
            this.cpfPROUN,
            this.cpfPROEAN});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(255, 255, 255);
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.metroGridProdutos.DefaultCellStyle = dataGridViewCellStyle2;
            this.metroGridProdutos.Dock = System.Windows.Forms.DockStyle.Fill;
            this.metroGridProdutos.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.metroGridProdutos.EnableHeadersVisualStyles = false;
            this.metroGridProdutos.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel);
            this.metroGridProdutos.GridColor = System.Drawing.Color.FromArgb(255, 255, 255);
            this.metroGridProdutos.Location = new System.Drawing.Point(4, 52);
            this.metroGridProdutos.Margin = new System.Windows.Forms.Padding(4);
            this.metroGridProdutos.Name = "metroGridProdutos";
            this.metroGridProdutos.ReadOnly = true;
            this.metroGridProdutos.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(255, 255, 255);
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.FromArgb(17, 17, 17);
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.metroGridProdutos.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.metroGridProdutos.RowHeadersVisible = false;
            this.metroGridProdutos.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.metroGridProdutos.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.metroGridProdutos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.metroGridProdutos.Size = new System.Drawing.Size(959, 396);
            this.metroGridProdutos.TabIndex = 42;
            this.metroGridProdutos.Resize += new System.EventHandler(this.MetroGridProdutos_Resize);
            // 
            // cpfPROCOD
            // 
            this.cpfPROCOD.DataPropertyName = "XProd";
            this.cpfPROCOD.HeaderText = "Código";
            this.cpfPROCOD.Name = "cpfPROCOD";
            this.cpfPROCOD.ReadOnly = true;
            this.cpfPROCOD.Width = 50;
            // 
            // cpfPRONOM
            // 
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            this.cpfPRONOM.DefaultCellStyle = dataGridViewCellStyle4;
            this.cpfPRONOM.HeaderText = "Produto";
            this.cpfPRONOM.Name = "cpfPRONOM";
            this.cpfPRONOM.ReadOnly = true;
            this.cpfPRONOM.Width = 200;
            // 
            // cpfPROEM
            // 
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.cpfPROEM.DefaultCellStyle = dataGridViewCellStyle5;
            this.cpfPROEM.HeaderText = "Embalagem";
            this.cpfPROEM.Name = "cpfPROEM";
            this.cpfPROEM.ReadOnly = true;
            this.cpfPROEM.Width = 122;
            // 
            // cpfPROPR
            // 
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.cpfPROPR.DefaultCellStyle = dataGridViewCellStyle6;
            this.cpfPROPR.HeaderText = "Preço Un. R$";
            this.cpfPROPR.Name = "cpfPROPR";
            this.cpfPROPR.ReadOnly = true;
            // 
            // cpfPROUN
            // 
            dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.cpfPROUN.DefaultCellStyle = dataGridViewCellStyle7;
            this.cpfPROUN.HeaderText = "QTD.";
            this.cpfPROUN.Name = "cpfPROUN";
            this.cpfPROUN.ReadOnly = true;
            // 
            // cpfPROEAN
            // 
            dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.cpfPROEAN.DefaultCellStyle = dataGridViewCellStyle8;
            this.cpfPROEAN.HeaderText = "Código";
            this.cpfPROEAN.Name = "cpfPROEAN";
            this.cpfPROEAN.ReadOnly = true;
            this.cpfPROEAN.Width = 80;
            // 
            // pnlProdutos
            // 
            this.pnlProdutos.Controls.Add(this.lblProdutos);
            this.pnlProdutos.Controls.Add(this.lblProdutosTitulo);
            this.pnlProdutos.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlProdutos.Location = new System.Drawing.Point(4, 4);
            this.pnlProdutos.Margin = new System.Windows.Forms.Padding(4);
            this.pnlProdutos.Name = "pnlProdutos";
            this.pnlProdutos.Size = new System.Drawing.Size(959, 48);
            this.pnlProdutos.TabIndex = 12;
            // 
            // lblProdutos
            // 
            this.lblProdutos.AutoSize = true;
            this.lblProdutos.Font = new System.Drawing.Font("Trebuchet MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblProdutos.ForeColor = System.Drawing.Color.DimGray;
            this.lblProdutos.Location = new System.Drawing.Point(16, 12);
            this.lblProdutos.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblProdutos.Name = "lblProdutos";
            this.lblProdutos.Size = new System.Drawing.Size(190, 21);
            this.lblProdutos.TabIndex = 12;
            this.lblProdutos.Text = "Produtos do cliente";
            // 
            // lblProdutosTitulo
            // 
            this.lblProdutosTitulo.ForeColor = System.Drawing.SystemColors.Control;
            this.lblProdutosTitulo.Location = new System.Drawing.Point(4, 17);
            this.lblProdutosTitulo.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblProdutosTitulo.Name = "lblProdutosTitulo";
            this.lblProdutosTitulo.Size = new System.Drawing.Size(543, 17);
            this.lblProdutosTitulo.TabIndex = 13;
            this.lblProdutosTitulo.Text = "___________________________________________________________________";
            // 
            // pnlGridProdutos
            // 
            this.pnlGridProdutos.Controls.Add(this.panelFrameVenda);
            this.pnlGridProdutos.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlGridProdutos.Location = new System.Drawing.Point(13, 25);
            this.pnlGridProdutos.Margin = new System.Windows.Forms.Padding(4);
            this.pnlGridProdutos.Name = "pnlGridProdutos";
            this.pnlGridProdutos.Size = new System.Drawing.Size(337, 468);
            this.pnlGridProdutos.TabIndex = 29;
            // 
            // panelFrameVenda
            // 
            this.panelFrameVenda.Appearance.BackColor = System.Drawing.Color.White;
            this.panelFrameVenda.Appearance.Options.UseBackColor = true;
            this.panelFrameVenda.Controls.Add(this.gridControlItensVenda);
            this.panelFrameVenda.Controls.Add(this.txtPROCOD);
            this.panelFrameVenda.Controls.Add(this.txtPRONOM);
            this.panelFrameVenda.Controls.Add(this.txtPROEM);
            this.panelFrameVenda.Controls.Add(this.txtPROPR);
            this.panelFrameVenda.Controls.Add(this.lblCodItemNome);
            this.panelFrameVenda.Controls.Add(this.lblValorItem);
            this.panelFrameVenda.Controls.Add(this.lblEmbalagem);
            this.panelFrameVenda.Controls.Add(this.lblQuantidade);
            this.panelFrameVenda.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelFrameVenda.Location = new System.Drawing.Point(0, 0);
            this.panelFrameVenda.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.panelFrameVenda.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelFrameVenda.Margin = new System.Windows.Forms.Padding(4);
            this.panelFrameVenda.Name = "panelFrameVenda";
            this.panelFrameVenda.Size = new System.Drawing.Size(337, 353);
            this.panelFrameVenda.TabIndex = 29;
            // 
            // gridControlItensVenda
            // 
            this.gridControlItensVenda.EmbeddedNavigator.Margin = new System.Windows.Forms.Padding(4);
            this.gridControlItensVenda.Location = new System.Drawing.Point(-28, 90);
            this.gridControlItensVenda.MainView = this.gridViewCPI;
            this.gridControlItensVenda.Margin = new System.Windows.Forms.Padding(4);
            this.gridControlItensVenda.Name = "gridControlItensVenda";
            this.gridControlItensVenda.Size = new System.Drawing.Size(932, 315);
            this.gridControlItensVenda.TabIndex = 32;
            this.gridControlItensVenda.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewCPI});
            this.gridControlItensVenda.Visible = false;
            // 
            // gridViewCPI
            // 
            this.gridViewCPI.Appearance.FocusedCell.BackColor = System.Drawing.Color.LightSkyBlue;
            this.gridViewCPI.Appearance.FocusedCell.Options.UseBackColor = true;
            this.gridViewCPI.Appearance.FocusedRow.BackColor = System.Drawing.Color.LightSkyBlue;
            this.gridViewCPI.Appearance.FocusedRow.Options.UseBackColor = true;
            this.gridViewCPI.Appearance.HeaderPanel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridViewCPI.Appearance.HeaderPanel.Options.UseFont = true;
            this.gridViewCPI.Appearance.Row.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridViewCPI.Appearance.Row.Options.UseFont = true;
            this.gridViewCPI.Appearance.SelectedRow.ForeColor = System.Drawing.Color.LightSkyBlue;
            this.gridViewCPI.Appearance.SelectedRow.Options.UseForeColor = true;
            this.gridViewCPI.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.colPROCOD,
            this.colPRONOM});
            this.gridViewCPI.GridControl = this.gridControlItensVenda;
            this.gridViewCPI.Name = "gridViewCPI";
            this.gridViewCPI.OptionsBehavior.Editable = false;
            this.gridViewCPI.OptionsBehavior.ReadOnly = true;
            this.gridViewCPI.OptionsView.ShowGroupPanel = false;
            this.gridViewCPI.KeyDown += new System.Windows.Forms.KeyEventHandler(this.GridViewCPI_KeyDown);
            this.gridViewCPI.DoubleClick += new System.EventHandler(this.GridViewCPI_DoubleClick);
            // 
            // colPROCOD
            // 
            this.colPROCOD.Caption = "Código";
            this.colPROCOD.FieldName = "ID";
            this.colPROCOD.Name = "colPROCOD";
            this.colPROCOD.Visible = true;
            this.colPROCOD.VisibleIndex = 0;
            this.colPROCOD.Width = 419;
            // 
            // colPRONOM
            // 
            this.colPRONOM.Caption = "Produto";
            this.colPRONOM.FieldName = "Descricao";
            this.colPRONOM.Name = "colPRONOM";
            this.colPRONOM.Visible = true;
            this.colPRONOM.VisibleIndex = 1;
            this.colPRONOM.Width = 119;
            // 
            // txtPROCOD
            // 
            this.txtPROCOD.Location = new System.Drawing.Point(15, 273);
            this.txtPROCOD.Margin = new System.Windows.Forms.Padding(4);
            this.txtPROCOD.Name = "txtPROCOD";
            this.txtPROCOD.Properties.Appearance.BackColor = System.Drawing.Color.WhiteSmoke;
            this.txtPROCOD.Properties.Appearance.BorderColor = System.Drawing.Color.FromArgb(0, 174, 219);
            this.txtPROCOD.Properties.Appearance.Font = new System.Drawing.Font("Trebuchet MS", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtPROCOD.Properties.Appearance.Options.UseBackColor = true;
            this.txtPROCOD.Properties.Appearance.Options.UseBorderColor = true;
            this.txtPROCOD.Properties.Appearance.Options.UseFont = true;
            this.txtPROCOD.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.txtPROCOD.Properties.ReadOnly = true;
            this.txtPROCOD.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtPROCOD.Size = new System.Drawing.Size(307, 48);
            this.txtPROCOD.TabIndex = 32;
            // 
            // txtPRONOM
            // 
            this.txtPRONOM.Location = new System.Drawing.Point(15, 191);
            this.txtPRONOM.Margin = new System.Windows.Forms.Padding(4);
            this.txtPRONOM.Name = "txtPRONOM";
            this.txtPRONOM.Properties.Appearance.BackColor = System.Drawing.Color.WhiteSmoke;
            this.txtPRONOM.Properties.Appearance.BorderColor = System.Drawing.Color.FromArgb(0, 174, 219);
            this.txtPRONOM.Properties.Appearance.Font = new System.Drawing.Font("Trebuchet MS", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtPRONOM.Properties.Appearance.Options.UseBackColor = true;
            this.txtPRONOM.Properties.Appearance.Options.UseBorderColor = true;
            this.txtPRONOM.Properties.Appearance.Options.UseFont = true;
            this.txtPRONOM.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.txtPRONOM.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtPRONOM.Size = new System.Drawing.Size(307, 48);
            this.txtPRONOM.TabIndex = 31;
            this.txtPRONOM.KeyDown += new System.Windows.Forms.KeyEventHandler(this.TxtPRONOM_KeyDown);
            // 
            // txtPROEM
            // 
            this.txtPROEM.EditValue = "1.000";
            this.txtPROEM.Location = new System.Drawing.Point(15, 111);
            this.txtPROEM.Margin = new System.Windows.Forms.Padding(4);
            this.txtPROEM.Name = "txtPROEM";
            this.txtPROEM.Properties.Appearance.BackColor = System.Drawing.Color.WhiteSmoke;
            this.txtPROEM.Properties.Appearance.BorderColor = System.Drawing.Color.FromArgb(0, 174, 219);
            this.txtPROEM.Properties.Appearance.Font = new System.Drawing.Font("Trebuchet MS", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtPROEM.Properties.Appearance.Options.UseBackColor = true;
            this.txtPROEM.Properties.Appearance.Options.UseBorderColor = true;
            this.txtPROEM.Properties.Appearance.Options.UseFont = true;
            this.txtPROEM.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.txtPROEM.Properties.ReadOnly = true;
            this.txtPROEM.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.txtPROEM.Size = new System.Drawing.Size(307, 48);
            this.txtPROEM.TabIndex = 30;
            // 
            // txtPROPR
            // 
            this.txtPROPR.EditValue = "";
            this.txtPROPR.Location = new System.Drawing.Point(15, 33);
            this.txtPROPR.Margin = new System.Windows.Forms.Padding(4);
            this.txtPROPR.Name = "txtPROPR";
            this.txtPROPR.Properties.Appearance.BackColor = System.Drawing.Color.WhiteSmoke;
            this.txtPROPR.Properties.Appearance.BorderColor = System.Drawing.Color.FromArgb(0, 174, 219);
            this.txtPROPR.Properties.Appearance.Font = new System.Drawing.Font("Trebuchet MS", 20.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtPROPR.Properties.Appearance.Options.UseBackColor = true;
            this.txtPROPR.Properties.Appearance.Options.UseBorderColor = true;
            this.txtPROPR.Properties.Appearance.Options.UseFont = true;
            this.txtPROPR.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.txtPROPR.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.txtPROPR.Size = new System.Drawing.Size(307, 48);
            this.txtPROPR.TabIndex = 28;
            this.txtPROPR.KeyDown += new System.Windows.Forms.KeyEventHandler(this.TxtProdutoQuantidade_KeyDown);
            this.txtPROPR.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TxtProdutoQuantidade_KeyPress);
            this.txtPROPR.KeyUp += new System.Windows.Forms.KeyEventHandler(this.TxtProdutoQuantidade_KeyUp);
            // 
            // lblCodItemNome
            // 
            this.lblCodItemNome.AutoSize = true;
            this.lblCodItemNome.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCodItemNome.ForeColor = System.Drawing.Color.DimGray;
            this.lblCodItemNome.Location = new System.Drawing.Point(7, 256);
            this.lblCodItemNome.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblCodItemNome.Name = "lblCodItemNome";
            this.lblCodItemNome.Size = new System.Drawing.Size(92, 14);
            this.lblCodItemNome.TabIndex = 19;
            this.lblCodItemNome.Text = "Código do item";
            // 
            // lblValorItem
            // 
            this.lblValorItem.AutoSize = true;
            this.lblValorItem.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblValorItem.ForeColor = System.Drawing.Color.DimGray;
            this.lblValorItem.Location = new System.Drawing.Point(9, 174);
            this.lblValorItem.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblValorItem.Name = "lblValorItem";
            this.lblValorItem.Size = new System.Drawing.Size(113, 14);
            this.lblValorItem.TabIndex = 17;
            this.lblValorItem.Text = "Nome do produto:";
            // 
            // lblEmbalagem
            // 
            this.lblEmbalagem.AutoSize = true;
            this.lblEmbalagem.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEmbalagem.ForeColor = System.Drawing.Color.DimGray;
            this.lblEmbalagem.Location = new System.Drawing.Point(12, 94);
            this.lblEmbalagem.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblEmbalagem.Name = "lblEmbalagem";
            this.lblEmbalagem.Size = new System.Drawing.Size(157, 14);
            this.lblEmbalagem.TabIndex = 15;
            this.lblEmbalagem.Text = "Embalagem do produto:";
            // 
            // lblQuantidade
            // 
            this.lblQuantidade.AutoSize = true;
            this.lblQuantidade.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblQuantidade.ForeColor = System.Drawing.Color.DimGray;
            this.lblQuantidade.Location = new System.Drawing.Point(12, 16);
            this.lblQuantidade.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblQuantidade.Name = "lblQuantidade";
            this.lblQuantidade.Size = new System.Drawing.Size(66, 14);
            this.lblQuantidade.TabIndex = 13;
            this.lblQuantidade.Text = "Preço unit.:";
            // 
            // pnlLeft
            // 
            this.pnlLeft.BackColor = System.Drawing.Color.FromArgb(245, 239, 248);
            this.pnlLeft.Controls.Add(this.panelFrameInferior);
            this.pnlLeft.Controls.Add(this.pnlRight);
            this.pnlLeft.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlLeft.Location = new System.Drawing.Point(13, 493);
            this.pnlLeft.Margin = new System.Windows.Forms.Padding(4);
            this.pnlLeft.Name = "pnlLeft";
            this.pnlLeft.Padding = new System.Windows.Forms.Padding(13, 12, 13, 12);
            this.pnlLeft.Size = new System.Drawing.Size(1304, 218);
            this.pnlLeft.TabIndex = 18;
            // 
            // panelFrameInferior
            // 
            this.panelFrameInferior.Appearance.BackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            this.panelFrameInferior.Appearance.Options.UseBackColor = true;
            this.panelFrameInferior.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelFrameInferior.Controls.Add(this.lblTotal);
            this.panelFrameInferior.Controls.Add(this.label3);
            this.panelFrameInferior.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFrameInferior.Location = new System.Drawing.Point(13, 12);
            this.panelFrameInferior.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.panelFrameInferior.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelFrameInferior.Margin = new System.Windows.Forms.Padding(4);
            this.panelFrameInferior.Name = "panelFrameInferior";
            this.panelFrameInferior.Size = new System.Drawing.Size(671, 194);
            this.panelFrameInferior.TabIndex = 27;
            // 
            // lblTotal
            // 
            this.lblTotal.AutoSize = true;
            this.lblTotal.Font = new System.Drawing.Font("Trebuchet MS", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTotal.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblTotal.Location = new System.Drawing.Point(9, 170);
            this.lblTotal.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblTotal.Name = "lblTotal";
            this.lblTotal.Size = new System.Drawing.Size(242, 18);
            this.lblTotal.TabIndex = 23;
            this.lblTotal.Text = "Clique em F7 para fechar o cupom";
            // 
            // label3
            // 
            this.label3.BackColor = System.Drawing.Color.Transparent;
            this.label3.Dock = System.Windows.Forms.DockStyle.Top;
            this.label3.Font = new System.Drawing.Font("Trebuchet MS", 36F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.ForeColor = System.Drawing.Color.White;
            this.label3.Location = new System.Drawing.Point(0, 0);
            this.label3.Margin = new System.Windows.Forms.Padding(4, 0, 67, 0);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(671, 170);
            this.label3.TabIndex = 22;
            this.label3.Text = "R$ 0,00";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlRight
            // 
            this.pnlRight.Appearance.BackColor = System.Drawing.Color.FromArgb(0, 89, 133);
            this.pnlRight.Appearance.Options.UseBackColor = true;
            this.pnlRight.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.pnlRight.Controls.Add(this.lblTotalFotter);
            this.pnlRight.Controls.Add(this.lblQuantidadeItensFotter);
            this.pnlRight.Dock = System.Windows.Forms.DockStyle.Right;
            this.pnlRight.Location = new System.Drawing.Point(684, 12);
            this.pnlRight.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.pnlRight.LookAndFeel.UseDefaultLookAndFeel = false;
            this.pnlRight.Margin = new System.Windows.Forms.Padding(4);
            this.pnlRight.Name = "pnlRight";
            this.pnlRight.Size = new System.Drawing.Size(607, 194);
            this.pnlRight.TabIndex = 26;
            // 
            // lblTotalFotter
            // 
            this.lblTotalFotter.Font = new System.Drawing.Font("Trebuchet MS", 36F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTotalFotter.ForeColor = System.Drawing.Color.White;
            this.lblTotalFotter.Location = new System.Drawing.Point(17, 49);
            this.lblTotalFotter.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblTotalFotter.Name = "lblTotalFotter";
            this.lblTotalFotter.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.lblTotalFotter.Size = new System.Drawing.Size(584, 71);
            this.lblTotalFotter.TabIndex = 21;
            this.lblTotalFotter.Text = "R$ 0,00";
            // 
            // lblQuantidadeItensFotter
            // 
            this.lblQuantidadeItensFotter.AutoSize = true;
            this.lblQuantidadeItensFotter.Font = new System.Drawing.Font("Trebuchet MS", 6.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblQuantidadeItensFotter.ForeColor = System.Drawing.Color.White;
            this.lblQuantidadeItensFotter.Location = new System.Drawing.Point(481, 36);
            this.lblQuantidadeItensFotter.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblQuantidadeItensFotter.Name = "lblQuantidadeItensFotter";
            this.lblQuantidadeItensFotter.Size = new System.Drawing.Size(92, 14);
            this.lblQuantidadeItensFotter.TabIndex = 20;
            this.lblQuantidadeItensFotter.Text = "Código do item";
            // 
            // frmPrincipal
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1344, 897);
            this.Controls.Add(this.pnlEsquerda);
            this.Controls.Add(this.panelFrameSuperior);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$Icon2")));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "frmPrincipal";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "PDV - Venda Assistida";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.FrmPrincipal_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FrmPrincipal_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameSuperior)).EndInit();
            this.panelFrameSuperior.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureLogoEmpresa)).EndInit();
            this.pnlOperador.ResumeLayout(false);
            this.pnlOperador.PerformLayout();
            this.pnlData.ResumeLayout(false);
            this.pnlData.PerformLayout();
            this.pnlBotoes.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            this.panel2.ResumeLayout(false);
            this.pnlEsquerda.ResumeLayout(false);
            this.pnlCentral.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameProdutos)).EndInit();
            this.panelFrameProdutos.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.metroGridProdutos)).EndInit();
            this.pnlProdutos.ResumeLayout(false);
            this.pnlProdutos.PerformLayout();
            this.pnlGridProdutos.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameVenda)).EndInit();
            this.panelFrameVenda.ResumeLayout(false);
            this.panelFrameVenda.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlItensVenda)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewCPI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROCOD.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPRONOM.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROEM.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtPROPR.Properties)).EndInit();
            this.pnlLeft.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelFrameInferior)).EndInit();
            this.panelFrameInferior.ResumeLayout(false);
            this.panelFrameInferior.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlRight)).EndInit();
            this.pnlRight.ResumeLayout(false);
            this.pnlRight.PerformLayout();
            this.ResumeLayout(false);

        }

                #endregion

                private System.Windows.Forms.Timer timer1;
                private System.Windows.Forms.Panel pnlEsquerda;
                private System.Windows.Forms.Panel pnlBotoes;
                private MetroFramework.Controls.MetroButton btnSair;
                private System.Windows.Forms.Panel panel7;
                private MetroFramework.Controls.MetroButton btnInfo;
                private System.Windows.Forms.Panel panel6;
                private MetroFramework.Controls.MetroButton btnFechar;
                private System.Windows.Forms.Panel panel5;
                private MetroFramework.Controls.MetroButton btnSuprimento;
                private System.Windows.Forms.Panel panelF12;
                private MetroFramework.Controls.MetroButton btnSangria;
                private System.Windows.Forms.Panel panel3;
                private System.Windows.Forms.Panel panel2;
                private MetroFramework.Controls.MetroButton btnCancelarItem;
                private System.Windows.Forms.Panel panel4;
                private MetroFramework.Controls.MetroButton btnCancelarVenda;
                private System.Windows.Forms.PictureBox pictureBox3;
                private DevExpress.XtraEditors.PanelControl panelFrameVenda;
                private DevExpress.XtraGrid.GridControl gridControlItensVenda;
                private DevExpress.XtraGrid.Views.Grid.GridView gridViewCPI;
                private System.Windows.Forms.Label lblCodItemNome;
                private System.Windows.Forms.Label lblValorItem;
                private System.Windows.Forms.Label lblEmbalagem;
                private System.Windows.Forms.Label lblQuantidade;
                private System.Windows.Forms.Label lblProdutos;
                private System.Windows.Forms.Label lblProdutosTitulo;
                private System.Windows.Forms.Panel pnlProdutos;
                private System.Windows.Forms.Panel pnlData;
                private System.Windows.Forms.Label lblDataConteudo;
                private System.Windows.Forms.Label lblHoraConteudo;
                private System.Windows.Forms.Label lbl5;
                private System.Windows.Forms.Label lbl6;
                private System.Windows.Forms.Label lblNumeroCaixa;
                private System.Windows.Forms.Label lblCaixa;
                private System.Windows.Forms.Panel pnlCentral;
                private DevExpress.XtraEditors.PanelControl panelFrameProdutos;
                private DevExpress.XtraGrid.Columns.GridColumn colPROCOD;
                private DevExpress.XtraGrid.Columns.GridColumn colPRONOM;
                private System.Windows.Forms.Panel pnlOperador;
                private System.Windows.Forms.Label lblOperador;
                private System.Windows.Forms.Label lblCodigoOperador;
                private System.Windows.Forms.Label lbl10;
                private System.Windows.Forms.Label lbl11;
                private DevExpress.XtraEditors.PanelControl panelFrameSuperior;
                private DevExpress.XtraEditors.ButtonEdit txtPROCOD;
                private DevExpress.XtraEditors.ButtonEdit txtPRONOM;
                private DevExpress.XtraEditors.ButtonEdit txtPROEM;
                private DevExpress.XtraEditors.ButtonEdit txtPROPR;
                private MetroFramework.Controls.MetroGrid metroGridProdutos;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPROCOD;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPRONOM;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPROEM;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPROPR;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPROUN;
                private System.Windows.Forms.DataGridViewTextBoxColumn cpfPROEAN;
                private System.Windows.Forms.Panel pnlLeft;
                private DevExpress.XtraEditors.PanelControl pnlRight;
                private System.Windows.Forms.Label lblTotal;
                private System.Windows.Forms.Label label3;
                private DevExpress.XtraEditors.PanelControl panelFrameInferior;
                private System.Windows.Forms.Label lblTotalFotter;
                private System.Windows.Forms.Label lblQuantidadeItensFotter;
                private System.Windows.Forms.PictureBox pictureLogoEmpresa;
                private System.Windows.Forms.Panel pnlGridProdutos;
            }
        }
