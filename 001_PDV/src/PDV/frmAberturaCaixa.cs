/*
 * Dialog that validates the amount typed for the drawer, inserts a new open session for the logged
 * operator and publishes its ID through AppInfo.MovimentoID before closing with OK. Escape or
 * Cancelar close it with Cancel and insert nothing.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Dapper;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Mask;

namespace PDV
{
    /// <summary>
    /// Opens the cash movement of the logged operator with the amount in the drawer and makes it
    /// the current one (AppInfo.MovimentoID).
    /// </summary>
    public class frmAberturaCaixa : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Label lblOperador;
        private Label lblData;
        private TextEdit txtValorAbertura;
        private SimpleButton btnAbrir;
        private SimpleButton btnCancelar;

        public frmAberturaCaixa()
        {
            InitializeComponent();
            lblOperador.Text = "Operador: " + AppInfo.Usuario?.Nome;
            lblData.Text = "Abertura: " + DateTime.Now.ToString("dd/MM/yyyy HH:mm");
            ActiveControl = txtValorAbertura;
        }

        private void AbrirCaixa()
        {
            decimal valorAbertura;
            // The text is parsed with the current culture, matching the n2 mask. An unparsable or
            // negative value shows an error on the editor and keeps the dialog open; zero is
            // accepted.
            if (!decimal.TryParse(txtValorAbertura.Text, NumberStyles.Number, CultureInfo.CurrentCulture, out valorAbertura) || valorAbertura < 0)
            {
                txtValorAbertura.ErrorText = "Valor inválido";
                return;
            }

            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            {
                // The session starts with Status A and both sync flags at 0. Date and time come
                // from the clock when the user confirms, not from the label shown at opening.
                conexao.Connection.Execute(@"INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, ValorAbertura, Status, SincAbertura, SincFechamento)
                                             VALUES (@Operador, @DataAbertura, @HoraAbertura, @ValorAbertura, @Status, 0, 0)",
                    new { Operador = AppInfo.Usuario.ID, DataAbertura = DateTime.Today, HoraAbertura = DateTime.Now.ToShortTimeString(), ValorAbertura = valorAbertura, Status = "A" });

                // LAST_INSERT_ID is read on the same connection as the INSERT, because MySQL keeps
                // that value per connection.
                AppInfo.MovimentoID = conexao.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
            }

            DialogResult = DialogResult.OK;
        }

        private void frmAberturaCaixa_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // SuppressKeyPress keeps Enter from also reaching the focused editor.
                e.SuppressKeyPress = true;
                AbrirCaixa();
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
            LayoutTela.Preparar(this, "Abertura de caixa", 360, 260);
            lblOperador = LayoutTela.Rotulo(this, "", 24, 60, 310);
            lblData = LayoutTela.Rotulo(this, "", 24, 82, 310);
            txtValorAbertura = LayoutTela.Campo(this, "Valor em caixa (R$)", 24, 112, 310);
            txtValorAbertura.Properties.Mask.MaskType = MaskType.Numeric;
            txtValorAbertura.Properties.Mask.EditMask = "n2";
            txtValorAbertura.Text = 0m.ToString("n2");
            btnAbrir = LayoutTela.Botao(this, "Abrir caixa [Enter]", 84, 200, (s, e) => AbrirCaixa());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 214, 200, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmAberturaCaixa_KeyDown;
        }
    }
}
