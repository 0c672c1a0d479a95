/*
 * Takes a login and a password and checks them with Autenticar. On success it stores the user and
 * closes with OK; on failure it shows a red message and stays open. Enter in the user box only
 * moves to the password box, Enter anywhere else tries to log in, and Escape cancels.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Dapper;
using DevExpress.XtraEditors;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Operator login: the user and password are checked against the usuarios table (password
    /// stored as its MD5) and the user found becomes AppInfo.Usuario.
    /// </summary>
    public class frmLogin : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private TextEdit txtUsuario;
        private TextEdit txtSenha;
        private Label lblErro;
        private SimpleButton btnEntrar;
        private SimpleButton btnSair;

        public frmLogin()
        {
            InitializeComponent();
            ActiveControl = txtUsuario;
        }

        /// <summary>
        /// Returns the user with this login and password, or null.
        /// </summary>
        internal static Usuario Autenticar(string login, string senha)
        {
            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            {
                // The column aliases map the usuarios columns onto the Usuario properties. The
                // password is hashed before the comparison, with a null password hashed as an
                // empty string. When no row matches, FirstOrDefault gives null.
                return conexao.Connection.Query<Usuario>(
                    @"SELECT usu_codigo AS ID, usu_nome AS Nome, usu_login AS NomeUsuario, usu_conta AS CodigoConta
                        FROM usuarios WHERE usu_login = @login AND usu_senha = @senha",
                    new { login, senha = Util.CalcularMD5(senha ?? "") }).FirstOrDefault();
            }
        }

        private void Entrar()
        {
            // A blank user is refused before any query runs.
            if (string.IsNullOrWhiteSpace(txtUsuario.Text))
            {
                lblErro.Text = "Informe o usuário.";
                ActiveControl = txtUsuario;
                return;
            }

            // The login is trimmed, but the password is passed exactly as typed, spaces included.
            var usuario = Autenticar(txtUsuario.Text.Trim(), txtSenha.Text);

            if (usuario == null)
            {
                lblErro.Text = "Usuário ou senha inválidos.";
                // The password is cleared and focused for a new try, while the user name is kept.
                txtSenha.Text = string.Empty;
                ActiveControl = txtSenha;
                return;
            }

            AppInfo.Usuario = usuario;
            DialogResult = DialogResult.OK;
        }

        private void frmLogin_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.SuppressKeyPress = true;
                if (ActiveControl == txtUsuario) ActiveControl = txtSenha;
                else Entrar();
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
            LayoutTela.Preparar(this, "Login do operador", 360, 280);
            txtUsuario = LayoutTela.Campo(this, "Usuário", 24, 64, 310);
            txtSenha = LayoutTela.Campo(this, "Senha", 24, 124, 310);
            txtSenha.UseSystemPasswordChar = true;
            lblErro = new Label { Location = new Point(24, 184), Size = new Size(310, 20), ForeColor = Color.Red };
            Controls.Add(lblErro);
            btnEntrar = LayoutTela.Botao(this, "Entrar [Enter]", 84, 220, (s, e) => Entrar());
            btnSair = LayoutTela.Botao(this, "Sair [Esc]", 214, 220, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmLogin_KeyDown;
        }
    }
}
