/*
 * Shows the logo and a progress panel. The panel's text comes from the static Descricao when the
 * form is built and changes later through ProcessCommand.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraWaitForm;

namespace PDV
{
    /// <summary>
    /// Wait screen shown by Util.ExibirSplash; the text comes from Descricao when it opens and
    /// from ComandoSplashEnum.AlterarDescricao afterwards.
    /// </summary>
    public class frmSplash : SplashScreen
    {
        private System.ComponentModel.IContainer components = null;
        private PictureBox pctLogo;
        private ProgressPanel progressPanel;

        public static string Descricao { get; set; }

        public frmSplash()
        {
            InitializeComponent();
            // Descricao is read only here, so it must be set before the splash is created. When it
            // is null or empty, the panel shows "Aguarde...".
            progressPanel.Description = string.IsNullOrEmpty(Descricao) ? "Aguarde..." : Descricao;
        }

        public override void ProcessCommand(Enum cmd, object arg)
        {
            base.ProcessCommand(cmd, arg);

            // Every command goes to the base first. Only AlterarDescricao changes the text, and
            // Convert.ToString turns a null argument into an empty text.
            if (cmd is ComandoSplashEnum comando && comando == ComandoSplashEnum.AlterarDescricao)
                progressPanel.Description = Convert.ToString(arg);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ClientSize = new Size(450, 170);
            BackColor = Color.White;
            pctLogo = new PictureBox { Image = Properties.Resources.Logo, SizeMode = PictureBoxSizeMode.StretchImage, Location = new Point(20, 20), Size = new Size(197, 38) };
            progressPanel = new ProgressPanel { Location = new Point(12, 80), Size = new Size(426, 70), Caption = "Aguarde", BackColor = Color.White };
            Controls.Add(pctLogo);
            Controls.Add(progressPanel);
        }
    }
}
