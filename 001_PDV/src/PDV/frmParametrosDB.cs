/*
 * Fills the form from the config file, with the work mode and both server names, and lets the
 * operator test and save them. The test and the save each connect only to the server of the mode
 * chosen in the combo, through ServidorDoModo. A successful test just opens and disposes a
 * Conexao. The save first refuses a blank server for that mode and then runs the test. When the
 * test fails, it asks before writing. It then writes all three keys and closes the form with OK,
 * even if the other mode's server is blank.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace PDV
{
    /// <summary>
    /// Database settings of the first start: the work mode and the servers, written to the keys
    /// of PDV.ini that Program.VerificarLocalESenha reads ([localoffline] offline, [local] and
    /// [server] serverOffline).
    /// </summary>
    public class frmParametrosDB : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private ComboBox cboModoTrabalho;
        private TextEdit txtServidorLocal;
        private TextEdit txtServidor;
        private Label lblStatus;
        private SimpleButton btnTestar;
        private SimpleButton btnSalvar;
        private SimpleButton btnCancelar;

        public frmParametrosDB()
        {
            InitializeComponent();

            var arquivoINI = Util.GetArquivoConfig();
            var modo = arquivoINI.Ler("localoffline", "offline");
            // Enum.IsDefined with a string matches only exact member names. So any other stored
            // text, including a wrong letter case or a number, selects Offline. The boxed enum
            // then matches one of the two items added in InitializeComponent.
            cboModoTrabalho.SelectedItem = Enum.IsDefined(typeof(ModoTrabalho), modo) ? Enum.Parse(typeof(ModoTrabalho), modo) : ModoTrabalho.Offline;
            txtServidorLocal.Text = arquivoINI.Ler("local", "serverOffline");
            txtServidor.Text = arquivoINI.Ler("server", "serverOffline");
        }

        /// <summary>
        /// The server the program connects to in the chosen mode.
        /// </summary>
        private string ServidorDoModo => (ModoTrabalho)cboModoTrabalho.SelectedItem == ModoTrabalho.Offline ? txtServidorLocal.Text.Trim() : txtServidor.Text.Trim();

        /// <summary>
        /// Called both by the Test button and by Salvar. It reports the outcome on lblStatus in
        /// green or red and also returns it, so Salvar can decide whether to ask.
        /// </summary>
        private bool TestarConexao()
        {
            try
            {
                // The connection is only opened and disposed at once. Success means Inicializar
                // threw nothing, and any exception's message is shown to the operator.
                using (Conexao conexao = new Conexao { Servidor = ServidorDoModo })
                {
                    conexao.Inicializar(false);
                }

                lblStatus.ForeColor = Color.Green;
                lblStatus.Text = "Conexão realizada com sucesso.";
                return true;
            }
            catch (Exception ex)
            {
                lblStatus.ForeColor = Color.Red;
                lblStatus.Text = "Falha na conexão: " + ex.Message;
                return false;
            }
        }

        private void Salvar()
        {
            // Only the server of the selected mode must be filled in. The other box may be empty
            // and is still written as an empty value.
            if (string.IsNullOrWhiteSpace(ServidorDoModo))
            {
                lblStatus.ForeColor = Color.Red;
                lblStatus.Text = "Informe o servidor do modo de trabalho escolhido.";
                return;
            }

            // The && short-circuits, so the question appears only when the test failed. The values
            // are written when the test passes or when the operator answers Yes.
            if (!TestarConexao() && XtraMessageBox.Show("Não foi possível conectar ao servidor. Deseja salvar mesmo assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                return;

            var arquivoINI = Util.GetArquivoConfig();
            // The enum's ToString writes its member name, which is the form the constructor's
            // Enum.IsDefined check reads back.
            arquivoINI.Gravar("localoffline", "offline", cboModoTrabalho.SelectedItem.ToString());
            arquivoINI.Gravar("local", "serverOffline", txtServidorLocal.Text.Trim());
            arquivoINI.Gravar("server", "serverOffline", txtServidor.Text.Trim());

            // Setting DialogResult closes the modal form, telling the caller that the settings
            // were written. Cancel closes it without writing.
            DialogResult = DialogResult.OK;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Configuração do banco de dados", 420, 340);
            LayoutTela.Rotulo(this, "Modo de trabalho", 24, 60, 370);
            cboModoTrabalho = new ComboBox { Location = new Point(24, 79), Width = 370, DropDownStyle = ComboBoxStyle.DropDownList, Font = new Font("Trebuchet MS", 11.25F) };
            cboModoTrabalho.Items.AddRange(new object[] { ModoTrabalho.Offline, ModoTrabalho.Online });
            Controls.Add(cboModoTrabalho);
            txtServidorLocal = LayoutTela.Campo(this, "Servidor local (modo Offline)", 24, 120, 370);
            txtServidor = LayoutTela.Campo(this, "Servidor da retaguarda (modo Online)", 24, 180, 370);
            lblStatus = new Label { Location = new Point(24, 240), Size = new Size(370, 36) };
            Controls.Add(lblStatus);
            btnTestar = LayoutTela.Botao(this, "Testar conexão", 24, 284, (s, e) => TestarConexao());
            btnSalvar = LayoutTela.Botao(this, "Salvar", 154, 284, (s, e) => Salvar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar", 284, 284, (s, e) => DialogResult = DialogResult.Cancel, 110);
        }
    }
}
