/*
 * Static helpers that each create a WinForms or DevExpress control, style it with the shared fonts
 * and blue colours, add it to the given parent and return it. A dialog's InitializeComponent is
 * therefore a chain of these calls placed at absolute coordinates. Preparar runs first on a form:
 * it sets the size and font and docks the title bar that the other controls are positioned below.
 * DesenharMensagem works differently: it paints text straight onto a caller-supplied Graphics
 * instead of creating a control.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;

namespace PDV
{
    /// <summary>
    /// Builds the parts shared by the small dialogs: the blue title bar, captioned fields, the
    /// flat buttons and read-only grids, with the colours of the sale screens.
    /// </summary>
    internal static class LayoutTela
    {
        /// <summary>
        /// Azul fills the title bar built by Preparar; AzulBotao is the background of the buttons
        /// built by Botao.
        /// </summary>
        public static readonly Color Azul = Color.FromArgb(0, 89, 133);
        public static readonly Color AzulBotao = Color.FromArgb(53, 121, 182);

        public static void Preparar(XtraForm form, string titulo, int largura, int altura)
        {
            form.Text = titulo;
            form.ClientSize = new Size(largura, altura);
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.StartPosition = FormStartPosition.CenterScreen;
            form.MaximizeBox = false;
            form.MinimizeBox = false;
            // KeyPreview lets the form's own KeyDown handler see Enter and Escape before the
            // focused editor does; the dialogs use this for their keyboard shortcuts.
            form.KeyPreview = true;
            form.BackColor = Color.White;
            form.Font = new Font("Trebuchet MS", 9.75F);

            // The header is 44 pixels high and docked to the top, so dialogs start their fields
            // from about y = 56 to stay clear of it. Its label shows the title in upper case with
            // 12 pixels of left padding.
            var cabecalho = new PanelControl { Dock = DockStyle.Top, Height = 44, BorderStyle = BorderStyles.NoBorder };
            cabecalho.Appearance.BackColor = Azul;
            cabecalho.Appearance.Options.UseBackColor = true;
            cabecalho.Controls.Add(new Label
            {
                Text = titulo.ToUpper(), Dock = DockStyle.Fill, ForeColor = Color.White, BackColor = Color.Transparent,
                Font = new Font("Trebuchet MS", 12F, FontStyle.Bold), TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(12, 0, 0, 0)
            });
            form.Controls.Add(cabecalho);
        }

        public static Label Rotulo(Control pai, string texto, int x, int y, int largura = 200)
        {
            var rotulo = new Label { Text = texto, Location = new Point(x, y), Size = new Size(largura, 18), ForeColor = Color.DimGray, Font = new Font("Trebuchet MS", 8.25F, FontStyle.Bold) };
            pai.Controls.Add(rotulo);
            return rotulo;
        }

        public static TextEdit Campo(Control pai, string rotulo, int x, int y, int largura, TextEdit campo = null)
        {
            Rotulo(pai, rotulo, x, y, largura);
            // A caller may pass an editor it already created to get the same layout and style;
            // otherwise a plain TextEdit is made.
            campo = campo ?? new TextEdit();
            // The caption takes the 18-pixel row at y and the editor goes at y + 19. For example,
            // Campo at y = 86 puts the box at 105.
            campo.Location = new Point(x, y + 19);
            campo.Width = largura;
            campo.Properties.BorderStyle = BorderStyles.Simple;
            campo.Properties.Appearance.Font = new Font("Trebuchet MS", 11.25F);
            campo.Properties.Appearance.Options.UseFont = true;
            pai.Controls.Add(campo);
            return campo;
        }

        public static SimpleButton Botao(Control pai, string texto, int x, int y, EventHandler clique, int largura = 120)
        {
            var botao = new SimpleButton { Text = texto, Location = new Point(x, y), Size = new Size(largura, 36), ButtonStyle = BorderStyles.Simple };
            botao.Appearance.BackColor = AzulBotao;
            botao.Appearance.ForeColor = Color.White;
            botao.Appearance.Font = new Font("Trebuchet MS", 8.25F, FontStyle.Bold);
            botao.Appearance.Options.UseBackColor = true;
            botao.Appearance.Options.UseForeColor = true;
            botao.Appearance.Options.UseFont = true;
            // The click handler is attached here, so callers pass their action as a lambda.
            // Buttons are 36 pixels high and 120 wide unless a width is given.
            botao.Click += clique;
            pai.Controls.Add(botao);
            return botao;
        }

        public static GridView Grade(Control pai, Rectangle area, params (string Titulo, string Campo, int Largura)[] colunas)
        {
            var grade = new GridControl { Bounds = area };
            var view = new GridView();
            foreach (var c in colunas)
                view.Columns.Add(new GridColumn { Caption = c.Titulo, FieldName = c.Campo, Width = c.Largura, Visible = true, VisibleIndex = view.Columns.Count });
            // Rows are read-only and the group panel is hidden, so the grid only serves to pick a
            // row; the focused row is highlighted so the selection stays visible.
            view.OptionsBehavior.Editable = false;
            view.OptionsView.ShowGroupPanel = false;
            view.Appearance.FocusedRow.BackColor = Color.LightSkyBlue;
            view.Appearance.FocusedRow.Options.UseBackColor = true;
            grade.MainView = view;
            // The view and the control are linked both ways; callers reach the grid through the
            // returned view's GridControl to set DataSource.
            view.GridControl = grade;
            pai.Controls.Add(grade);
            return view;
        }

        /// <summary>
        /// Draws a message whose &lt;b&gt;...&lt;/b&gt; parts are bold, wrapping word by word.
        /// </summary>
        public static void DesenharMensagem(Graphics g, string mensagem, Font fonte, Rectangle area, Color cor)
        {
            // The bold font is derived from the caller's font and disposed at the end; fonte
            // itself stays owned by the caller.
            using (var negrito = new Font(fonte, FontStyle.Bold))
            {
                int x = area.Left, y = area.Top;
                bool emNegrito = false;
                // Tags are swapped for single control characters so each marker stays inside one
                // space-separated word. Carriage returns are dropped, each newline starts a new
                // line, and a null message draws one empty line.
                foreach (var linha in (mensagem ?? "").Replace("<b>", "\u0001").Replace("</b>", "\u0002").Replace("\r", "").Split('\n'))
                {
                    foreach (var parte in linha.Split(' '))
                    {
                        string palavra = parte;
                        // Bold opens only when a word begins with the marker, as in "<b>Total" but
                        // not "x<b>y". A closing tag anywhere in a word ends bold after that word
                        // is drawn, so "10,00</b>." is drawn bold as "10,00.".
                        if (palavra.StartsWith("\u0001")) { emNegrito = true; palavra = palavra.Substring(1); }
                        bool fecha = palavra.Contains("\u0002");
                        palavra = palavra.Replace("\u0002", "").Replace("\u0001", "");
                        var f = emNegrito ? negrito : fonte;
                        int largura = TextRenderer.MeasureText(g, palavra, f, Size.Empty, TextFormatFlags.NoPadding).Width;
                        // One space's width is the difference between measuring "x x" and "xx" in
                        // the current font, so gaps follow the bold and regular widths separately.
                        int espaco = TextRenderer.MeasureText(g, "x x", f, Size.Empty, TextFormatFlags.NoPadding).Width - TextRenderer.MeasureText(g, "xx", f, Size.Empty, TextFormatFlags.NoPadding).Width;
                        // A word moves to the next line when it would pass the right edge, unless
                        // it is the first word on its line. A word wider than the whole area is
                        // therefore drawn past the edge rather than split.
                        if (x + largura > area.Right && x > area.Left) { x = area.Left; y += f.Height + 2; }
                        TextRenderer.DrawText(g, palavra, f, new Point(x, y), cor, TextFormatFlags.NoPadding);
                        x += largura + espaco;
                        if (fecha) emNegrito = false;
                    }
                    // After each source line, x returns to the left edge and y advances by the
                    // regular font height plus 2. A wrap inside a line advances by the current
                    // word's font height instead.
                    x = area.Left; y += fonte.Height + 2;
                }
            }
        }
    }
}
