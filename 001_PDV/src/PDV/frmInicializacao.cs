/*
 * Startup form that shows a list of equipment checks and their results, reported by the IEmissor
 * it is given. When the form is shown, it passes itself to InicializarEquipamento; its public
 * methods, exposed through IFormInicializacao, update the progress caption, add one list row per
 * check and write the final summary. Each row is coloured by its status when it is drawn. A clean
 * run starts a countdown that closes the form with OK. Otherwise the user can open the parameters
 * dialog from "Configurações" and run the checks again.
 */
using System;
using System.Windows.Forms;
using PDV.Interfaces;
using System.Linq;
using DevExpress.XtraWaitForm;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using System.Drawing;

namespace PDV
{
    public class frmInicializacao : XtraForm, IFormInicializacao
    {
        IEmissor _emissor;

        private System.ComponentModel.IContainer components = null;
        private ProgressPanel progressPanel1;
        private ListBoxControl listBoxControl1;
        private SimpleButton btnOk;
        private SimpleButton btCancelar;
        private System.Windows.Forms.Timer timNumRegistros;
        
        public frmInicializacao(IEmissor emissor)
        {
            InitializeComponent();

            _emissor = emissor;
        }

        private void btOpcoes_Click(object sender, EventArgs e)
        {
            using (var frmParametros = new frmParametros())
            {
                if (frmParametros.ShowDialog() == DialogResult.OK)
                {
                    // The list is cleared before the rerun so that the counts in
                    // ConcluirVerificacao cover only the new pass. The result of the call is not
                    // used.
                    listBoxControl1.Items.Clear();
                    var resultado = _emissor.InicializarEquipamento(this);
                }
            }
        }

        public void AdicionarEtapaVerificacao(string descricao, StatusVerificacaoItemEnum status, string mensagem)
        {
            var etapa = listBoxControl1.Items.Add(new VerificacaoItem()
            {
                Descricao = descricao,
                Status = status,
                Mensagem = mensagem
            });
            // Pumps the message queue so each new row is painted right away while the checks keep
            // running on the UI thread.
            Application.DoEvents();
        }

        /// <summary>
        /// When condicao is true, the row is recorded as Sucesso and the status argument is
        /// ignored. Otherwise the given status, such as Erro or Advertencia, is used. The message
        /// is stored either way.
        /// </summary>
        public void ChecarItem(bool condicao, string descricao, StatusVerificacaoItemEnum status, string mensagem = "Campo não informado.")
        {
            if (condicao)
                AdicionarEtapaVerificacao(descricao, StatusVerificacaoItemEnum.Sucesso, mensagem);
            else
                AdicionarEtapaVerificacao(descricao, status, mensagem);
        }

        public void ConcluirVerificacao()
        {
            // Rows with any status other than Erro or Advertencia count toward neither total.
            int itensComErro = listBoxControl1.Items.OfType<VerificacaoItem>().Count(i => i.Status == StatusVerificacaoItemEnum.Erro);
            int itensComAdvertencia = listBoxControl1.Items.OfType<VerificacaoItem>().Count(i => i.Status == StatusVerificacaoItemEnum.Advertencia);

            this.progressPanel1.Caption = "Verificação Concluída.";

            if (itensComErro == 0 && itensComAdvertencia == 0)
                this.progressPanel1.Description = "Todos os testes foram validados com sucesso! O sistema será reiniciado.";
            else
                this.progressPanel1.Description = string.Format("Foram encontrados :  {0} erros e {1} advertências. " + "Para utilizar o sistema corrija-os e clique no botão \"Configurações\". " + "O sistema irá abortar caso encontre algum erro e / ou advertência.", itensComErro, itensComAdvertencia);

            // The auto-close countdown starts only on a pass with no errors and no warnings.
            // Otherwise the form waits for a button click.
            if (itensComErro == 0 && itensComAdvertencia == 0)
                timNumRegistros.Enabled = true;
        }

        public void InicioVerificacao(string descricao)
        {
            this.progressPanel1.Description = descricao;
        }

        private void frmInicioSistema_Load(object sender, EventArgs e)
        {
        }

        private void frmInicializacao_Shown(object sender, EventArgs e)
        {
            // Lets the form finish painting before the check run starts.
            Application.DoEvents();
            _emissor.InicializarEquipamento(this);
        }

        private void listBoxControl1_DrawItem(object sender, ListBoxDrawItemEventArgs e)
        {
            var item = e.Item as VerificacaoItem;
            if (item.Status == StatusVerificacaoItemEnum.Erro)
            {
                e.Appearance.ForeColor = Color.Red;
                e.Appearance.Font = new Font(e.Appearance.Font.FontFamily, e.Appearance.Font.Size, FontStyle.Bold);
            }
            else if (item.Status == StatusVerificacaoItemEnum.Sucesso)
                e.Appearance.ForeColor = Color.Green;
            else if (item.Status == StatusVerificacaoItemEnum.Advertencia)
                e.Appearance.ForeColor = Color.Orange;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes the form when it is shown modally.
            DialogResult = DialogResult.OK;
        }
             
        private void btCancelar_Click(object sender, EventArgs e)
        {
            // The "Configurações" button does the same as the options handler: it opens the
            // parameters dialog and reruns the checks after OK.
            btOpcoes_Click(sender, e);
        }

        /// <summary>
        /// Countdown value for the auto-close timer. With the 1000 ms interval, the ticks show 3, 2
        /// and 1. The third tick brings the value to 0, so the form closes with OK about three
        /// seconds after the timer starts.
        /// </summary>
        int _numRegistros = 3;

