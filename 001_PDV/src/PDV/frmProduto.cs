/*
 * Searches the products and returns the chosen one. The whole list is loaded once in the
 * constructor, and each change of the search text refilters it in memory into the grid. Enter, a
 * double click or the button takes the grid's focused row into ProdutoSelecionado and closes with
 * OK. The Down key moves from the search box into the grid, and Escape cancels.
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
    /// Customer search: the active customers are filtered by name or CNPJ/CPF as the operator
    /// types, and the chosen one is ProdutoSelecionado.
    /// </summary>
    public class frmProduto : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private TextEdit txtPesquisa;
        private GridView gridProdutos;
        private SimpleButton btnSelecionar;
        private SimpleButton btnCancelar;
        private readonly List<Produto> produtos;

        public frmProduto()
        {
            InitializeComponent();
            produtos = Produto.CarregarListaProdutos();
            Filtrar();
            ActiveControl = txtPesquisa;
        }

        public Produto ProdutoSelecionado { get; private set; }

        private void Filtrar()
        {
            // The text is uppercased so that the description and reference comparisons ignore
            // case. The barcode is compared with the LetrasNumeros form of the text instead.
            string texto = txtPesquisa.Text.Trim().ToUpper();
            string digitos = texto.LetrasNumeros();
            // An empty search lists every product. Otherwise a row matches on its description
            // containing the text, on its ID written exactly, or, only when the text keeps some
            // characters after LetrasNumeros, on an equal barcode or reference. Null fields count
            // as empty.
            gridProdutos.GridControl.DataSource = produtos.Where(c => texto.Length == 0
                    || (c.Descricao ?? "").ToUpper().Contains(texto) || c.ID.ToString() == texto
                    || (digitos.Length > 0 && ((c.CodigoBarra ?? "") == digitos || (c.CodigoReferencia ?? "").ToUpper() == texto))).ToList();
        }

        private void Selecionar()
        {
            // With an empty grid there is no focused row, so the form stays open and
            // ProdutoSelecionado stays null.
            ProdutoSelecionado = gridProdutos.GetFocusedRow() as Produto;

            if (ProdutoSelecionado != null)
                DialogResult = DialogResult.OK;
        }

        private void frmProduto_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Suppressing the key press keeps the Enter from also reaching the focused editor.
                e.SuppressKeyPress = true;
                Selecionar();
            }
            else if (e.KeyCode == Keys.Down && ActiveControl == txtPesquisa)
                gridProdutos.GridControl.Focus();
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
            LayoutTela.Preparar(this, "Pesquisar produto", 700, 480);
            txtPesquisa = LayoutTela.Campo(this, "Descrição, código de barras ou referência", 20, 56, 660);
            txtPesquisa.EditValueChanged += (s, e) => Filtrar();
            gridProdutos = LayoutTela.Grade(this, new Rectangle(20, 116, 660, 300),
                ("Código", "ID", 60), ("Descrição", "Descricao", 300), ("Cód. barras", "CodigoBarra", 130), ("Un.", "Unidade", 50), ("Preço R$", "ValorVenda", 100));
            gridProdutos.DoubleClick += (s, e) => Selecionar();
            btnSelecionar = LayoutTela.Botao(this, "Selecionar [Enter]", 430, 428, (s, e) => Selecionar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 560, 428, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmProduto_KeyDown;
        }
    }
}
