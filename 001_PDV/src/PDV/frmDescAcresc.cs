/*
 * Applies one adjustment to the sale at a time. Enter validates the typed amount, sets the
 * discount or the surcharge picked by the radio buttons, recomputes the net value and writes the
 * three values to the local venda row before closing with OK. F1 and F2 switch the kind of
 * adjustment, and Escape closes without touching the sale.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Dapper;
using DevExpress.XtraEditors;
using PDV.Enums;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Gives the sale a discount or a surcharge, as a value ("5,00") or a percentage of the gross
    /// value ("10%"); the sale totals are stored again so the payment screen reads them.
    /// </summary>
    public class frmDescAcresc : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private RadioButton rdbDesconto;
        private RadioButton rdbAcrescimo;
        private TextEdit txtValor;
        private Label lblValorBruto;
        private SimpleButton btnConfirmar;
        private SimpleButton btnCancelar;
        private readonly Venda venda;

        public frmDescAcresc(Venda venda)
        {
            this.venda = venda;
            InitializeComponent();
            lblValorBruto.Text = $"Valor bruto da venda: R$ {venda.ValorBruto:n2}";
            ActiveControl = txtValor;
        }

        /// <summary>
        /// Desconto unless the surcharge button is checked.
        /// </summary>
        private DescontoAcrescimoEnum Tipo => rdbAcrescimo.Checked ? DescontoAcrescimoEnum.Acrescimo : DescontoAcrescimoEnum.Desconto;

        private void Confirmar()
        {
            decimal valor = Util.CalcularValorDesconto(txtValor.Text.Trim(), venda.ValorBruto);

            // Negative values are refused, and a discount must stay below the gross value. With a
            // gross of 50,00, a discount of 50,00 is refused and 49,99 is accepted. A surcharge
            // has no upper limit.
            if (valor < 0 || (Tipo == DescontoAcrescimoEnum.Desconto && valor >= venda.ValorBruto))
            {
                txtValor.ErrorText = "Valor inválido";
                return;
            }

            if (Tipo == DescontoAcrescimoEnum.Desconto)
                venda.ValorDesconto = valor;
            else
                venda.ValorAcrescimo = valor;
            // Only the chosen field is overwritten, and the other keeps its earlier value. A gross
            // of 100 with an earlier surcharge of 5 and a new discount of 10 gives 100 - 10 + 5 =
            // 95.
            venda.ValorLiquido = venda.ValorBruto - venda.ValorDesconto + venda.ValorAcrescimo;

            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            {
                // Dapper takes the parameters from the venda properties with the same names.
                conexao.Connection.Execute("UPDATE venda SET ValorDesconto = @ValorDesconto, ValorAcrescimo = @ValorAcrescimo, ValorLiquido = @ValorLiquido WHERE ID = @ID", venda);
            }

            DialogResult = DialogResult.OK;
        }

        private void frmDescAcresc_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                e.SuppressKeyPress = true;
                Confirmar();
            }
            else if (e.KeyCode == Keys.Escape)
                DialogResult = DialogResult.Cancel;
            else if (e.KeyCode == Keys.F1)
                rdbDesconto.Checked = true;
            else if (e.KeyCode == Keys.F2)
                rdbAcrescimo.Checked = true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Desconto / Acréscimo", 380, 280);
            lblValorBruto = LayoutTela.Rotulo(this, "", 24, 56, 330);
            rdbDesconto = new RadioButton { Text = "Desconto [F1]", Location = new Point(24, 84), Width = 150, Checked = true };
            rdbAcrescimo = new RadioButton { Text = "Acréscimo [F2]", Location = new Point(184, 84), Width = 150 };
            Controls.Add(rdbDesconto);
            Controls.Add(rdbAcrescimo);
            txtValor = LayoutTela.Campo(this, "Valor (R$) ou percentual (ex.: 10%)", 24, 120, 330);
            btnConfirmar = LayoutTela.Botao(this, "Confirmar [Enter]", 104, 220, (s, e) => Confirmar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 234, 220, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmDescAcresc_KeyDown;
        }
    }
}
