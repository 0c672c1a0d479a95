/*
 * Builds an edit form at run time from the Configuracao type. Each writable string, int or bool
 * property gets a check box or a text field filled with its current value, and campos links each
 * property to its control. Salvar writes the controls back into the same object, stores it and
 * makes it the current configuration.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using PDV.Modelos;

namespace PDV
{
    /// <summary>
    /// Edits the system settings (the Configuracao row): one field per stored setting, saved with
    /// Configuracao.Salvar and made current in AppInfo.Configuracao.
    /// </summary>
    public class frmParametros : XtraForm
    {
        private System.ComponentModel.IContainer components = null;
        private Panel pnlCampos;
        private SimpleButton btnSalvar;
        private SimpleButton btnCancelar;
        private readonly Configuracao configuracao;
        private readonly Dictionary<PropertyInfo, Control> campos = new Dictionary<PropertyInfo, Control>();

        public frmParametros()
        {
            // The object edited is the current configuration when one is loaded, so the values
            // written by Salvar go straight into it.
            configuracao = AppInfo.Configuracao ?? Configuracao.GetConfiguracao();
            InitializeComponent();
        }

        /// <summary>
        /// The settings the operator edits: every stored property but the key and the schema
        /// version.
        /// </summary>
        private static IEnumerable<PropertyInfo> Propriedades()
        {
            // Only string, int and bool are kept because the form builds controls for just these
            // types: check boxes for bool and text fields for the others.
            return typeof(Configuracao).GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanWrite && p.Name != "ID" && p.Name != "VersaoDB"
                            && (p.PropertyType == typeof(string) || p.PropertyType == typeof(int) || p.PropertyType == typeof(bool)));
        }

        private void Salvar()
        {
            foreach (var campo in campos)
            {
                if (campo.Value is CheckBox marcador)
                {
                    campo.Key.SetValue(configuracao, marcador.Checked);
                }
                else if (campo.Key.PropertyType == typeof(int))
                {
                    int numero;
                    // Integer style with the current culture allows a sign but no thousands
                    // separator, so 1.000 is refused.
                    if (!int.TryParse(campo.Value.Text, NumberStyles.Integer, CultureInfo.CurrentCulture, out numero))
                    {
                        ((TextEdit)campo.Value).ErrorText = "Número inválido";
                        pnlCampos.ScrollControlIntoView(campo.Value);
                        // Properties handled before the failing one have already been written into
                        // configuracao when this returns.
                        return;
                    }
                    campo.Key.SetValue(configuracao, numero);
                }
                else
                {
                    // Text fields are trimmed, and a string setting left empty is stored as an
                    // empty string.
                    campo.Key.SetValue(configuracao, campo.Value.Text.Trim());
                }
            }

            configuracao.Salvar();
            AppInfo.Configuracao = configuracao;
            DialogResult = DialogResult.OK;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays the fields out in two columns 305 px apart and in rows 58 px apart: the first
        /// property goes at (20, 8), the second at (325, 8) and the third at (20, 66). Check boxes
        /// are placed 22 px lower than the row.
        /// </summary>
        private void InitializeComponent()
        {
            LayoutTela.Preparar(this, "Configurações do sistema", 640, 560);
            pnlCampos = new Panel { Location = new Point(0, 48), Size = new Size(640, 450), AutoScroll = true };
            Controls.Add(pnlCampos);

            int i = 0;
            foreach (var propriedade in Propriedades())
            {
                int x = 20 + (i % 2) * 305, y = 8 + (i / 2) * 58;
                Control campo;
                if (propriedade.PropertyType == typeof(bool))
                {
                    campo = new CheckBox { Text = propriedade.Name, Location = new Point(x, y + 22), Width = 280, Checked = (bool)propriedade.GetValue(configuracao) };
                    pnlCampos.Controls.Add(campo);
                }
                else
                {
                    campo = LayoutTela.Campo(pnlCampos, propriedade.Name, x, y, 280);
                    campo.Text = Convert.ToString(propriedade.GetValue(configuracao));
                }
                campos.Add(propriedade, campo);
                i++;
            }

            btnSalvar = LayoutTela.Botao(this, "Salvar", 370, 510, (s, e) => Salvar());
            btnCancelar = LayoutTela.Botao(this, "Cancelar", 500, 510, (s, e) => DialogResult = DialogResult.Cancel);
        }
    }
}
