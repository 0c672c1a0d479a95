/*
 * Modal notice with a single answer: the button, Enter and Escape all return OK. The text is
 * redrawn by LayoutTela.DesenharMensagem each time the panel paints.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace PDV
{
    /// <summary>
    /// Shows a message to the operator; text between &lt;b&gt; tags is drawn in bold. Enter or
    /// Escape closes it.
    /// </summary>
    public class frmMensagem : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Panel pnlMensagem;
        private SimpleButton btnOK;
        /// <summary>
        /// Protected so that derived forms can read the text they were built with.
        /// </summary>
        protected readonly string mensagem;

        public frmMensagem(string mensagem)
        {
            this.mensagem = mensagem;
            InitializeComponent();
        }

        private void pnlMensagem_Paint(object sender, PaintEventArgs e)
        {
            LayoutTela.DesenharMensagem(e.Graphics, mensagem, pnlMensagem.Font, pnlMensagem.ClientRectangle, Color.Black);
        }

        private void frmMensagem_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape also gives OK, so the caller cannot tell which key closed the notice.
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape)
                DialogResult = DialogResult.OK;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Atenção", 480, 230);
            pnlMensagem = new Panel { Location = new Point(20, 60), Size = new Size(440, 100), Font = new Font("Trebuchet MS", 11.25F) };
            pnlMensagem.Paint += pnlMensagem_Paint;
            Controls.Add(pnlMensagem);
            btnOK = LayoutTela.Botao(this, "OK [Enter]", 340, 178, (s, e) => DialogResult = DialogResult.OK);
            KeyDown += frmMensagem_KeyDown;
        }
    }
}
