/*
 * Loads the titles of the movement AppInfo.MovimentoID into an editable grid where only the
 * counted-value column can change. On confirm it works out each title's difference. If the
 * movement is not found, the grid is bound to an empty list and confirming returns OK with nothing
 * to check.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Cash count before closing: the operator types the amount counted for each payment type of
    /// the open movement; ListaConferencia carries the counted amount and the difference to the
    /// balance.
    /// </summary>
    public class frmConferenciaCaixa : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private GridView gridTitulos;
        private SimpleButton btnConfirmar;
        private SimpleButton btnCancelar;

        public frmConferenciaCaixa()
        {
            InitializeComponent();
            ListaConferencia = Movimento.CarregarMovimentoPorID(AppInfo.MovimentoID)?.CarregarTitulos() ?? new List<MovimentoTitulo>();
            gridTitulos.GridControl.DataSource = ListaConferencia;
        }

        public List<MovimentoTitulo> ListaConferencia { get; private set; }

        private void Confirmar()
        {
            // Validate runs validation on the focused control, so a cell still being edited is
            // dealt with before the loop reads ValorConferencia.
            Validate();
            // The difference is the counted value minus the balance: 95 counted against a balance
            // of 100 gives -5.
            foreach (var titulo in ListaConferencia)
                titulo.ValorDiferenca = titulo.ValorConferencia - titulo.Saldo;

            DialogResult = DialogResult.OK;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Conferência de caixa", 520, 420);
            LayoutTela.Rotulo(this, "Informe o valor contado de cada forma de pagamento", 20, 56, 480);
            gridTitulos = LayoutTela.Grade(this, new Rectangle(20, 80, 480, 260), ("Forma de pagamento", "DescricaoTitulo", 260), ("Valor contado R$", "ValorConferencia", 180));
            gridTitulos.OptionsBehavior.Editable = true;
            gridTitulos.Columns[0].OptionsColumn.AllowEdit = false;
            gridTitulos.GridControl.MainView = gridTitulos;
            btnConfirmar = LayoutTela.Botao(this, "Confirmar", 250, 360, (s, e) => Confirmar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar", 380, 360, (s, e) => DialogResult = DialogResult.Cancel);
        }
    }
}
