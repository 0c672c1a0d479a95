/*
 * Main menu for an open register session, found by AppInfo.MovimentoID. On load it shows the store
 * name, the operator and the session's opening date and time. Each button and the F1, F2, F9 and
 * Esc keys call the same methods. These open frmSuprimentoSangria in "Suprimento" or "Sangria"
 * mode, close the register, or hand Cancel back to the caller. Closing the register asks for
 * confirmation and, when configured, runs a cash count. It then finalizes the session behind a
 * splash, shows frmFechamentoCaixa and ends the process.
 */
using DevExpress.XtraEditors;
using PDV.Modelos;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PDV
{
    public class frmMenuPrincipal : XtraForm
    {
        private IContainer components = null;
        private GroupControl grpInformacoes;
        private Label lblDataTitulo;
        private Label lblColaboradorTitulo;
        private Label lblEmpresaTitulo;
        private Label lblData;
        private Label lblColaborador;
        private Label lblEmpresa;
        private SimpleButton btnSuprimento;
        private SimpleButton btnSangria;
        private SimpleButton btnFecharCaixa;
        private SimpleButton btnSair;
        private SimpleButton btnSairSistema;

        #region Construtor

        public frmMenuPrincipal()
        {
            this.InitializeComponent();
        }

        #endregion Construtor

        #region Métodos

        /// <summary>
        /// Suprimento and Sangria share one dialog class and differ only in the mode string passed
        /// to it; the dialog's result is not acted on here.
        /// </summary>
        private void Suprimento()
        {
            var form = new frmSuprimentoSangria("Suprimento");
            var result = form.ShowDialog();
        }

        private void Sangria()
        {
            var form = new frmSuprimentoSangria("Sangria");
            var result = form.ShowDialog();
        }

        /// <summary>
        /// Only a Yes answer proceeds; No and Cancel both leave the register open. When
        /// ConferirCaixa is set, leaving the count dialog with anything but OK also returns before
        /// the session is loaded or finalized.
        /// </summary>
        private void FechamentoCaixa()
        {
            if (XtraMessageBox.Show("Deseja realmente fechar o caixa?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                List<MovimentoTitulo> listaConferencia = null;

                if (AppInfo.Configuracao.ConferirCaixa)
                {
                    var frm = new frmConferenciaCaixa();

                    var resultConferencia = frm.ShowDialog();
                    if (resultConferencia != DialogResult.OK) return;
                    // When the count check is off, null is passed to FinalizarMovimento.
                    listaConferencia = frm.ListaConferencia;
                }

                Movimento movimentoFecharCaixa = Movimento.CarregarMovimentoPorID(AppInfo.MovimentoID);

                Util.ExecutarComSplash("Fechando Caixa...", () =>
                {
                    movimentoFecharCaixa = Movimento.CarregarMovimentoPorID(AppInfo.MovimentoID);
                    movimentoFecharCaixa.FinalizarMovimento(listaConferencia);
                });

                var frmFechamentoCaixa = new frmFechamentoCaixa(movimentoFecharCaixa);

                var resultFechamento = frmFechamentoCaixa.ShowDialog();

                // Ends the whole process whatever the summary dialog returns, so control never
                // goes back to whoever opened this menu.
                Environment.Exit(0);
            }
        }

        #endregion Métodos

        #region Eventos

        private void siSair_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes a form shown with ShowDialog and returns Cancel to the
            // caller, unlike siSairSistema_Click, which ends the application.
            DialogResult = DialogResult.Cancel;
        }

        private void siSuprimento_Click(object sender, EventArgs e)
        {
            Suprimento();
        }

        private void siSangria_Click(object sender, EventArgs e)
        {
            Sangria();
        }

        private void siFecharCaixa_Click(object sender, EventArgs e)
        {
            FechamentoCaixa();
        }

        /// <summary>
        /// The form sees these keys even while a button has focus, because InitializeComponent sets
        /// KeyPreview to true; each key calls the same method as its button.
        /// </summary>
        private void frmMenuPrincipal_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.F1:
                    Suprimento();
                    break;

                case Keys.F2:
                    Sangria();
                    break;

                case Keys.F9:
                    FechamentoCaixa();
                    break;

                case Keys.Escape:
                    DialogResult = DialogResult.Cancel;
                    break;

                default:
                    break;
            }
        }

        private void frmMenuPrincipal_Load(object sender, EventArgs e)
        {
            var movimento = Movimento.CarregarMovimentoPorID(AppInfo.MovimentoID);

            this.lblEmpresa.Text = AppInfo.Configuracao.NomeFantasia;
            this.lblColaborador.Text = AppInfo.Usuario.Nome;

            // If no session is found, lblData keeps its designer placeholder text. DataAbertura is
            // read through Value, so it must be set whenever a session exists.
            if (movimento != null)
                this.lblData.Text = string.Format("{0} {1}", movimento.DataAbertura.Value.ToShortDateString(), movimento.HoraAbertura);
        }

        private void siSairSistema_Click(object sender, EventArgs e)
        {
            if (XtraMessageBox.Show("Deseja realmente Sair do Sistema?", "Atenção", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                Environment.Exit(0);
            }
        }
        #endregion Eventos

        #region Designer

        /// <summary>
        /// Disposes the designer's component container when disposing is true, then lets the base
        /// form finish its own disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmMenuPrincipal));
            this.grpInformacoes = new GroupControl();
            this.lblData = new Label();
            this.lblColaborador = new Label();
            this.lblEmpresa = new Label();
            this.lblDataTitulo = new Label();
            this.lblColaboradorTitulo = new Label();
            this.lblEmpresaTitulo = new Label();
            this.btnSuprimento = new SimpleButton();
            this.btnSangria = new SimpleButton();
            this.btnFecharCaixa = new SimpleButton();
            this.btnSair = new SimpleButton();
            this.btnSairSistema = new SimpleButton();
            ((ISupportInitialize)(this.grpInformacoes)).BeginInit();
            this.grpInformacoes.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpInformacoes
            // 
            this.grpInformacoes.AppearanceCaption.Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.grpInformacoes.AppearanceCaption.Options.UseFont = true;
            this.grpInformacoes.Controls.Add(this.lblData);
            this.grpInformacoes.Controls.Add(this.lblColaborador);
            this.grpInformacoes.Controls.Add(this.lblEmpresa);
            this.grpInformacoes.Controls.Add(this.lblDataTitulo);
            this.grpInformacoes.Controls.Add(this.lblColaboradorTitulo);
            this.grpInformacoes.Controls.Add(this.lblEmpresaTitulo);
            this.grpInformacoes.Location = new Point(14, 12);
            this.grpInformacoes.Name = "grpInformacoes";
            this.grpInformacoes.Size = new Size(438, 102);
            this.grpInformacoes.TabIndex = 0;
            this.grpInformacoes.Text = "Informações do Caixa";
            // 
            // lblData
            // 
            this.lblData.AutoSize = true;
            this.lblData.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblData.Location = new Point(81, 69);
            this.lblData.Name = "lblData";
            this.lblData.Size = new Size(141, 17);
            this.lblData.TabIndex = 5;
            this.lblData.Text = "00/00/0000 00:00:00";
            // 
            // lblColaborador
            // 
            this.lblColaborador.AutoSize = true;
            this.lblColaborador.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblColaborador.Location = new Point(81, 49);
            this.lblColaborador.Name = "lblColaborador";
            this.lblColaborador.Size = new Size(142, 17);
            this.lblColaborador.TabIndex = 4;
            this.lblColaborador.Text = "Nome do Colaborador";
            // 
            // lblEmpresa
            // 
            this.lblEmpresa.AutoSize = true;
            this.lblEmpresa.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.lblEmpresa.Location = new Point(81, 30);
            this.lblEmpresa.Name = "lblEmpresa";
            this.lblEmpresa.Size = new Size(221, 17);
            this.lblEmpresa.TabIndex = 3;
            this.lblEmpresa.Text = "Nome Fantasia da Empresa";
            // 
            // lblDataTitulo
            // 
            this.lblDataTitulo.AutoSize = true;
            this.lblDataTitulo.Location = new Point(12, 69);
            this.lblDataTitulo.Name = "lblDataTitulo";
            this.lblDataTitulo.Size = new Size(81, 17);
            this.lblDataTitulo.TabIndex = 2;
            this.lblDataTitulo.Text = "Abertura:";
            // 
            // lblColaboradorTitulo
            // 
            this.lblColaboradorTitulo.AutoSize = true;
            this.lblColaboradorTitulo.Location = new Point(12, 49);
            this.lblColaboradorTitulo.Name = "lblColaboradorTitulo";
            this.lblColaboradorTitulo.Size = new Size(71, 17);
            this.lblColaboradorTitulo.TabIndex = 1;
            this.lblColaboradorTitulo.Text = "Operador:";
            // 
            // lblEmpresaTitulo
            // 
            this.lblEmpresaTitulo.AutoSize = true;
            this.lblEmpresaTitulo.Location = new Point(12, 30);
            this.lblEmpresaTitulo.Name = "lblEmpresaTitulo";
            this.lblEmpresaTitulo.Size = new Size(66, 17);
            this.lblEmpresaTitulo.TabIndex = 0;
            this.lblEmpresaTitulo.Text = "Empresa:";
            // 
            // btnSuprimento
            // 
            this.btnSuprimento.Location = new Point(14, 120);
            this.btnSuprimento.Name = "btnSuprimento";
            this.btnSuprimento.Size = new Size(142, 52);
            this.btnSuprimento.TabIndex = 11;
            this.btnSuprimento.Text = "Suprimento (F1)";
            this.btnSuprimento.Click += new EventHandler(this.siSuprimento_Click);
            // 
            // btnSangria
            // 
            this.btnSangria.Location = new Point(162, 120);
            this.btnSangria.Name = "btnSangria";
            this.btnSangria.Size = new Size(142, 52);
            this.btnSangria.TabIndex = 12;
            this.btnSangria.Text = "Sangria (F2)";
            this.btnSangria.Click += new EventHandler(this.siSangria_Click);
            // 
            // btnFecharCaixa
            // 
            this.btnFecharCaixa.Location = new Point(310, 120);
            this.btnFecharCaixa.Name = "btnFecharCaixa";
            this.btnFecharCaixa.Size = new Size(142, 52);
            this.btnFecharCaixa.TabIndex = 13;
            this.btnFecharCaixa.Text = "Fechar Caixa (F9)";
            this.btnFecharCaixa.Click += new EventHandler(this.siFecharCaixa_Click);
            // 
            // btnSair
            // 
            this.btnSair.Location = new Point(14, 178);
            this.btnSair.Name = "btnSair";
            this.btnSair.Size = new Size(142, 52);
            this.btnSair.TabIndex = 14;
            this.btnSair.Text = "Voltar (Esc)";
            this.btnSair.Click += new EventHandler(this.siSair_Click);
            // 
            // btnSairSistema
            // 
            this.btnSairSistema.Location = new Point(310, 178);
            this.btnSairSistema.Name = "btnSairSistema";
            this.btnSairSistema.Size = new Size(142, 52);
            this.btnSairSistema.TabIndex = 15;
            this.btnSairSistema.Text = "Sair do Sistema";
            this.btnSairSistema.Click += new EventHandler(this.siSairSistema_Click);
            // 
            // frmMenuPrincipal
            // 
            this.Appearance.Options.UseFont = true;
            this.AutoScaleDimensions = new SizeF(9F, 17F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(467, 243);
            this.Controls.Add(this.btnSairSistema);
            this.Controls.Add(this.btnSair);
            this.Controls.Add(this.btnFecharCaixa);
            this.Controls.Add(this.btnSangria);
            this.Controls.Add(this.btnSuprimento);
            this.Controls.Add(this.grpInformacoes);
            this.Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmMenuPrincipal";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Menu Principal";
            this.Load += new EventHandler(this.frmMenuPrincipal_Load);
            this.KeyDown += new KeyEventHandler(this.frmMenuPrincipal_KeyDown);
            ((ISupportInitialize)(this.grpInformacoes)).EndInit();
            this.grpInformacoes.ResumeLayout(false);
            this.grpInformacoes.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion Designer
    }
}
