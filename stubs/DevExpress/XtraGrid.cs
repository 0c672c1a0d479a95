// Stand-in for DevExpress.XtraGrid (GridControl, GridView, GridColumn): a grid that shows its DataSource through the view's columns, on DataGridView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
    }

    /// <summary>A column bound to the DataSource member named FieldName.</summary>
    public class GridColumn : Component
    {
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public string Caption { get; set; }
        public RepositoryItem ColumnEdit { get; set; }
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public string FieldName { get; set; } = "";
        public FormatInfo GroupFormat { get; } = new FormatInfo();
        public string Name { get; set; }
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        /// <summary>
        /// Visible and VisibleIndex are independent here: visible columns are ordered by
        /// VisibleIndex, so one left at -1 comes first, while in DevExpress a VisibleIndex of -1
        /// hides the column.
        /// </summary>
        public bool Visible { get; set; }
        public int VisibleIndex { get; set; } = -1;
        public int Width { get; set; } = 75;
    }

    public class GridColumnCollection : List<GridColumn>
    {
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportInitialize
    {
        public string Name { get; set; }
        public virtual void BeginInit() { }
        public virtual void EndInit() { }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsBehavior { public bool Editable { get; set; } = true; public bool ReadOnly { get; set; } }
    /// <summary>
    /// This stub never reads the navigation and view options, so no group panel is shown, unlike
    /// DevExpress, where ShowGroupPanel set to true displays one.
    /// </summary>
    public class GridOptionsNavigation { public bool EnterMoveNextColumn { get; set; } }
    public class GridOptionsView { public bool ShowGroupPanel { get; set; } = true; }

    public class GridViewAppearances
    {
        public AppearanceObject FocusedCell { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject Row { get; } = new AppearanceObject();
        public AppearanceObject SelectedRow { get; } = new AppearanceObject();
    }

    /// <summary>The table layout of a GridControl: its columns, options and row events.</summary>
    public class GridView : BaseView
    {
        GridControl gridControl;

        public GridViewAppearances Appearance { get; } = new GridViewAppearances();
        /// <summary>
        /// Changes to this list after binding show only when Reconstruir runs again (on setting
        /// MainView, GridControl or DataSource, or on EndInit), while DevExpress updates the grid
        /// at once.
        /// </summary>
        public GridColumnCollection Columns { get; } = new GridColumnCollection();
        public GridOptionsBehavior OptionsBehavior { get; } = new GridOptionsBehavior();
        public GridOptionsNavigation OptionsNavigation { get; } = new GridOptionsNavigation();
        public GridOptionsView OptionsView { get; } = new GridOptionsView();

        public GridControl GridControl
        {
            get => gridControl;
            set { gridControl = value; gridControl?.Reconstruir(); }
        }

        public event KeyEventHandler KeyDown;
        public event EventHandler DoubleClick;

        internal void RaiseKeyDown(KeyEventArgs e) => KeyDown?.Invoke(this, e);
        internal void RaiseDoubleClick(EventArgs e) => DoubleClick?.Invoke(this, e);

        /// <summary>The DataSource object of the row that has the focus, or null.</summary>
        public object GetFocusedRow() => gridControl?.LinhaFocada();

        public override void EndInit() { gridControl?.Reconstruir(); }
    }
}

namespace DevExpress.XtraGrid
{
    /// <summary>Shows DataSource (a list, DataTable or DataSet) in the columns of MainView.</summary>
    public class GridControl : Control, ISupportInitialize
    {
        readonly DataGridView tabela;
        object dataSource;
        BaseView mainView;
        bool iniciando;

        public GridControl()
        {
            tabela = new DataGridView
            {
                Dock = DockStyle.Fill,
                AutoGenerateColumns = false,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                RowHeadersVisible = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                MultiSelect = false,
                BackgroundColor = SystemColors.Window,
            };
            tabela.KeyDown += (s, e) => (mainView as GridView)?.RaiseKeyDown(e);
            tabela.CellDoubleClick += (s, e) => { if (e.RowIndex >= 0) (mainView as GridView)?.RaiseDoubleClick(e); };
            tabela.CellFormatting += FormatarCelula;
            Controls.Add(tabela);
            // This is a bare Control that is never added to the grid, unlike DevExpress's built-in
            // record navigator.
            EmbeddedNavigator = new Control();
        }

        public Control EmbeddedNavigator { get; }
        public List<RepositoryItem> RepositoryItems { get; } = new List<RepositoryItem>();
        public List<BaseView> ViewCollection { get; } = new List<BaseView>();

        public BaseView MainView
        {
            get => mainView;
            set { mainView = value; Reconstruir(); }
        }

        public object DataSource
        {
            get => dataSource;
            set { dataSource = value; Reconstruir(); }
        }

        public new bool Focus() => tabela.Focus();

        internal object LinhaFocada()
        {
            var linha = tabela.CurrentRow;
            return linha == null || linha.Index < 0 ? null : linha.DataBoundItem;
        }

        internal void Reconstruir()
        {
            if (iniciando) return;
            var view = mainView as GridView;
            tabela.DataSource = null;
            tabela.Columns.Clear();
            if (view != null)
            {
                tabela.ReadOnly = !view.OptionsBehavior.Editable || view.OptionsBehavior.ReadOnly;
                foreach (var col in view.Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex))
                {
                    var coluna = new DataGridViewTextBoxColumn
                    {
                        Name = col.Name ?? col.FieldName,
                        DataPropertyName = col.FieldName,
                        HeaderText = col.Caption ?? col.FieldName,
                        Width = col.Width,
                        ReadOnly = col.OptionsColumn.ReadOnly || !col.OptionsColumn.AllowEdit,
                        Tag = col,
                    };
                    // Only Far is mapped here. Other HAlignment values keep the DataGridView
                    // default, while DevExpress honours them.
                    if (col.AppearanceCell.Options.UseTextOptions && col.AppearanceCell.TextOptions.HAlignment == HorzAlignment.Far)
                        coluna.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    tabela.Columns.Add(coluna);
                }
                AplicarAparencia(view);
            }
            tabela.DataSource = dataSource;
        }

        void AplicarAparencia(GridView view)
        {
            var a = view.Appearance;
            if (a.Row.HasFont)
            {
                tabela.DefaultCellStyle.Font = a.Row.Font;
                tabela.RowTemplate.Height = Math.Max(tabela.RowTemplate.Height, a.Row.Font.Height + 9);
            }
            if (a.HeaderPanel.HasFont) tabela.ColumnHeadersDefaultCellStyle.Font = a.HeaderPanel.Font;
            var foco = a.FocusedRow.HasBackColor ? a.FocusedRow : a.FocusedCell;
            // Selected text is always black here, and the appearance's ForeColor is ignored.
            if (foco.HasBackColor) { tabela.DefaultCellStyle.SelectionBackColor = foco.BackColor; tabela.DefaultCellStyle.SelectionForeColor = Color.Black; }
        }

        void FormatarCelula(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.ColumnIndex < 0 || !(tabela.Columns[e.ColumnIndex].Tag is GridColumn col) || e.Value == null) return;
            var formato = col.DisplayFormat.FormatType != FormatType.None ? col.DisplayFormat
                        : (col.ColumnEdit as RepositoryItemTextEdit)?.DisplayFormat;
            if (formato != null && formato.FormatType != FormatType.None)
            {
                e.Value = formato.Format(e.Value);
                e.FormattingApplied = true;
            }
        }

        public void BeginInit() { iniciando = true; }
        public void EndInit() { iniciando = false; Reconstruir(); }
    }
}
