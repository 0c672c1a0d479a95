/*
 * Collects the consumer's identification and address. The caller writes any known values through
 * the properties and reads them back after OK. The UF list is built from the distinct UFs of all
 * loaded cities, and choosing a UF refills the city list with that UF's cities in name order.
 * Confirmar checks only that a name or a document is present and that the document length fits the
 * person type. F5 or the button confirms, and Escape cancels.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Consumer data typed for the sale document: name, CPF (F) or CNPJ (J), IE/RG and address,
    /// with the city chosen among those of the UF.
    /// </summary>
    public class frmDadosConsumidor : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private TextEdit txtNome;
        private ComboBox cboTipoPessoa;
        private TextEdit txtCNPJCPF;
        private TextEdit txtRGIE;
        private TextEdit txtEndereco;
        private TextEdit txtNumero;
        private TextEdit txtBairro;
        private ComboBox cboUF;
        private ComboBox cboCidade;
        private TextEdit txtCEP;
        private SimpleButton btnConfirmar;
        private SimpleButton btnCancelar;
        private readonly List<Cidade> cidades;
        /// <summary>
        /// The city ID requested through CidadeID, kept so it can be selected again whenever the
        /// city list is refilled for a UF.
        /// </summary>
        private int cidadeID;

        public frmDadosConsumidor()
        {
            InitializeComponent();
            cidades = Cidade.CarregarCidades("");
            cboUF.Items.AddRange(cidades.Select(c => c.UF).Distinct().OrderBy(u => u).ToArray());
            cboTipoPessoa.SelectedIndex = 0;
            ActiveControl = txtNome;
        }

        public string Nome { get => txtNome.Text; set => txtNome.Text = value; }
        public string CNPJ_CPF { get => txtCNPJCPF.Text.LetrasNumeros(); set => txtCNPJCPF.Text = value; }
        public string RG_IE { get => txtRGIE.Text; set => txtRGIE.Text = value; }
        public string Endereco { get => txtEndereco.Text; set => txtEndereco.Text = value; }
        public string Bairro { get => txtBairro.Text; set => txtBairro.Text = value; }
        public string Numero { get => txtNumero.Text; set => txtNumero.Text = value; }
        public string CEP { get => txtCEP.Text.LetrasNumeros(); set => txtCEP.Text = value; }
        /// <summary>
        /// The getter takes the first letter of the item text, so "F - Física" gives "F". The
        /// setter picks J only for "J" and picks F for any other value, null included.
        /// </summary>
        public string TipoPessoa { get => cboTipoPessoa.Text.Substring(0, 1); set => cboTipoPessoa.SelectedIndex = value == "J" ? 1 : 0; }
        public string UF { get => cboUF.Text; set { cboUF.Text = value; CarregarCidadesDaUF(); } }

        public int CidadeID
        {
            get => (cboCidade.SelectedItem as Cidade)?.ID ?? 0;
            // A city is found only if it belongs to the UF now shown, so setting CidadeID before
            // UF selects nothing at first. The stored cidadeID is then selected when the UF setter
            // reloads the list. The getter gives 0 while no city is selected.
            set { cidadeID = value; cboCidade.SelectedItem = cidades.FirstOrDefault(c => c.ID == value && c.UF == cboUF.Text); }
        }

        private void CarregarCidadesDaUF()
        {
            cboCidade.Items.Clear();
            cboCidade.Items.AddRange(cidades.Where(c => c.UF == cboUF.Text).OrderBy(c => c.Nome).ToArray());
            cboCidade.SelectedItem = cidades.FirstOrDefault(c => c.ID == cidadeID && c.UF == cboUF.Text);
        }

        private void Confirmar()
        {
            int digitos = CNPJ_CPF.Length;
            // A consumer with no name is accepted if a document is given, and one with no document
            // is accepted if a name is given.
            if (string.IsNullOrWhiteSpace(Nome) && digitos == 0)
            {
                txtNome.ErrorText = "Informe o nome ou o documento";
                return;
            }

            // A CPF must have 11 characters and a CNPJ 14, counted after CNPJ_CPF passes the text
            // through LetrasNumeros. For example, type J with 11 characters gives the CNPJ error.
            // An empty document skips this check.
            if (digitos > 0 && digitos != (TipoPessoa == "J" ? 14 : 11))
            {
                txtCNPJCPF.ErrorText = TipoPessoa == "J" ? "O CNPJ tem 14 dígitos" : "O CPF tem 11 dígitos";
                return;
            }

            DialogResult = DialogResult.OK;
        }

        private void frmDadosConsumidor_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F5)
                Confirmar();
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
            LayoutTela.Preparar(this, "Dados do consumidor", 620, 420);
            txtNome = LayoutTela.Campo(this, "Nome", 20, 56, 580);
            LayoutTela.Rotulo(this, "Tipo de pessoa", 20, 116, 140);
            cboTipoPessoa = new ComboBox { Location = new Point(20, 135), Width = 140, DropDownStyle = ComboBoxStyle.DropDownList };
            cboTipoPessoa.Items.AddRange(new object[] { "F - Física", "J - Jurídica" });
            Controls.Add(cboTipoPessoa);
            txtCNPJCPF = LayoutTela.Campo(this, "CPF / CNPJ", 175, 116, 210);
            txtRGIE = LayoutTela.Campo(this, "RG / IE", 400, 116, 200);
            txtEndereco = LayoutTela.Campo(this, "Endereço", 20, 176, 460);
            txtNumero = LayoutTela.Campo(this, "Número", 495, 176, 105);
            txtBairro = LayoutTela.Campo(this, "Bairro", 20, 236, 250);
            LayoutTela.Rotulo(this, "UF", 285, 236, 70);
            cboUF = new ComboBox { Location = new Point(285, 255), Width = 70, DropDownStyle = ComboBoxStyle.DropDownList };
            cboUF.SelectedIndexChanged += (s, e) => CarregarCidadesDaUF();
            Controls.Add(cboUF);
            LayoutTela.Rotulo(this, "Cidade", 370, 236, 230);
            cboCidade = new ComboBox { Location = new Point(370, 255), Width = 230, DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "Nome" };
            Controls.Add(cboCidade);
            txtCEP = LayoutTela.Campo(this, "CEP", 20, 296, 150);
            btnConfirmar = LayoutTela.Botao(this, "Confirmar [F5]", 350, 366, (s, e) => Confirmar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar [Esc]", 480, 366, (s, e) => DialogResult = DialogResult.Cancel);
            KeyDown += frmDadosConsumidor_KeyDown;
        }
    }
}
