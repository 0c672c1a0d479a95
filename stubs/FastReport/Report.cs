// Stand-in for FastReport's Report: no template renderer; it loads the .frx for its name and prints the registered data line by line.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace FastReport
{
    public class PrintSettings
    {
        public bool ShowDialog { get; set; } = true;
        /// <summary>Impressora; vazio = a impressora padrão.</summary>
        public string Printer { get; set; } = "";
    }

    public class Report
    {
        private readonly List<(string Nome, IEnumerable Dados)> _dados = new List<(string, IEnumerable)>();
        private string _titulo = "";

        public PrintSettings PrintSettings { get; } = new PrintSettings();

        /// <summary>Lê o modelo (.frx, XML); dele só o nome do relatório é usado.</summary>
        public void Load(string fileName)
        {
            var frx = XDocument.Load(fileName).Root;
            _titulo = (string)frx.Attribute("ReportInfo.Name") ?? Path.GetFileNameWithoutExtension(fileName);
        }

        /// <summary>
        /// Each table becomes its own source named by its TableName, and every registered source is
        /// printed in registration order, while FastReport prints only the data that the template's
        /// bands bind to.
        /// </summary>
        public void RegisterData(DataSet data)
        {
            foreach (DataTable t in data.Tables)
                _dados.Add((t.TableName, t.Rows));
        }

        public void RegisterData(IEnumerable data, string name)
        {
            _dados.Add((name, data));
        }

        public void Print()
        {
            using (var doc = Documento())
            {
                if (!string.IsNullOrEmpty(PrintSettings.Printer))
                    doc.PrinterSettings.PrinterName = PrintSettings.Printer;
                if (PrintSettings.ShowDialog)
                    using (var dlg = new PrintDialog { Document = doc, UseEXDialog = true })
                        if (dlg.ShowDialog() != DialogResult.OK) return;
                doc.Print();
            }
        }

        public void Show()
        {
            using (var doc = Documento())
            using (var form = new Form { Text = _titulo, Width = 480, Height = 720, StartPosition = FormStartPosition.CenterScreen })
            {
                form.Controls.Add(new PrintPreviewControl { Document = doc, Dock = DockStyle.Fill, Zoom = 1 });
                form.ShowDialog();
            }
        }

        /// <summary>Linhas a imprimir: o título, e para cada fonte de dados o seu nome e, por registro, "campo: valor" (ou a imagem).</summary>
        private List<object> Linhas()
        {
            var linhas = new List<object> { _titulo, "" };
            foreach (var (nome, dados) in _dados)
            {
                linhas.Add("[" + nome + "]");
                if (dados == null) continue;
                foreach (var registro in dados)
                {
                    foreach (var (campo, valor) in Campos(registro))
                        linhas.Add(valor is Image ? valor : (object)(campo + ": " + Texto(valor)));
                    linhas.Add("");
                }
            }
            return linhas;
        }

        private static IEnumerable<(string, object)> Campos(object registro)
        {
            if (registro is DataRow row)
                return row.Table.Columns.Cast<DataColumn>().Select(c => (c.ColumnName, row[c]));
            if (registro == null || registro is string || registro.GetType().IsPrimitive || registro is decimal)
                return new[] { ("Valor", registro) };
            return registro.GetType().GetProperties().Where(p => p.GetIndexParameters().Length == 0 && Simples(p.PropertyType))
                .Select(p => (p.Name, p.GetValue(registro)));
        }

        private static bool Simples(Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            return t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime) || typeof(Image).IsAssignableFrom(t);
        }

        private static string Texto(object valor)
        {
            switch (valor)
            {
                case null: return "";
                case DBNull _: return "";
                // Values get fixed pt-BR number formats and day/month/year dates here, not the
                // formats set on the template's text objects as in FastReport.
                case decimal d: return d.ToString("N2", CultureInfo.GetCultureInfo("pt-BR"));
                case DateTime dt: return dt.ToString("dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture);
                default: return Convert.ToString(valor, CultureInfo.GetCultureInfo("pt-BR"));
            }
        }

        private PrintDocument Documento()
        {
            var linhas = Linhas();
            int proxima = 0;
            var doc = new PrintDocument { DocumentName = _titulo };
            var fonte = new Font(FontFamily.GenericMonospace, 8f);
            doc.PrintPage += (s, e) =>
            {
                // Texto por ponto, quebrado à mão na largura útil (fonte monoespaçada).
                float largura = e.Graphics.MeasureString(new string('M', 20), fonte).Width / 20;
                int colunas = Math.Max(10, (int)(e.MarginBounds.Width / largura));
                float alturaLinha = fonte.GetHeight(e.Graphics);
                float y = e.MarginBounds.Top;
                while (proxima < linhas.Count)
                {
                    var linha = linhas[proxima];
                    var partes = linha is string texto ? Enumerable.Range(0, Math.Max(1, (texto.Length + colunas - 1) / colunas))
                        .Select(i => texto.Substring(i * colunas, Math.Min(colunas, texto.Length - i * colunas))).ToList() : null;
                    float altura = linha is Image img ? Math.Min(img.Height, e.MarginBounds.Width) : alturaLinha * partes.Count;
                    if (y + altura > e.MarginBounds.Bottom && y > e.MarginBounds.Top) break;
                    if (linha is Image imagem)
                        e.Graphics.DrawImage(imagem, e.MarginBounds.Left, y, altura, altura);
                    else
                        for (int i = 0; i < partes.Count; i++)
                            e.Graphics.DrawString(partes[i], fonte, Brushes.Black, e.MarginBounds.Left, y + i * alturaLinha);
                    y += altura;
                    proxima++;
                }
                e.HasMorePages = proxima < linhas.Count;
                if (!e.HasMorePages) proxima = 0;
            };
            doc.Disposed += (s, e) => fonte.Dispose();
            return doc;
        }
    }
}

namespace FastReport.Utils
{
    /// <summary>Utilitários do FastReport: o PDV só importa o namespace.</summary>
    internal static class Config
    {
    }
}
