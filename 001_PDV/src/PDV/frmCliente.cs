/*
 * Shows the customers that are not inactive in a grid and lets the operator pick one, narrowing
 * the rows as the search box changes. The list is read once in the constructor, and Filtrar binds
 * the grid to a new filtered copy of it after each edit. Selecionar copies the focused row into
 * ClienteSelecionado and closes with OK. Enter, a double click or the button selects, Down moves
 * from the search box into the grid, and Escape cancels.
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
    /// types, and the chosen one is ClienteSelecionado.
    /// </summary>
    public class frmCliente : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private TextEdit txtPesquisa;
        private GridView gridClientes;
        private SimpleButton btnSelecionar;
        private SimpleButton btnCancelar;
        /// <summary>
        /// Read once and not refreshed while the form is open, so every search runs in memory over
        /// this list.
        /// </summary>
        private readonly List<Cliente> clientes;

        public frmCliente()
        {
            InitializeComponent();
            clientes = Cliente.CarregarListaClientes().Where(c => !c.Inativo).ToList();
            Filtrar();
            ActiveControl = txtPesquisa;
        }

        public Cliente ClienteSelecionado { get; private set; }

        private void Filtrar()
        {
            string texto = txtPesquisa.Text.Trim().ToUpper();
            string digitos = texto.LetrasNumeros();
            // An empty search shows every loaded customer, and null names count as empty. The
            // document test needs digitos to be non-empty because Contains with an empty string is
            // true and would match every customer.
            gridClientes.GridControl.DataSource = clientes.Where(c => texto.Length == 0
                    || (c.NomeFantasia ?? "").ToUpper().Contains(texto) || (c.RazaoSocial ?? "").ToUpper().Contains(texto)
                    || (digitos.Length > 0 && (c.CNPJ_CPF ?? "").LetrasNumeros().Contains(digitos))).ToList();
        }

        private void Selecionar()
        {
            // With no focused row, as after a search that finds nothing, ClienteSelecionado
            // becomes null and the form stays open.
            ClienteSelecionado = gridClientes.GetFocusedRow() as Cliente;

            if (ClienteSelecionado != null)
                DialogResult = DialogResult.OK;
        }

        private void frmCliente_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // SuppressKeyPress keeps the Enter key from also reaching the focused control.
                e.SuppressKeyPress = true;
                Selecionar();
            }
            else if (e.KeyCode == Keys.Down && ActiveControl == txtPesquisa)
                gridClientes.GridControl.Focus();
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
            LayoutTela.Preparar(this, "Pesquisar cliente", 700, 480);
            txtPesquisa = LayoutTela.Campo(this, "Nome ou CNPJ/CPF", 20, 56, 660);
            txtPesquisa.EditValueChanged += (s, e) => Filtrar();
            gridClientes = LayoutTela.Grade(this, new Rectangle(20, 116, 660, 300),
                ("Código", "ID", 60), ("Nome", "NomeFantasia", 220), ("Razão social", "RazaoSocial", 170), ("CNPJ/CPF", "CNPJ_CPF", 120), ("Cidade", "CidadeNome", 80));
            gridClientes.DoubleClick += (s, e) => Selecionar();
            btnSelecionar = LayoutTela.Botao(this, "Selecionar [Enter]", 430, 428, (s, e) => Selecionar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 560, 428, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmCliente_KeyDown;
        }
    }
}
