/*
 * Records a cash-drawer supply or withdrawal for the current cash movement, with the kind of entry
 * passed in as a string that sets the title, messages and target column. Confirming, by button or
 * F9, validates the amount and runs one MySQL command. That command adds the amount to the
 * movement's running total and inserts a detail row. Fields filled while saving are then read to
 * build and print a non-fiscal receipt. The form closes with OK once saved, or with Cancel on
 * Escape or the cancel button.
 */
using DevExpress.Utils;
using DevExpress.XtraEditors;
using MySql.Data.MySqlClient;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace PDV
{
	public class frmSuprimentoSangria : Form
	{
		/// <summary>
		/// Compared case-sensitively with "Sangria" to pick message texts; any other value gets the
		/// supply wording.
		/// </summary>
		private string _TipoLancamento;
        /// <summary>
        /// Id of the inserted tb_suprimento row, printed as the transaction number.
        /// </summary>
        private int _ResultadoID;
        /// <summary>
        /// The date, time and amount fields below are set by SalvarValores and read by
        /// ImprimirNaoFiscalSangria, so printing must follow a save.
        /// </summary>
        private DateTime _DataHoraEncontrada;
        private string _HoraEncontrada;
        private decimal _Valor = 0.0M;

        private IContainer components = null;
        private Panel panel1;
        private PanelControl panelControl1;
        private Label lblTitulo;
        private SimpleButton btnCancelar;
        private SimpleButton btnOK;
        private Label lblValor;
        private TextEdit txtValor;
        private Label lblObservacao;
        private TextEdit txtObservacao;

        public frmSuprimentoSangria(string tipoLancamento)
		{
            this.InitializeComponent();
            this.Tipo = tipoLancamento;

            this.Text = this.Tipo.ToUpper();
            // Both captions show the type in upper case, for example "Sangria" becomes "SANGRIA".
            this.lblTitulo.Text = this.Tipo.ToUpper();
            this.txtValor.EditValue = 0.0M;
        }

        public string Tipo { get => _TipoLancamento; set => _TipoLancamento = value; }

        private void SalvarValores()
        {
            // When parsing fails TryParse leaves _Valor at 0, so the check below rejects the entry
            // instead of saving it.
            decimal.TryParse(this.txtValor.Text, out this._Valor);
            if (this._Valor <= 0M)
            {
                DialogResult dialogResult = XtraMessageBox.Show(this.Tipo == "Sangria" ? "O valor da sangria deve ser maior que zero." : "O valor do suprimento deve ser maior que zero.", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                bool flag = this.txtValor.Focus();
                return;
            }
            // Disabled before the database work so a second click or F9 press cannot start another
            // save while this one runs.
            this.btnOK.Enabled = false;
            // Date and time come from two separate clock reads; the receipt joins them back into
            // one text.
            this._DataHoraEncontrada = DateTime.Today;
            this._HoraEncontrada = DateTime.Now.ToShortTimeString();
            using (Conexao con = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = con.Connection.CreateCommand())
            {
                // A column name cannot be a bound parameter, so it is built from the lowercased
                // type with every character except letters, digits and '_' dropped; "Sangria"
                // yields ca_mov_tt_sangria.
                string coluna = new string(this.Tipo.ToLower().Where(c => char.IsLetterOrDigit(c) || c == '_').ToArray());
                cmd.CommandText = string.Format(@"
                                    UPDATE tb_caixa_movimento 
                                    SET ca_mov_tt_{0} = ca_mov_tt_{0} + @Valor 
                                    WHERE ca_mov_id = @MovimentoId;
                                ", coluna);

                // Appended to the UPDATE so both statements run in the single ExecuteNonQuery
                // below, sharing @MovimentoId and @Valor.
                cmd.CommandText += @"
                    INSERT INTO tb_suprimento (su_vendedor_id, su_movimento_id, su_data, su_hora, su_valor, su_tipo, su_obs, su_ide_id)
													VALUES
													(0, @MovimentoId, @Data, @Hora, @Valor, @Tipo, @Observacao, 0);
                ";

                cmd.Parameters.AddWithValue("@MovimentoId", AppInfo.MovimentoID);

                MySqlParameter paramData = cmd.Parameters.AddWithValue("@Data", this._DataHoraEncontrada);
                MySqlParameter paramHora = cmd.Parameters.AddWithValue("@Hora", this._HoraEncontrada);
                MySqlParameter paramValor = cmd.Parameters.AddWithValue("@Valor", this._Valor);
                MySqlParameter paramTipo = cmd.Parameters.AddWithValue("@Tipo", this.Tipo);
                cmd.Parameters.AddWithValue("@Observacao", this.txtObservacao.Text);

                int count = cmd.ExecuteNonQuery();
                // The INSERT is the only statement that creates a row, so LastInsertedId is the
                // new tb_suprimento id, narrowed to int.
                this._ResultadoID = (int)cmd.LastInsertedId;

                // A printing failure is only reported; the saved rows stay and the form still
                // closes with OK.
                try
                {
                    this.ImprimirNaoFiscalSangria();
                }
                catch (Exception ex)
                {
                    XtraMessageBox.Show(string.Format("Não foi possível imprimir a Não Fiscal {0}", ex.Message), "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }

                DialogResult dialogResult = XtraMessageBox.Show(this.Tipo == "Sangria" ? "Sangria efetuada com Sucesso!" : "Suprimento efetuado com Sucesso!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                // Setting DialogResult closes a modal form and tells the caller the entry was
                // saved.
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
            }

            this.btnOK.Enabled = false;
        }

        /// <summary>
        /// Builds a DataSet of two one-row tables, "Dados_Empresa" from the app configuration and
        /// "Dados" from this entry, and hands it to the report file under those table and column
        /// names.
        /// </summary>
        private void ImprimirNaoFiscalSangria()
        {
            DataSet ds = new DataSet();
            DataTable dtEmpresa = ds.Tables.Add("Dados_Empresa");
            DataColumn dcRazao = dtEmpresa.Columns.Add("Razao");
            DataColumn dcFantasia = dtEmpresa.Columns.Add("Fantasia");
            DataColumn dcCNPJ = dtEmpresa.Columns.Add("CNPJ");
            DataColumn dcIE = dtEmpresa.Columns.Add("IE");
            DataColumn dcLogradouro = dtEmpresa.Columns.Add("Logradouro");
            DataColumn dcNumero = dtEmpresa.Columns.Add("Numero");
            DataColumn dcBairro = dtEmpresa.Columns.Add("Bairro");
            DataColumn dcCidade = dtEmpresa.Columns.Add("Cidade");
            DataColumn dcUF = dtEmpresa.Columns.Add("UF");

            DataRow dtEmpresaRow = dtEmpresa.Rows.Add();
            dtEmpresaRow["Fantasia"] = AppInfo.Configuracao.NomeFantasia;
            dtEmpresaRow["Razao"] = AppInfo.Configuracao.RazaoSocial;
            dtEmpresaRow["CNPJ"] = AppInfo.Configuracao.CNPJ;
            dtEmpresaRow["IE"] = AppInfo.Configuracao.IE;
            dtEmpresaRow["Logradouro"] = AppInfo.Configuracao.Logradouro;
            dtEmpresaRow["Numero"] = AppInfo.Configuracao.Numero;
            dtEmpresaRow["Bairro"] = AppInfo.Configuracao.Bairro;
            dtEmpresaRow["Cidade"] = AppInfo.Configuracao.CidadeNome;
            dtEmpresaRow["UF"] = AppInfo.Configuracao.UF;

            DataTable dtDados = ds.Tables.Add("Dados");
            DataColumn dcTransacao = dtDados.Columns.Add("Transacao");
            DataColumn dcMovimento = dtDados.Columns.Add("Movimento");
            DataColumn dcOperador = dtDados.Columns.Add("Operador");
            // Only Valor is typed as decimal; the other columns hold strings.
            dtDados.Columns.Add("Valor", typeof(decimal));
            DataColumn dcTipo = dtDados.Columns.Add("Tipo");

            DataRow dtRow = dtDados.Rows.Add();
            dtRow["Transacao"] = this._ResultadoID;
            // Formats the day as dd/MM/yyyy and appends the stored short time string.
            dtRow["Movimento"] = this._DataHoraEncontrada.ToString("dd/MM/yyyy") + " " + this._HoraEncontrada;
            dtRow["Operador"] = AppInfo.Usuario.NomeUsuario;
            dtRow["Valor"] = this._Valor;
            dtRow["Tipo"] = this.Tipo;

            FastReport.Report x = new FastReport.Report();
            x.Load(Path.Combine(Application.StartupPath, "Relatorios", "Comprovante_Nao_Fiscal.frx"));
            x.RegisterData(ds);
            // Prints straight away without showing a print dialog.
            x.PrintSettings.ShowDialog = false;
            x.Print();
        }

        /// <summary>
        /// Wired to the form's KeyDown with KeyPreview on, so these keys work whichever control has
        /// focus.
        /// </summary>
        private void txtObservacao_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                return;
            }
            if (e.KeyCode == Keys.F9)
            {
                this.SalvarValores();
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.SalvarValores();
        }

        private void btnCancelar_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the form with no border; txtValor uses an "n2" numeric mask for entry and "c2"
        /// formatting for display, and Enter moves focus from the note to the amount.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmSuprimentoSangria));
            this.panel1 = new Panel();
            this.panelControl1 = new PanelControl();
            this.lblTitulo = new Label();
            this.btnCancelar = new SimpleButton();
            this.btnOK = new SimpleButton();
            this.lblValor = new Label();
            this.txtValor = new TextEdit();
            this.lblObservacao = new Label();
            this.txtObservacao = new TextEdit();
            this.panel1.SuspendLayout();
            ((ISupportInitialize)this.panelControl1).BeginInit();
            this.panelControl1.SuspendLayout();
            ((ISupportInitialize)this.txtValor.Properties).BeginInit();
            ((ISupportInitialize)this.txtObservacao.Properties).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BorderStyle = BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.panelControl1);
            this.panel1.Controls.Add(this.btnCancelar);
            this.panel1.Controls.Add(this.btnOK);
            this.panel1.Controls.Add(this.lblValor);
            this.panel1.Controls.Add(this.txtValor);
            this.panel1.Controls.Add(this.lblObservacao);
            this.panel1.Controls.Add(this.txtObservacao);
            this.panel1.Dock = DockStyle.Fill;
            this.panel1.Location = new Point(0, 0);
            this.panel1.Margin = new Padding(4);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(667, 353);
            this.panel1.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.Appearance.BackColor = Color.FromArgb(0, 89, 133);
            this.panelControl1.Appearance.Options.UseBackColor = true;
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.lblTitulo);
            this.panelControl1.Dock = DockStyle.Top;
            this.panelControl1.Location = new Point(0, 0);
            this.panelControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.panelControl1.LookAndFeel.UseDefaultLookAndFeel = false;
            this.panelControl1.Margin = new Padding(4);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new Size(665, 62);
            this.panelControl1.TabIndex = 65;
            // 
            // lblTitulo
            // 
            this.lblTitulo.BackColor = Color.Transparent;
            this.lblTitulo.Dock = DockStyle.Top;
            this.lblTitulo.Font = new Font("Segoe UI", 12F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblTitulo.ForeColor = Color.White;
            this.lblTitulo.Location = new Point(0, 0);
            this.lblTitulo.Margin = new Padding(4, 0, 67, 0);
            this.lblTitulo.Name = "lblTitulo";
            this.lblTitulo.Size = new Size(665, 62);
            this.lblTitulo.TabIndex = 22;
            this.lblTitulo.Text = "SUPRIMENTO";
            this.lblTitulo.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // btnCancelar
            // 
            this.btnCancelar.Appearance.BackColor = Color.FromArgb(214, 85, 79);
            this.btnCancelar.Appearance.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btnCancelar.Appearance.ForeColor = Color.White;
            this.btnCancelar.Appearance.Options.UseBackColor = true;
            this.btnCancelar.Appearance.Options.UseFont = true;
            this.btnCancelar.Appearance.Options.UseForeColor = true;
            this.btnCancelar.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.btnCancelar.Location = new Point(291, 288);
            this.btnCancelar.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.btnCancelar.LookAndFeel.UseDefaultLookAndFeel = false;
            this.btnCancelar.LookAndFeel.UseWindowsXPTheme = true;
            this.btnCancelar.Margin = new Padding(4);
            this.btnCancelar.Name = "btnCancelar";
            this.btnCancelar.Size = new Size(177, 49);
            this.btnCancelar.TabIndex = 3;
            this.btnCancelar.Text = "Cancelar";
            this.btnCancelar.Click += new EventHandler(this.btnCancelar_Click);
            // 
            // btnOK
            // 
            this.btnOK.Appearance.BackColor = Color.FromArgb(53, 121, 182);
            this.btnOK.Appearance.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btnOK.Appearance.ForeColor = Color.White;
            this.btnOK.Appearance.Options.UseBackColor = true;
            this.btnOK.Appearance.Options.UseFont = true;
            this.btnOK.Appearance.Options.UseForeColor = true;
            this.btnOK.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
            this.btnOK.Location = new Point(476, 288);
            this.btnOK.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.btnOK.LookAndFeel.UseDefaultLookAndFeel = false;
            this.btnOK.LookAndFeel.UseWindowsXPTheme = true;
            this.btnOK.Margin = new Padding(4);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(173, 49);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "Confirmar";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // lblValor
            // 
            this.lblValor.AutoSize = true;
            this.lblValor.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblValor.Location = new Point(11, 169);
            this.lblValor.Margin = new Padding(4, 0, 4, 0);
            this.lblValor.Name = "lblValor";
            this.lblValor.Size = new Size(53, 24);
            this.lblValor.TabIndex = 69;
            this.lblValor.Text = "Valor";
            // 
            // txtValor
            // 
            this.txtValor.EditValue = "0,00";
            this.txtValor.EnterMoveNextControl = true;
            this.txtValor.Location = new Point(16, 196);
            this.txtValor.Margin = new Padding(4);
            this.txtValor.Name = "txtValor";
            this.txtValor.Properties.Appearance.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.txtValor.Properties.Appearance.Options.UseFont = true;
            this.txtValor.Properties.DisplayFormat.FormatString = "c2";
            this.txtValor.Properties.DisplayFormat.FormatType = FormatType.Numeric;
            this.txtValor.Properties.EditFormat.FormatString = "c2";
            this.txtValor.Properties.EditFormat.FormatType = FormatType.Numeric;
            this.txtValor.Properties.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.Optimistic;
            this.txtValor.Properties.Mask.EditMask = "n2";
            this.txtValor.Properties.Mask.IgnoreMaskBlank = false;
            this.txtValor.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
            this.txtValor.Size = new Size(247, 38);
            this.txtValor.TabIndex = 1;
            // 
            // lblObservacao
            // 
            this.lblObservacao.AutoSize = true;
            this.lblObservacao.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.lblObservacao.Location = new Point(11, 81);
            this.lblObservacao.Margin = new Padding(4, 0, 4, 0);
            this.lblObservacao.Name = "lblObservacao";
            this.lblObservacao.Size = new Size(84, 24);
            this.lblObservacao.TabIndex = 67;
            this.lblObservacao.Text = "Observação";
            // 
            // txtObservacao
            // 
            this.txtObservacao.EditValue = "";
            this.txtObservacao.EnterMoveNextControl = true;
            this.txtObservacao.Location = new Point(16, 108);
            this.txtObservacao.Margin = new Padding(4);
            this.txtObservacao.Name = "txtObservacao";
            this.txtObservacao.Properties.Appearance.Font = new Font("Microsoft Sans Serif", 15.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.txtObservacao.Properties.Appearance.Options.UseFont = true;
            this.txtObservacao.Properties.CharacterCasing = CharacterCasing.Upper;
            this.txtObservacao.Size = new Size(619, 38);
            this.txtObservacao.TabIndex = 0;
            // 
            // frmSuprimentoSangria
            // 
            this.AutoScaleDimensions = new SizeF(8F, 16F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(667, 353);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = FormBorderStyle.None;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Margin = new Padding(4);
            this.Name = "frmSuprimentoSangria";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Suprimento";
            this.KeyDown += new KeyEventHandler(this.txtObservacao_KeyDown);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((ISupportInitialize)this.panelControl1).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((ISupportInitialize)this.txtValor.Properties).EndInit();
            ((ISupportInitialize)this.txtObservacao.Properties).EndInit();
            this.ResumeLayout(false);
        }
    }
}
