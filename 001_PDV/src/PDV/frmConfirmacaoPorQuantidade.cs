/*
 * Modal quantity prompt. The caller passes a product name, a title and an upper limit, shows the
 * form, and reads the public quantidade field once DialogResult is set. Typed values and stepped
 * values both pass through ConvertValor, which checks the text against the range above zero up to
 * the limit and, on success, copies it into quantidade. The plus and minus buttons and keys step
 * by one through AlterarValor. Enter or the confirm button close with OK only after a passing
 * check, while Escape or the cancel button set quantidade to 0 and close with Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace PDV
{
    public class frmConfirmacaoPorQuantidade : DevExpress.XtraEditors.XtraForm
    {
        #region Constructors

        public frmConfirmacaoPorQuantidade(string produtoNome, string titulo = "CONFIRMAR OPERAÇÃO", decimal quantidadeExitente = 0 )
        {
            InitializeComponent();
            lblProdutoNome.Text = produtoNome;
            lblTitulo.Text = titulo;
            _quantidadeExitente = quantidadeExitente;
            ActiveControl = txtQuantidade;
            // The label with the existing quantity appears only when the title matches this exact
            // text, so any other title or casing leaves it hidden.
            if (lblTitulo.Text == "Remover Do Carrinho")
            {
                txtQuantidadeNoCarrinho.Text = quantidadeExitente.ToString();
                txtQuantidadeNoCarrinho.Visible = true;
                txtQuantidadeNoCarrinho.ForeColor = Color.DarkKhaki;
            }
            
            
        }


        #endregion
        #region Fields

        /// <summary>
        /// Upper bound for an accepted quantity; with the default 0, no positive value passes
        /// ConvertValor.
        /// </summary>
        decimal _quantidadeExitente = 0;
        private System.ComponentModel.IContainer components;
        private Panel pnlContentBase;
        private SimpleButton BtnNegative;
        private PanelControl panel1;
        private Label lblTitulo;
        private SimpleButton btnOkQuantidade;
        private Label txtQuantidadeNoCarrinho;
        private TextEdit txtQuantidade;
        private SimpleButton btnAdicionar;
        private SimpleButton btnSubtrair;
        private Label lblProdutoNome;
        private Label lblunidadeDeMedidad;
        private Label label1;
        /// <summary>
        /// Result for the caller: the last accepted value, or 0 after a cancel.
        /// </summary>
        public decimal quantidade = 1;

        #endregion

        #region Methods

        #region Events


        /// <summary>
        /// Re-reads the text first so that quantidade picks up any typed value, then steps it. With
        /// limit 5, text 4 plus 1 gives 5 and is written, while text 5 plus 1 gives 6 and leaves
        /// the box unchanged with no error. Text that fails the check is replaced by the last
        /// accepted quantidade.
        /// </summary>
        private void AlterarValor(decimal factor)
        {
            if (ConvertValor(txtQuantidade.Text))
            {
                var newValue = quantidade + factor;
                if (newValue > 0)
                {
                    if (newValue <= _quantidadeExitente)
                    {
                        txtQuantidade.Text = newValue.ToString();
                        ActiveControl = btnAdicionar;
                        txtQuantidade.ErrorText = null;
                    }
                }
            }
            else
            {
                txtQuantidade.Text = quantidade.ToString();
                ActiveControl = btnAdicionar;
                txtQuantidade.ErrorText = "Valor inválido";
            }
        }

        /// <summary>
        /// On success it also overwrites quantidade and clears the error; on failure quantidade
        /// keeps its previous value. With limit 2.5, "2" passes, while "0" and "3" fail.
        /// </summary>
        private bool ConvertValor(string value)
        {
            decimal parseValue;
            if (decimal.TryParse(value, out parseValue) && parseValue > 0 && parseValue <=  _quantidadeExitente)
            {
                txtQuantidade.ErrorText = null;
                quantidade = parseValue;

                return true;
            }

            txtQuantidade.ErrorText = "Valor inválido";

            return false;
        }

        private void BtnNegative_Click(object sender, EventArgs e)
        {
        }

        private void txtQuantidade_EditValueChanged(object sender, EventArgs e)
        {
            // Rewrites accepted text in the decimal's own string form.
            if (ConvertValor(txtQuantidade.Text)) txtQuantidade.Text = quantidade.ToString();
        }

        private void lblAdicionar_Click(object sender, EventArgs e)
        {
            AlterarValor(1);
        }

        private void lblSubtrair_Click(object sender, EventArgs e)
        {
            AlterarValor(-1);
        }

        private void FrmMassa_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview lets the form see these keys before the editor does. Enter with an
            // invalid value matches none of the branches, so the form stays open.
            if (e.KeyCode == Keys.Return && ConvertValor(txtQuantidade.Text))
                DialogResult = DialogResult.OK;
            else if (e.KeyCode == Keys.Escape)
            {
                quantidade = 0;
                DialogResult = DialogResult.Cancel;
            }
            else if (e.KeyCode == Keys.Add)
                AlterarValor(1);
            else if (e.KeyCode == Keys.Subtract) AlterarValor(-1);
        }

        private void BtnPositive_Click(object sender, EventArgs e)
        {
            // Closing with OK leaves quantidade at the value just validated.
            if (ConvertValor(txtQuantidade.Text)) DialogResult = DialogResult.OK;
        }

        private void BtnNegative_Click_1(object sender, EventArgs e)
        {
            quantidade = 0;
            DialogResult = DialogResult.Cancel;
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The wiring differs from the names: BtnNegative shows "+" and steps up, btnOkQuantidade
        /// shows "-" and steps down, btnAdicionar confirms and btnSubtrair cancels. The editor uses
        /// the numeric mask "0.000" and starts at "1".
        /// </summary>
        private void InitializeComponent()
        {
            pnlContentBase = new Panel();
            label1 = new Label();
            lblunidadeDeMedidad = new Label();
            lblProdutoNome = new Label();
            txtQuantidadeNoCarrinho = new Label();
            txtQuantidade = new TextEdit();
            BtnNegative = new SimpleButton();
            btnOkQuantidade = new SimpleButton();
            btnAdicionar = new SimpleButton();
            btnSubtrair = new SimpleButton();
            panel1 = new PanelControl();
            lblTitulo = new Label();
            pnlContentBase.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)txtQuantidade.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)panel1).BeginInit();
            panel1.SuspendLayout();
            SuspendLayout();

            
            pnlContentBase.BorderStyle = BorderStyle.FixedSingle;
            pnlContentBase.Controls.Add(label1);
            pnlContentBase.Controls.Add(lblunidadeDeMedidad);
            pnlContentBase.Controls.Add(lblProdutoNome);
            pnlContentBase.Controls.Add(txtQuantidadeNoCarrinho);
            pnlContentBase.Controls.Add(txtQuantidade);
            pnlContentBase.Controls.Add(BtnNegative);
            pnlContentBase.Controls.Add(btnOkQuantidade);
            pnlContentBase.Controls.Add(btnAdicionar);
            pnlContentBase.Controls.Add(panel1);
            pnlContentBase.Controls.Add(btnSubtrair);
            pnlContentBase.Dock = DockStyle.Fill;
            pnlContentBase.ForeColor = Color.Black;
            pnlContentBase.Location = new Point(0, 0);
            pnlContentBase.Margin = new Padding(3, 4, 3, 4);
            pnlContentBase.Name = "pnlContentBase";
            pnlContentBase.Size = new Size(652, 358);
            pnlContentBase.TabIndex = 1;
            // 
            // label1
            // 
            label1.Font = new Font("Dubai", 14.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            label1.Location = new Point(494, 66);
            label1.Name = "label1";
            label1.Size = new Size(153, 30);
            label1.TabIndex = 39;
            label1.Text = "KG";
            label1.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // lblunidadeDeMedidad
            // 
            this.lblunidadeDeMedidad.Font = new Font("Dubai", 14.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblunidadeDeMedidad.Location = new Point(10, 66);
            lblunidadeDeMedidad.Name = "lblunidadeDeMedidad";
            lblunidadeDeMedidad.Size = new Size(146, 30);
            lblunidadeDeMedidad.TabIndex = 38;
            lblunidadeDeMedidad.Text = "quantidade";
            // 
            // lblProdutoNome
            // 
            lblProdutoNome.Font = new Font("Dubai", 15F, FontStyle.Bold, GraphicsUnit.Point, 0);
            lblProdutoNome.Location = new Point(10, 99);
            lblProdutoNome.Name = "lblProdutoNome";
            lblProdutoNome.Size = new Size(461, 30);
            lblProdutoNome.TabIndex = 31;
            lblProdutoNome.Text = "--------------";

            // 
            // txtQuantidadeNoCarrinho
            // 
            txtQuantidadeNoCarrinho.Anchor =   AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            txtQuantidadeNoCarrinho.Font = new Font("Dubai", 18F, FontStyle.Bold, GraphicsUnit.Point, 0);
            txtQuantidadeNoCarrinho.ForeColor = Color.Red;
            txtQuantidadeNoCarrinho.Location = new Point(499, 93);
            txtQuantidadeNoCarrinho.Name = "txtQuantidadeNoCarrinho";
            txtQuantidadeNoCarrinho.Size = new Size(148, 39);
            txtQuantidadeNoCarrinho.TabIndex = 34;
            txtQuantidadeNoCarrinho.Text = "--------------";
            txtQuantidadeNoCarrinho.TextAlign = ContentAlignment.MiddleCenter;
            txtQuantidadeNoCarrinho.Visible = false;
            txtQuantidadeNoCarrinho.Click += BtnNegative_Click;
            // 
            // txtQuantidade
            // 
            txtQuantidade.EditValue = "1";
            txtQuantidade.Location = new Point(240, 150);
            txtQuantidade.Name = "txtQuantidade";
            txtQuantidade.Properties.Appearance.Font = new Font("Tahoma", 25F);
            txtQuantidade.Properties.Appearance.Options.UseFont = true;
            txtQuantidade.Properties.Appearance.Options.UseTextOptions = true;
            txtQuantidade.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            txtQuantidade.Properties.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;
            txtQuantidade.Properties.BorderStyle = BorderStyles.Office2003;
            txtQuantidade.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            txtQuantidade.Properties.Mask.EditMask = "0.000";
            txtQuantidade.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
            txtQuantidade.Properties.Mask.ShowPlaceHolders = false;
            txtQuantidade.Size = new Size(168, 58);
            txtQuantidade.TabIndex = 37;
            txtQuantidade.EditValueChanged += txtQuantidade_EditValueChanged;
            // 
            // BtnNegative
            // 
            BtnNegative.Appearance.BackColor = Color.FromArgb(53, 121, 182);
            BtnNegative.Appearance.Font = new Font("Dubai", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            BtnNegative.Appearance.ForeColor = Color.White;
            BtnNegative.Appearance.Options.UseBackColor = true;
            BtnNegative.Appearance.Options.UseFont = true;
            BtnNegative.Appearance.Options.UseForeColor = true;
            BtnNegative.ButtonStyle = BorderStyles.Simple;
            BtnNegative.Location = new Point(436, 153);
            BtnNegative.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            BtnNegative.LookAndFeel.UseDefaultLookAndFeel = false;
            BtnNegative.LookAndFeel.UseWindowsXPTheme = true;
            BtnNegative.Margin = new Padding(3, 4, 3, 4);
            BtnNegative.Name = "BtnNegative";
            BtnNegative.Size = new Size(56, 49);
            BtnNegative.TabIndex = 36;
            BtnNegative.Text = "+";
            BtnNegative.Click += lblAdicionar_Click;
            // 
            // btnOkQuantidade
            // 
            btnOkQuantidade.Appearance.BackColor = Color.FromArgb(214, 85, 79);
            btnOkQuantidade.Appearance.Font = new Font("Dubai", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnOkQuantidade.Appearance.ForeColor = Color.White;
            btnOkQuantidade.Appearance.Options.UseBackColor = true;
            btnOkQuantidade.Appearance.Options.UseFont = true;
            btnOkQuantidade.Appearance.Options.UseForeColor = true;
            btnOkQuantidade.ButtonStyle = BorderStyles.Simple;
            btnOkQuantidade.Location = new Point(159, 153);
            btnOkQuantidade.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            btnOkQuantidade.LookAndFeel.UseDefaultLookAndFeel = false;
            btnOkQuantidade.LookAndFeel.UseWindowsXPTheme = true;
            btnOkQuantidade.Margin = new Padding(3, 4, 3, 4);
            btnOkQuantidade.Name = "btnOkQuantidade";
            btnOkQuantidade.Size = new Size(56, 49);
            btnOkQuantidade.TabIndex = 35;
            btnOkQuantidade.Text = "-";
            btnOkQuantidade.Click += lblSubtrair_Click;
            // 
            // btnAdicionar
            // 
            btnAdicionar.Appearance.BackColor = Color.FromArgb(53, 121, 182);
            btnAdicionar.Appearance.Font = new Font("Dubai", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnAdicionar.Appearance.ForeColor = Color.White;
            btnAdicionar.Appearance.Options.UseBackColor = true;
            btnAdicionar.Appearance.Options.UseFont = true;
            btnAdicionar.Appearance.Options.UseForeColor = true;
            btnAdicionar.ButtonStyle = BorderStyles.Simple;
            btnAdicionar.Location = new Point(477, 303);
            btnAdicionar.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            btnAdicionar.LookAndFeel.UseDefaultLookAndFeel = false;
            btnAdicionar.LookAndFeel.UseWindowsXPTheme = true;
            btnAdicionar.Margin = new Padding(3, 4, 3, 4);
            btnAdicionar.Name = "btnAdicionar";
            btnAdicionar.Size = new Size(170, 49);
            btnAdicionar.TabIndex = 32;
            btnAdicionar.Text = "ADICIONAR";
            btnAdicionar.Click += BtnPositive_Click;
            // 
            // btnSubtrair
            // 
            btnSubtrair.Appearance.BackColor = Color.FromArgb(214, 85, 79);
            btnSubtrair.Appearance.Font = new Font("Dubai", 8.25F, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnSubtrair.Appearance.ForeColor = Color.White;
            btnSubtrair.Appearance.Options.UseBackColor = true;
            btnSubtrair.Appearance.Options.UseFont = true;
            btnSubtrair.Appearance.Options.UseForeColor = true;
            btnSubtrair.ButtonStyle = BorderStyles.Simple;
            btnSubtrair.Location = new Point(335, 303);
            btnSubtrair.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            btnSubtrair.LookAndFeel.UseDefaultLookAndFeel = false;
            btnSubtrair.LookAndFeel.UseWindowsXPTheme = true;
            btnSubtrair.Margin = new Padding(3, 4, 3, 4);
            btnSubtrair.Name = "btnSubtrair";
            btnSubtrair.Size = new Size(136, 49);
            btnSubtrair.TabIndex = 33;
            btnSubtrair.Text = "CANCELAR";
            btnSubtrair.Click += BtnNegative_Click_1;
            // 
            // panel1
            // 
            panel1.Appearance.BackColor = Color.FromArgb(0, 89, 133);
            panel1.Appearance.Options.UseBackColor = true;
            panel1.BorderStyle = BorderStyles.NoBorder;
            panel1.Controls.Add(lblTitulo);
            panel1.Dock = DockStyle.Top;
            panel1.Location = new Point(0, 0);
            panel1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            panel1.LookAndFeel.UseDefaultLookAndFeel = false;
            panel1.Margin = new Padding(3, 4, 3, 4);
            panel1.Name = "panel1";
            panel1.Size = new Size(650, 62);
            panel1.TabIndex = 30;
            // 
            // lblTitulo
            // 
            lblTitulo.BackColor = Color.Transparent;
            lblTitulo.Dock = DockStyle.Top;
            lblTitulo.Font = new Font("Tahoma", 12F, FontStyle.Bold, GraphicsUnit.Point, 0);
            lblTitulo.ForeColor = Color.White;
            lblTitulo.Location = new Point(0, 0);
            lblTitulo.Margin = new Padding(3, 0, 51, 0);
            lblTitulo.Name = "lblTitulo";
            lblTitulo.Size = new Size(650, 62);
            lblTitulo.TabIndex = 22;
            lblTitulo.Text = "Remover Do Carrinho";
            lblTitulo.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // frmConfirmacaoPorQuantidade
            // 
            AutoScaleDimensions = new SizeF(7F, 16F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(652, 358);
            Controls.Add(pnlContentBase);
            FormBorderStyle = FormBorderStyle.None;
            IsMdiContainer = true;
            KeyPreview = true;
            Name = "FrmMassa";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "FrmMassa";
            KeyDown += FrmMassa_KeyDown;
            pnlContentBase.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)txtQuantidade.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)panel1).EndInit();
            panel1.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
    }
}
