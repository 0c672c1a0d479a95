/*
 * Lists the terminals returned by Terminal.CarregarTerminais with their fiscal mode and NFC-e
 * series. The focused one is handed to the caller through Terminal on Enter, a double click or the
 * button, and Escape cancels.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Chooses which registered terminal (pdv_terminal) this machine is; Program stores its ID
    /// in PDV.ini.
    /// </summary>
    public class frmParametroTerminal : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private GridView gridTerminais;
        private SimpleButton btnSelecionar;
        private SimpleButton btnCancelar;

        public frmParametroTerminal()
        {
            InitializeComponent();
            // The list is read once, when the form is built.
            gridTerminais.GridControl.DataSource = Terminal.CarregarTerminais();
        }

        public Terminal Terminal { get; private set; }

        private void Selecionar()
        {
            // An empty grid leaves Terminal null and the form open, so OK always comes with a
            // terminal.
            Terminal = gridTerminais.GetFocusedRow() as Terminal;

            if (Terminal != null)
                DialogResult = DialogResult.OK;
        }

        private void frmParametroTerminal_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.Handled = true;
                Selecionar();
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
            LayoutTela.Preparar(this, "Terminal deste caixa", 520, 380);
            gridTerminais = LayoutTela.Grade(this, new Rectangle(20, 60, 480, 250),
                ("Código", "ID", 70), ("Descrição", "Descricao", 220), ("Modo fiscal", "ModoTrabalhoFiscal", 90), ("Série NFC-e", "NFCeSerie", 80));
            gridTerminais.DoubleClick += (s, e) => Selecionar();
            btnSelecionar = LayoutTela.Botao(this, "Selecionar [Enter]", 250, 326, (s, e) => Selecionar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 380, 326, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmParametroTerminal_KeyDown;
        }
    }
}
