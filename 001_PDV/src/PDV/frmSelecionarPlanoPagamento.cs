/*
 * Lists the payment plans for the down payment taken from the payments already made. Enter, a
 * double click or the button picks the focused plan and closes with OK, and Escape cancels.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Chooses the instalment plan of a credit sale. When payments (not cheques) were already
    /// made they count as the down payment, and only plans that take one are listed.
    /// </summary>
    public class frmSelecionarPlanoPagamento : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private GridView gridPlanos;
        private SimpleButton btnSelecionar;
        private SimpleButton btnCancelar;

        public frmSelecionarPlanoPagamento(List<VendaPag> pagamentos)
        {
            InitializeComponent();
            // A null list counts as no payments. Every payment whose TituloTipo is not exactly
            // "Cheque" adds its ValorPago. For example, 50 in cash plus a cheque of 30 gives 50 to
            // CarregarListaPlanoPag.
            decimal valorEntrada = (pagamentos ?? new List<VendaPag>()).Where(p => p.TituloTipo != "Cheque").Sum(p => p.ValorPago);
            gridPlanos.GridControl.DataSource = PlanoPagamento.CarregarListaPlanoPag(valorEntrada);
        }

        public PlanoPagamento PlanoSelecionado { get; private set; }

        private void Selecionar()
        {
            // A null focused row, as when no plan fits, leaves the form open.
            PlanoSelecionado = gridPlanos.GetFocusedRow() as PlanoPagamento;

            if (PlanoSelecionado != null)
                DialogResult = DialogResult.OK;
        }

        private void frmSelecionarPlanoPagamento_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Marks the Enter as handled before the selection runs.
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
            LayoutTela.Preparar(this, "Plano de pagamento", 520, 380);
            gridPlanos = LayoutTela.Grade(this, new Rectangle(20, 60, 480, 250),
                ("Código", "ID", 60), ("Descrição", "Descricao", 230), ("Parcelas", "QtdeParcelas", 80), ("Intervalo (dias)", "IntervaloDias", 100));
            gridPlanos.DoubleClick += (s, e) => Selecionar();
            btnSelecionar = LayoutTela.Botao(this, "Selecionar [Enter]", 250, 326, (s, e) => Selecionar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 380, 326, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmSelecionarPlanoPagamento_KeyDown;
        }
    }
}
