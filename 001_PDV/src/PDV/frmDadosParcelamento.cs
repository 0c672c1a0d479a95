/*
 * Builds the instalment list once in the constructor from the plan, the net value and the payments
 * already made. It shows the list with dates as dd/MM/yyyy and values with two decimals, then
 * returns OK or Cancel. The form itself never changes ListaParcelas after building it.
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
    /// Shows the instalments the plan gives for the sale (PlanoPagamento.GerarParcelamento) for
    /// the operator to confirm; ListaParcelas holds the payments made followed by them.
    /// </summary>
    public class frmDadosParcelamento : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Label lblResumo;
        private GridView gridParcelas;
        private SimpleButton btnConfirmar;
        private SimpleButton btnCancelar;

        public frmDadosParcelamento(PlanoPagamento plano, decimal valorLiquido, List<VendaPag> pagamentos)
        {
            InitializeComponent();
            ListaParcelas = plano.GerarParcelamento(valorLiquido, pagamentos);
            // The summary line shows the plan description and the net value with two decimals.
            lblResumo.Text = $"Plano: {plano.Descricao}    Total da venda: R$ {valorLiquido:n2}";
            gridParcelas.GridControl.DataSource = ListaParcelas;
        }

        public List<VendaPag> ListaParcelas { get; private set; }

        private void frmDadosParcelamento_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.Handled = true;
                DialogResult = DialogResult.OK;
            }
            else if (e.KeyCode == Keys.Escape)
                DialogResult = DialogResult.Cancel;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The columns are formatted by index, so the order of the tuples decides which column gets
        /// the date format (index 1) and which gets the number format (index 2).
        /// </summary>
        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Parcelamento", 520, 400);
            lblResumo = LayoutTela.Rotulo(this, "", 20, 56, 480);
            gridParcelas = LayoutTela.Grade(this, new Rectangle(20, 80, 480, 250),
                ("Parcela", "Sequencia", 70), ("Vencimento", "DataVencimento", 130), ("Valor R$", "ValorPago", 110), ("Forma", "TituloDescricao", 150));
            gridParcelas.Columns[1].DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            gridParcelas.Columns[1].DisplayFormat.FormatString = "dd/MM/yyyy";
            gridParcelas.Columns[2].DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            gridParcelas.Columns[2].DisplayFormat.FormatString = "n2";
            btnConfirmar = LayoutTela.Botao(this, "Confirmar [Enter]", 250, 346, (s, e) => DialogResult = DialogResult.OK);
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 380, 346, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmDadosParcelamento_KeyDown;
        }
    }
}
