/*
 * A cash-closing dialog for the Movimento passed to the constructor. On Load it binds the
 * movement's titles to a read-only grid. The exit button and the Escape key both print a closing
 * report and then set DialogResult to OK, which closes the form when it is shown modally. To
 * print, it builds a DataSet with three tables (company settings, movement totals, one row per
 * title) and sends it to a FastReport template without a print dialog. CarregarTitulos is called
 * on every Load and twice more during each print.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using PDV.Modelos;
using FastReport;

namespace PDV
{
    /// <summary>
    /// Tela que mostra os totais a serem conferidos para realização do fechamento de caixa.
    /// </summary>
    public class frmFechamentoCaixa : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Movimento atual a ser fechado.
        /// </summary>
        private Movimento objMovimento;

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraGrid.GridControl gcTitulos;
        private DevExpress.XtraGrid.Views.Grid.GridView gvTitulos;
        private DevExpress.XtraGrid.Columns.GridColumn colGridDescricaoTitulo;
        private DevExpress.XtraGrid.Columns.GridColumn colGridValorDiferenca;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repValor;
        private System.Windows.Forms.Label lblTitulo;
        private DevExpress.XtraGrid.Columns.GridColumn colGridValorEntrada;
        private DevExpress.XtraGrid.Columns.GridColumn colGridValorSaida;
        private DevExpress.XtraGrid.Columns.GridColumn colGridValorConferencia;
        private DevExpress.XtraGrid.Columns.GridColumn colGridTipoTitulo;
        private DevExpress.XtraEditors.SimpleButton btnSair;

        /// <summary>
        /// Construtor.
        /// </summary>
        /// <param name="movimento">Movimento.</param>
        public frmFechamentoCaixa(Movimento movimento)
        {
            InitializeComponent();
            // Stored after InitializeComponent; the Load handler and Imprimir both read it.
            objMovimento = movimento;
        }

        #region Controles de Eventos

        /// <summary>
        /// Evento Load da Janela.
        /// Carrega os títulos do movimento no grid.
        /// </summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">Argumentos.</param>
        private void frmFechamentoCaixa_Load(object sender, EventArgs e)
        {
            // The grid columns bind by FieldName (DescricaoTitulo, ValorEntrada, ValorSaida,
            // ValorConferencia, ValorDiferenca, TipoTitulo), so the returned items must expose
            // those properties.
            this.gcTitulos.DataSource = this.objMovimento.CarregarTitulos();
        }

        /// <summary>
        /// Monta e imprime o relatório de fechamento de caixa.
        /// </summary>
        private void Imprimir()
        {
            // This list is used only for the Vendas total; the title rows below come from a second
            // CarregarTitulos call.
            var carregarTitulos = this.objMovimento.CarregarTitulos();

            var ds = new System.Data.DataSet();

            // RegisterData exposes tables and columns under these names, so renaming any of them
            // changes what the report template can bind to.
            var dtConfiguracoes = ds.Tables.Add("dtConfiguracoes");
            var colConfRazaoSocial = dtConfiguracoes.Columns.Add("RazaoSocial");
            var colConfFantasia = dtConfiguracoes.Columns.Add("Fantasia");
            var colConfCPFCNPJ = dtConfiguracoes.Columns.Add("CPFCNPJ");
            var colConfIE = dtConfiguracoes.Columns.Add("IE");
            var colConfLogradouro = dtConfiguracoes.Columns.Add("Logradouro");
            var colConfNumero = dtConfiguracoes.Columns.Add("Numero");
            var colConfBairro = dtConfiguracoes.Columns.Add("Bairro");
            var colConfCidade = dtConfiguracoes.Columns.Add("Cidade");
            var colConfUF = dtConfiguracoes.Columns.Add("UF");

            // Each table gets a single row; only dtTitulos grows with the data.
            var rowConf = dtConfiguracoes.Rows.Add();

            rowConf["Fantasia"] = AppInfo.Configuracao.NomeFantasia;
            rowConf["RazaoSocial"] = AppInfo.Configuracao.RazaoSocial;
            rowConf["CPFCNPJ"] = AppInfo.Configuracao.CNPJ;
            rowConf["IE"] = AppInfo.Configuracao.IE;
            rowConf["Logradouro"] = AppInfo.Configuracao.Logradouro;
            rowConf["Numero"] = AppInfo.Configuracao.Numero;
            rowConf["Bairro"] = AppInfo.Configuracao.Bairro;
            rowConf["Cidade"] = AppInfo.Configuracao.CidadeNome;
            rowConf["UF"] = AppInfo.Configuracao.UF;

            var dtDados = ds.Tables.Add("dtDados");
            var colAbertura = dtDados.Columns.Add("Abertura");
            var colFechamento = dtDados.Columns.Add("Fechamento");
            var colUsuario = dtDados.Columns.Add("Usuario");
            var colFundoCaixa = dtDados.Columns.Add("FundoCaixa", typeof(decimal));
            var colSuprimentos = dtDados.Columns.Add("Suprimentos");
            var colSangrias = dtDados.Columns.Add("Sangrias");
            var colVendas = dtDados.Columns.Add("Vendas");

            var rowDados = dtDados.Rows.Add();

            rowDados["FundoCaixa"] = this.objMovimento.ValorAbertura.ToString();
            rowDados["Usuario"] = AppInfo.Usuario.NomeUsuario;
            rowDados["Suprimentos"] = this.objMovimento.TotalSuprimento;
            rowDados["Sangrias"] = this.objMovimento.TotalSangria;
            // For each title whose TipoTitulo is "2. Movimento PDV", the opening value and
            // supplies are taken from its entries, then summed. With one such title at 500,
            // ValorAbertura 100 and TotalSuprimento 50, Vendas is 350. With no matching title, Sum
            // yields 0.
            rowDados["Vendas"] = carregarTitulos.Where(t => t.TipoTitulo == "2. Movimento PDV").Sum(t => t.ValorEntrada - this.objMovimento.ValorAbertura - this.objMovimento.TotalSuprimento);

            // When the date is null the column stays DBNull; otherwise it reads as dd/MM/yyyy
            // followed by the stored hour text.
            if (this.objMovimento.DataAbertura != null) rowDados["Abertura"] = string.Format("{0} {1}", ((DateTime)this.objMovimento.DataAbertura).ToString("dd/MM/yyyy"), this.objMovimento.HoraAbertura);
            if (this.objMovimento.DataFechamento != null) rowDados["Fechamento"] = string.Format("{0} {1}", ((DateTime)this.objMovimento.DataFechamento).ToString("dd/MM/yyyy"), this.objMovimento.HoraFechamento);

            var dtTitulos = ds.Tables.Add("dtTitulos");
            var colDescricao = dtTitulos.Columns.Add("Descricao");
            var colSistema = dtTitulos.Columns.Add("Sistema", typeof(decimal));
            var colInformado = dtTitulos.Columns.Add("Informado", typeof(decimal));
            var colDiferenca = dtTitulos.Columns.Add("Diferenca", typeof(decimal));

            // Sistema takes ValorConferencia, Informado is entries minus exits (300 in and 20 out
            // gives 280), and Diferenca takes ValorDiferenca as the title supplies it.
            foreach (var titulo in this.objMovimento.CarregarTitulos())
            {
                var row = dtTitulos.Rows.Add();
                row["Descricao"] = titulo.DescricaoTitulo;
                row["Sistema"] = titulo.ValorConferencia;
                row["Informado"] = titulo.ValorEntrada - titulo.ValorSaida;
                row["Diferenca"] = titulo.ValorDiferenca;
            }

            var report = new Report();
            // The template is loaded from a report folder next to the executable; any exception
            // from here on reaches the catch in ImprimirESair.
            report.Load(Path.Combine(System.Windows.Forms.Application.StartupPath, "report", "Fechamento_POS.frx"));
            report.RegisterData(ds);
            // With the dialog off, Print goes straight to the printer without asking the user.
            report.PrintSettings.ShowDialog = false;
            report.Print();
        }

        /// <summary>
        /// Imprime o relatório de fechamento e fecha a janela de fechamento de caixa.
        /// </summary>
        private void ImprimirESair()
        {
            try
            {
                Imprimir();
            }
            catch (Exception ex)
            {
                DevExpress.XtraEditors.XtraMessageBox.Show(string.Format("Erro ao tentar imprimir relatório!\n\nErro Original: {0}", ex.Message), "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Set after the try/catch, so the form closes even when printing failed and the error
            // was shown.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        /// <summary>
        /// Evento Click do Botão Sair.
        /// Imprime o relatório e fecha a janela de fechamento de caixa.
        /// </summary>
        private void btnSair_Click(object sender, EventArgs e)
        {
            ImprimirESair();
        }

        /// <summary>
        /// Evento KeyDown da Janela (Atalho de Teclas).
        /// Se a tecla pressionada for o "Esc", chama o método ImprimirESair.
        /// </summary>
        /// <param name="sender">Sender.</param>
        /// <param name="e">Argumentos.</param>
        private void frmFechamentoCaixa_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // KeyPreview is enabled in InitializeComponent, so the form gets Escape even while the
            // grid has focus.
            if (e.KeyCode == Keys.Escape) ImprimirESair();
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. It makes the grid non-editable and gives the Diferença column the n2
        /// numeric mask and format. It also hooks btnSair's Click, the form's Load and the form's
        /// KeyDown to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmFechamentoCaixa));
            this.gcTitulos = new DevExpress.XtraGrid.GridControl();
            this.gvTitulos = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.colGridDescricaoTitulo = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colGridValorEntrada = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colGridValorSaida = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colGridValorConferencia = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colGridValorDiferenca = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repValor = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.colGridTipoTitulo = new DevExpress.XtraGrid.Columns.GridColumn();
            this.lblTitulo = new System.Windows.Forms.Label();
            this.btnSair = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.gcTitulos)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvTitulos)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repValor)).BeginInit();
            this.SuspendLayout();
            // 
            // gcTitulos
            // 
            this.gcTitulos.EmbeddedNavigator.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.gcTitulos.Location = new System.Drawing.Point(14, 59);
            this.gcTitulos.MainView = this.gvTitulos;
            this.gcTitulos.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.gcTitulos.Name = "gcTitulos";
            this.gcTitulos.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repValor});
            this.gcTitulos.Size = new System.Drawing.Size(856, 494);
            this.gcTitulos.TabIndex = 13;
            this.gcTitulos.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gvTitulos});
            // 
            // gvTitulos
            // 
            this.gvTitulos.Appearance.Row.Font = new System.Drawing.Font("Tahoma", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gvTitulos.Appearance.Row.Options.UseFont = true;
            this.gvTitulos.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.colGridDescricaoTitulo,
            this.colGridValorEntrada,
            this.colGridValorSaida,
            this.colGridValorConferencia,
            this.colGridValorDiferenca,
            this.colGridTipoTitulo});
            this.gvTitulos.GridControl = this.gcTitulos;
            this.gvTitulos.Name = "gvTitulos";
            this.gvTitulos.OptionsBehavior.Editable = false;
            this.gvTitulos.OptionsBehavior.ReadOnly = true;
            this.gvTitulos.OptionsNavigation.EnterMoveNextColumn = true;
            this.gvTitulos.OptionsView.ShowGroupPanel = false;
            // 
            // colGridDescricaoTitulo
            // 
            this.colGridDescricaoTitulo.Caption = "Descrição";
            this.colGridDescricaoTitulo.DisplayFormat.FormatString = "n2";
            this.colGridDescricaoTitulo.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.colGridDescricaoTitulo.FieldName = "DescricaoTitulo";
            this.colGridDescricaoTitulo.GroupFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.colGridDescricaoTitulo.Name = "colGridDescricaoTitulo";
            this.colGridDescricaoTitulo.OptionsColumn.AllowEdit = false;
            this.colGridDescricaoTitulo.OptionsColumn.ReadOnly = true;
            this.colGridDescricaoTitulo.Visible = true;
            this.colGridDescricaoTitulo.VisibleIndex = 0;
            this.colGridDescricaoTitulo.Width = 271;
            // 
            // colGridValorEntrada
            // 
            this.colGridValorEntrada.Caption = "Entradas";
            this.colGridValorEntrada.FieldName = "ValorEntrada";
            this.colGridValorEntrada.Name = "colGridValorEntrada";
            this.colGridValorEntrada.Visible = true;
            this.colGridValorEntrada.VisibleIndex = 1;
            this.colGridValorEntrada.Width = 88;
            // 
            // colGridValorSaida
            // 
            this.colGridValorSaida.Caption = "Saídas";
            this.colGridValorSaida.FieldName = "ValorSaida";
            this.colGridValorSaida.Name = "colGridValorSaida";
            this.colGridValorSaida.Visible = true;
            this.colGridValorSaida.VisibleIndex = 2;
            this.colGridValorSaida.Width = 82;
            // 
            // colGridValorConferencia
            // 
            this.colGridValorConferencia.Caption = "Sistema";
            this.colGridValorConferencia.FieldName = "ValorConferencia";
            this.colGridValorConferencia.Name = "colGridValorConferencia";
            this.colGridValorConferencia.Visible = true;
            this.colGridValorConferencia.VisibleIndex = 3;
            this.colGridValorConferencia.Width = 89;
            // 
            // colGridValorDiferenca
            // 
            this.colGridValorDiferenca.AppearanceCell.Options.UseTextOptions = true;
            this.colGridValorDiferenca.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.colGridValorDiferenca.Caption = "Diferença";
            this.colGridValorDiferenca.ColumnEdit = this.repValor;
            this.colGridValorDiferenca.DisplayFormat.FormatString = "n2";
            this.colGridValorDiferenca.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.colGridValorDiferenca.FieldName = "ValorDiferenca";
            this.colGridValorDiferenca.GroupFormat.FormatString = "n2";
            this.colGridValorDiferenca.GroupFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.colGridValorDiferenca.Name = "colGridValorDiferenca";
            this.colGridValorDiferenca.Visible = true;
            this.colGridValorDiferenca.VisibleIndex = 4;
            this.colGridValorDiferenca.Width = 97;
            // 
            // repValor
            // 
            this.repValor.AutoHeight = false;
            this.repValor.Mask.EditMask = "n2";
            this.repValor.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
            this.repValor.Name = "repValor";
            // 
            // colGridTipoTitulo
            // 
            this.colGridTipoTitulo.Caption = "Tipo";
            this.colGridTipoTitulo.FieldName = "TipoTitulo";
            this.colGridTipoTitulo.Name = "colGridTipoTitulo";
            this.colGridTipoTitulo.Visible = true;
            this.colGridTipoTitulo.VisibleIndex = 5;
            this.colGridTipoTitulo.Width = 86;
            // 
            // lblTitulo
            // 
            this.lblTitulo.Font = new System.Drawing.Font("Tahoma", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTitulo.Location = new System.Drawing.Point(9, 11);
            this.lblTitulo.Name = "lblTitulo";
            this.lblTitulo.Size = new System.Drawing.Size(861, 27);
            this.lblTitulo.TabIndex = 12;
            this.lblTitulo.Text = "Fechamento de Caixa";
            this.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnSair
            // 
            this.btnSair.Appearance.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(121)))), ((int)(((byte)(182)))));
            this.btnSair.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSair.Appearance.ForeColor = System.Drawing.Color.White;
            this.btnSair.Appearance.Options.UseBackColor = true;
            this.btnSair.Appearance.Options.UseFont = true;
            this.btnSair.Appearance.Options.UseForeColor = true;
            this.btnSair.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.btnSair.Location = new System.Drawing.Point(714, 581);
            this.btnSair.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.btnSair.LookAndFeel.UseDefaultLookAndFeel = false;
            this.btnSair.LookAndFeel.UseWindowsXPTheme = true;
            this.btnSair.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.btnSair.Name = "btnSair";
            this.btnSair.Size = new System.Drawing.Size(156, 57);
            this.btnSair.TabIndex = 14;
            this.btnSair.Text = "Sair (ESC)";
            this.btnSair.Click += new System.EventHandler(this.btnSair_Click);
            // 
            // frmFechamentoCaixa
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(889, 652);
            this.Controls.Add(this.btnSair);
            this.Controls.Add(this.gcTitulos);
            this.Controls.Add(this.lblTitulo);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.Name = "frmFechamentoCaixa";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fechamento de Caixa";
            this.Load += new System.EventHandler(this.frmFechamentoCaixa_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmFechamentoCaixa_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.gcTitulos)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gvTitulos)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repValor)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