        private void timNumRegistros_Tick(object sender, EventArgs e)
        {
            btnOk.Text = $"Continuar ... ( {_numRegistros} )";
            _numRegistros--;
            if (_numRegistros == 0)
            {
                timNumRegistros.Enabled = false;
                DialogResult = DialogResult.OK;
            }
        }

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmInicializacao));
            this.progressPanel1 = new ProgressPanel();
            this.listBoxControl1 = new ListBoxControl();
            this.btnOk = new SimpleButton();
            this.btCancelar = new SimpleButton();
            this.timNumRegistros = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.listBoxControl1)).BeginInit();
            this.SuspendLayout();
            // 
            // progressPanel1
            // 
            this.progressPanel1.Appearance.BackColor = Color.Transparent;
            this.progressPanel1.Appearance.Options.UseBackColor = true;
            this.progressPanel1.AppearanceCaption.Font = new Font(DefaultFont.FontFamily, 15.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.progressPanel1.AppearanceCaption.Options.UseFont = true;
            this.progressPanel1.AppearanceDescription.Font = new Font(DefaultFont.FontFamily, 11.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.progressPanel1.AppearanceDescription.Options.UseFont = true;
            this.progressPanel1.Caption = "Aguarde";
            this.progressPanel1.Description = "Verificando...";
            this.progressPanel1.Location = new Point(14, 15);
            this.progressPanel1.LookAndFeel.UseDefaultLookAndFeel = false;
            this.progressPanel1.Margin = new Padding(3, 4, 3, 4);
            this.progressPanel1.Name = "progressPanel1";
            this.progressPanel1.Size = new Size(511, 96);
            this.progressPanel1.TabIndex = 1;
            this.progressPanel1.TextHorzOffset = 15;
            // 
            // listBoxControl1
            // 
            this.listBoxControl1.Appearance.Font = new Font(DefaultFont.FontFamily, 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.listBoxControl1.Appearance.Options.UseFont = true;
            this.listBoxControl1.ItemAutoHeight = true;
            this.listBoxControl1.Location = new Point(14, 118);
            this.listBoxControl1.Margin = new Padding(3, 4, 3, 4);
            this.listBoxControl1.Name = "listBoxControl1";
            this.listBoxControl1.Size = new Size(609, 346);
            this.listBoxControl1.TabIndex = 2;
            this.listBoxControl1.DrawItem += new ListBoxDrawItemEventHandler(this.listBoxControl1_DrawItem);
            // 
            // btnOk
            // 
            this.btnOk.Appearance.BackColor = Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(121)))), ((int)(((byte)(182)))));
            this.btnOk.Appearance.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btnOk.Appearance.ForeColor = Color.White;
            this.btnOk.Appearance.Options.UseBackColor = true;
            this.btnOk.Appearance.Options.UseFont = true;
            this.btnOk.Appearance.Options.UseForeColor = true;
            this.btnOk.ButtonStyle = BorderStyles.Simple;
            this.btnOk.Location = new Point(435, 480);
            this.btnOk.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.btnOk.LookAndFeel.UseDefaultLookAndFeel = false;
            this.btnOk.LookAndFeel.UseWindowsXPTheme = true;
            this.btnOk.Margin = new Padding(3, 4, 3, 4);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new Size(188, 49);
            this.btnOk.TabIndex = 3;
            this.btnOk.Text = "Continuar";
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            // 
            // btCancelar
            // 
            this.btCancelar.Appearance.BackColor = Color.FromArgb(((int)(((byte)(53)))), ((int)(((byte)(121)))), ((int)(((byte)(182)))));
            this.btCancelar.Appearance.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.btCancelar.Appearance.ForeColor = Color.White;
            this.btCancelar.Appearance.Options.UseBackColor = true;
            this.btCancelar.Appearance.Options.UseFont = true;
            this.btCancelar.Appearance.Options.UseForeColor = true;
            this.btCancelar.ButtonStyle = BorderStyles.Simple;
            this.btCancelar.Location = new Point(14, 480);
            this.btCancelar.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
            this.btCancelar.LookAndFeel.UseDefaultLookAndFeel = false;
            this.btCancelar.LookAndFeel.UseWindowsXPTheme = true;
            this.btCancelar.Margin = new Padding(3, 4, 3, 4);
            this.btCancelar.Name = "btCancelar";
            this.btCancelar.Size = new Size(219, 49);
            this.btCancelar.TabIndex = 4;
            this.btCancelar.Text = "Configurações";
            this.btCancelar.Click += new EventHandler(this.btCancelar_Click);
            // 
            // timNumRegistros
            // 
            this.timNumRegistros.Interval = 1000;
            this.timNumRegistros.Tick += new EventHandler(this.timNumRegistros_Tick);
            // 
            // frmInicializacao
            // 
            this.AutoScaleDimensions = new SizeF(7F, 16F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(637, 544);
            this.Controls.Add(this.btCancelar);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.listBoxControl1);
            this.Controls.Add(this.progressPanel1);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new Padding(3, 4, 3, 4);
            this.Name = "frmInicializacao";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Inicialização";
            this.Load += new EventHandler(this.frmInicioSistema_Load);
            this.Shown += new EventHandler(this.frmInicializacao_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.listBoxControl1)).EndInit();
            this.ResumeLayout(false);
        }
    }

    public class VerificacaoItem
    {
        private string _descricao;
        private StatusVerificacaoItemEnum _status;
        private string _mensagem;

        public string Descricao
        {
            get => _descricao;
            set => _descricao = value;
        }

        public StatusVerificacaoItemEnum Status
        {
            get => _status;
            set => _status = value;
        }

        public string Mensagem
        {
            get => _mensagem;
            set => _mensagem = value;
        }

        /// <summary>
        /// The list box shows each row using this text, so it displays Mensagem rather than
        /// Descricao.
        /// </summary>
        public override string ToString()
        {
            return Mensagem;
        }
    }


}
