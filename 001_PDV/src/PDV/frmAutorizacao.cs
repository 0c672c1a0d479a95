/*
 * Dialog that checks a login and password through frmLogin.Autenticar and, on success, exposes the
 * matching user's ID and closes with OK. The operation passed in is only displayed in the caption.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace PDV
{
    /// <summary>
    /// A supervisor identifies himself to authorize an operation; UsuarioID is the user whose
    /// login and password were accepted. The permission itself is checked by the caller.
    /// </summary>
    public class frmAutorizacao : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Label lblOperacao;
        private TextEdit txtUsuario;
        private TextEdit txtSenha;
        private Label lblErro;
        private SimpleButton btnAutorizar;
        private SimpleButton btnCancelar;
        private readonly TipoOperacaoEnum operacao;

        public frmAutorizacao(TipoOperacaoEnum operacao)
        {
            this.operacao = operacao;
            InitializeComponent();
            ActiveControl = txtUsuario;
        }

        /// <summary>
        /// Stays 0 unless the dialog ended with OK.
        /// </summary>
        public int UsuarioID { get; private set; }

        private void Autorizar()
        {
            // The login is trimmed, but the password is passed exactly as typed.
            var usuario = frmLogin.Autenticar(txtUsuario.Text.Trim(), txtSenha.Text);

            if (usuario == null)
            {
                lblErro.Text = "Usuário ou senha inválidos.";
                // A failed attempt clears only the password and refocuses it, so the user can
                // retry without retyping the login.
                txtSenha.Text = string.Empty;
                ActiveControl = txtSenha;
                return;
            }

            UsuarioID = usuario.ID;
            DialogResult = DialogResult.OK;
        }

        private void frmAutorizacao_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.SuppressKeyPress = true;
                // Enter on the login field moves to the password; from any other control it
                // submits.
                if (ActiveControl == txtUsuario) ActiveControl = txtSenha;
                else Autorizar();
            }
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
            LayoutTela.Preparar(this, "Autorização do supervisor", 360, 310);
            lblOperacao = LayoutTela.Rotulo(this, "Operação: " + operacao, 24, 56, 310);
            txtUsuario = LayoutTela.Campo(this, "Usuário", 24, 86, 310);
            txtSenha = LayoutTela.Campo(this, "Senha", 24, 146, 310);
            txtSenha.UseSystemPasswordChar = true;
            lblErro = new Label { Location = new Point(24, 206), Size = new Size(310, 20), ForeColor = Color.Red };
            Controls.Add(lblErro);
            btnAutorizar = LayoutTela.Botao(this, "Autorizar [Enter]", 84, 250, (s, e) => Autorizar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 214, 250, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmAutorizacao_KeyDown;
        }
    }
}
