// Stand-in for MetroFramework.Controls (MetroButton, MetroGrid): flat Metro-style controls on System.Windows.Forms.
using System.Drawing;
using System.Windows.Forms;

namespace MetroFramework
{
    /// <summary>The Metro accent colours the controls draw with.</summary>
    internal static class MetroCores
    {
        public static readonly Color Destaque = Color.FromArgb(0, 174, 219);
        public static readonly Color Borda = Color.FromArgb(204, 204, 204);
    }
}

namespace MetroFramework.Controls
{
    /// <summary>A flat button; Highlight draws it with the accent border, UseSelectable lets it take the focus.</summary>
    public class MetroButton : Button
    {
        bool highlight, useSelectable = true;

        public MetroButton()
        {
            FlatStyle = FlatStyle.Flat;
            BackColor = Color.FromArgb(238, 238, 238);
            ForeColor = Color.FromArgb(17, 17, 17);
            UseVisualStyleBackColor = false;
            Aplicar();
        }

        public bool Highlight { get => highlight; set { highlight = value; Aplicar(); } }

        public bool UseSelectable
        {
            get => useSelectable;
            set { useSelectable = value; SetStyle(ControlStyles.Selectable, value); TabStop = value; }
        }

        void Aplicar()
        {
            FlatAppearance.BorderColor = highlight ? MetroCores.Destaque : MetroCores.Borda;
            FlatAppearance.BorderSize = highlight ? 2 : 1;
            FlatAppearance.MouseOverBackColor = Color.FromArgb(204, 204, 204);
        }
    }

    /// <summary>A DataGridView with the Metro look: no borders, accent-coloured selection.</summary>
    public class MetroGrid : DataGridView
    {
        public MetroGrid()
        {
            BorderStyle = BorderStyle.None;
            BackgroundColor = Color.White;
            CellBorderStyle = DataGridViewCellBorderStyle.None;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            DefaultCellStyle.SelectionBackColor = MetroCores.Destaque;
            DefaultCellStyle.SelectionForeColor = Color.White;
        }

        /// <summary>Rows are as tall as the cell font needs, so a large font is not cut away.</summary>
        protected override void OnDefaultCellStyleChanged(System.EventArgs e)
        {
            base.OnDefaultCellStyleChanged(e);
            RowTemplate.Height = System.Math.Max(RowTemplate.Height, (DefaultCellStyle.Font ?? Font).Height + 9);
        }
    }
}
