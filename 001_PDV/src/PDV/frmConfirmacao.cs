/*
 * Modal yes/no prompt. Both the buttons and the keys only set DialogResult, which closes the form
 * so the caller can read the answer.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace PDV
{
    /// <summary>
    /// Asks the operator to confirm an operation: OK (Enter) confirms, Cancel (Escape) gives up.
    /// </summary>
    public class frmConfirmacao : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Panel pnlMensagem;
        private SimpleButton btnConfirmar;
        private SimpleButton btnCancelar;
        private readonly string mensagem;

        public frmConfirmacao(string mensagem)
        {
            this.mensagem = mensagem;
            InitializeComponent();
        }

        private void pnlMensagem_Paint(object sender, PaintEventArgs e)
        {
            // The text is redrawn by LayoutTela.DesenharMensagem on every Paint, using the panel's
            // font and client area.
            LayoutTela.DesenharMensagem(e.Graphics, mensagem, pnlMensagem.Font, pnlMensagem.ClientRectangle, Color.Black);
        }

        private void frmConfirmacao_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
                DialogResult = DialogResult.OK;
            else if (e.KeyCode == Keys.Escape)
                DialogResult = DialogResult.Cancel;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Confirmar operação", 480, 250);
            pnlMensagem = new Panel { Location = new Point(20, 60), Size = new Size(440, 120), Font = new Font("Trebuchet MS", 11.25F) };
            pnlMensagem.Paint += pnlMensagem_Paint;
            Controls.Add(pnlMensagem);
            btnConfirmar = LayoutTela.Botao(this, "Confirmar [Enter]", 200, 198, (s, e) => DialogResult = DialogResult.OK, 130);
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 340, 198, (s, e) => DialogResult = DialogResult.Cancel, 120);
            KeyDown += frmConfirmacao_KeyDown;
        }
    }
}
