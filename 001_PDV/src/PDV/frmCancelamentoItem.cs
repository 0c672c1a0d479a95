/*
 * Dialog listing the open sale's active items in a read-only grid. Double-click, Enter, Delete or
 * the button start cancelling the focused item, and after each success the list is reloaded so the
 * cancelled line disappears. Escape and Fechar both close with OK, so the caller reads
 * ItensCancelados either way.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Dapper;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Cancels items of the open sale: each one is confirmed, authorized (op_cancelarItem),
    /// cancelled in the emitter and marked Cancelado in vendaitem; ItensCancelados counts them.
    /// </summary>
    public class frmCancelamentoItem : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private GridView gridItens;
        private SimpleButton btnCancelarItem;
        private SimpleButton btnFechar;
        private readonly Venda venda;

        public frmCancelamentoItem(Venda venda)
        {
            this.venda = venda;
            InitializeComponent();
            CarregarItens();
        }

        public int ItensCancelados { get; private set; }

        /// <summary>
        /// Sums the sale totals again from its items that are not cancelled.
        /// </summary>
        internal static void RecalcularTotais(Conexao conexao, int vendaID)
        {
            // MySQL evaluates single-table SET assignments left to right, so ValorBruto takes the
            // new ValorProdutos and ValorLiquido uses that new ValorBruto. Items of 10 and 5 with
            // the 5 cancelled, discount 1 and surcharge 0 give 10, 10 and 9. IFNULL gives 0 when
            // every item is cancelled.
            conexao.Connection.Execute(@"UPDATE venda SET ValorProdutos = (SELECT IFNULL(SUM(ValorBruto), 0) FROM vendaitem WHERE VendaID = @id AND Cancelado = 0),
                                         ValorBruto = ValorProdutos, ValorLiquido = ValorBruto - ValorDesconto + ValorAcrescimo WHERE ID = @id", new { id = vendaID });
        }

        private void CarregarItens()
        {
            // Items are read fresh from the sale each time, without cancelled ones and in sequence
            // order.
            gridItens.GridControl.DataSource = venda.CarregarListaItens().Where(i => !i.Cancelado).OrderBy(i => i.Sequencia).ToList();
        }

        private void CancelarItem()
        {
            var item = gridItens.GetFocusedRow() as VendaItem;
            if (item == null) return;

            // The steps stop at the first refusal: confirmation, then permission, then the
            // emitter. The database is touched only after the emitter accepts the cancellation.
            if (Util.ConfirmarOperacao(Util.MENSAGEM_OPERACAO[1]) != DialogResult.OK) return;

            if (!Util.VerificarPermissao(AppInfo.Usuario.ID, TipoOperacaoEnum.CancelarItem, true))
            {
                Util.Mensagem("Operação não autorizada. Você não possui permissões suficientes para realizar esta operação.");
                return;
            }

            if (!AppInfo.Emissor.CancelarItem(item)) return;

            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            {
                conexao.Connection.Execute("UPDATE vendaitem SET Cancelado = 1 WHERE ID = @ID", new { item.ID });
                RecalcularTotais(conexao, venda.ID);
            }

            ItensCancelados++;
            CarregarItens();
        }

        private void frmCancelamentoItem_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Delete)
            {
                e.Handled = true;
                CancelarItem();
            }
            else if (e.KeyCode == Keys.Escape)
                DialogResult = DialogResult.OK;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Cancelamento de item", 640, 440);
            gridItens = LayoutTela.Grade(this, new Rectangle(20, 60, 600, 300),
                ("Item", "Sequencia", 50), ("Código", "Codigo", 110), ("Descrição", "Descricao", 230), ("Qtde", "Quantidade", 70), ("Total R$", "ValorLiquido", 90));
            gridItens.DoubleClick += (s, e) => CancelarItem();
            btnCancelarItem = LayoutTela.Botao(this, "Cancelar item [Enter]", 340, 380, (s, e) => CancelarItem(), 150);
            btnFechar = LayoutTela.Botao(this, "Fechar [Esc]", 500, 380, (s, e) => DialogResult = DialogResult.OK);
            KeyDown += frmCancelamentoItem_KeyDown;
        }
    }
}
