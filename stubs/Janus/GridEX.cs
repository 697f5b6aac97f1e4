// Stand-in for the commercial grid control (namespace Janus.Windows.GridEX) used by the WordConnect
// forms: a read-only grid over a DataTable, built on the Windows Forms DataGridView.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Janus.Windows.GridEX
{
    public enum InheritableBoolean { Default, True, False }
    public enum FilterMode { None, Automatic }
    public enum FilterEditType { Default, NoEdit, TextBox, Combo }
    public enum SortOrder { Ascending, Descending }
    public enum RowType { Record, EmptyRow }
    public enum TextAlignment { Near, Center, Far }

    /// <summary>
    /// Shows the rows of the DataTable in DataSource through its own sorted DataView. The current row is
    /// the position of that view's CurrencyManager (settable through Row), so it is readable before the
    /// form is shown; the inner DataGridView follows it and a user's click moves it.
    /// </summary>
    public class GridEX : Control, ISupportInitialize
    {
        readonly DataGridView grid = new DataGridView
        {
            Dock = DockStyle.Fill, AutoGenerateColumns = false, ReadOnly = true, AllowUserToAddRows = false,
            AllowUserToDeleteRows = false, MultiSelect = false, RowHeadersVisible = false,
            SelectionMode = DataGridViewSelectionMode.FullRowSelect, BindingContext = new BindingContext(),
        };
        object dataSource;
        string dataMember = "";
        DataView view;
        CurrencyManager manager;
        InheritableBoolean allowEdit, rowHeaders;
        bool columnAutoResize;

        public GridEX()
        {
            RootTable = new GridEXTable(this);
            Size = new Size(200, 150);
            Controls.Add(grid);
            grid.Click += (s, e) => OnClick(e);
            grid.DoubleClick += (s, e) => OnDoubleClick(e);
        }

        public GridEXTable RootTable { get; }

        /// <summary>A DataTable; its rows are shown once RetrieveStructure has built the columns.</summary>
        public object DataSource { get => dataSource; set { dataSource = value; Bind(); } }

        /// <summary>Kept only: the DataTable in DataSource is shown whatever this names.</summary>
        public string DataMember { get => dataMember; set => dataMember = value ?? ""; }

        /// <summary>Index (in the shown, sorted order) of the current row; -1 when there is none. Setting it moves the current row (clamped to the rows there are).</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Row
        {
            get => manager == null || manager.Count == 0 ? -1 : manager.Position;
            set { if (manager != null && manager.Count > 0) manager.Position = value; }
        }

        public bool ColumnAutoResize
        {
            get => columnAutoResize;
            set { columnAutoResize = value; FitColumns(); }
        }

        /// <summary>Only True makes the cells editable.</summary>
        public InheritableBoolean AllowEdit
        {
            get => allowEdit;
            set { allowEdit = value; grid.ReadOnly = value != InheritableBoolean.True; }
        }

        /// <summary>Only True shows row headers.</summary>
        public InheritableBoolean RowHeaders
        {
            get => rowHeaders;
            set { rowHeaders = value; grid.RowHeadersVisible = value == InheritableBoolean.True; }
        }

        public bool AllowColumnDrag { get => grid.AllowUserToOrderColumns; set => grid.AllowUserToOrderColumns = value; }
        public bool AllowCardSizing { get; set; }
        public FilterMode FilterMode { get; set; }
        public bool GroupByBoxVisible { get; set; }

        void Bind()
        {
            var old = view;
            view = dataSource is DataTable table ? new DataView(table) : null;
            grid.DataSource = view;
            old?.Dispose();
            manager = view == null ? null : (CurrencyManager)grid.BindingContext[view];
            if (view != null) view.ListChanged += (s, e) => FitColumns();
            ClearStructure();
        }

        /// <summary>Builds one text column per column of the bound table.</summary>
        public void RetrieveStructure()
        {
            ClearStructure();
            if (view == null) return;
            foreach (DataColumn c in view.Table.Columns)
            {
                var column = new DataGridViewTextBoxColumn { Name = c.ColumnName, DataPropertyName = c.ColumnName, HeaderText = c.ColumnName };
                grid.Columns.Add(column);
                RootTable.Columns.Add(new GridEXColumn(this, c.ColumnName, column));
            }
            FitColumns();
        }

        // Mono's DataGridView refits Fill columns only when their AutoSizeMode changes (and loses the fit when
        // rows change), so this resets it and is called again after each change.
        internal void FitColumns()
        {
            foreach (DataGridViewColumn c in grid.Columns) c.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet;
            if (columnAutoResize)
                foreach (DataGridViewColumn c in grid.Columns) c.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
        }

        void ClearStructure()
        {
            grid.Columns.Clear();
            RootTable.Columns.Clear();
            RootTable.SortKeys.Clear();
        }

        internal void ApplySort(IEnumerable<GridEXSortKey> keys)
        {
            if (view != null)
                view.Sort = string.Join(", ", keys.Select(k => "[" + k.Column.Key + "]" + (k.SortOrder == SortOrder.Descending ? " DESC" : " ASC")));
        }

        /// <summary>The current row; a row of RowType.EmptyRow when there is none.</summary>
        public GridEXRow GetRow() => new GridEXRow(Row >= 0 ? view[Row] : null);

        /// <summary>The value in column <paramref name="column"/> of the current row.</summary>
        public object GetValue(int column) => GetRow().Cells[column].Value;

        public void MoveFirst() => Row = 0;

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class GridEXTable
    {
        internal GridEXTable(GridEX grid) { SortKeys = new GridEXSortKeyCollection(grid); }

        public GridEXColumnCollection Columns { get; } = new GridEXColumnCollection();
        public GridEXSortKeyCollection SortKeys { get; }
    }

    public class GridEXColumn
    {
        readonly GridEX grid;
        readonly DataGridViewColumn column;

        internal GridEXColumn(GridEX grid, string key, DataGridViewColumn column) { this.grid = grid; Key = key; this.column = column; }

        /// <summary>The name of the table column shown.</summary>
        public string Key { get; }
        public string Caption { get => column.HeaderText; set => column.HeaderText = value; }
        public bool Visible { get => column.Visible; set { column.Visible = value; grid.FitColumns(); } }
        public FilterEditType FilterEditType { get; set; }
    }

    public class GridEXColumnCollection : Collection<GridEXColumn>
    {
        /// <summary>The column with this key (case-insensitive), or null.</summary>
        public GridEXColumn this[string key] => this.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
    }

    public class GridEXSortKey
    {
        public GridEXSortKey(GridEXColumn column, SortOrder sortOrder) { Column = column; SortOrder = sortOrder; }

        public GridEXColumn Column { get; }
        public SortOrder SortOrder { get; }
    }

    /// <summary>The rows are sorted by these keys, the first one first.</summary>
    public class GridEXSortKeyCollection : Collection<GridEXSortKey>
    {
        readonly GridEX grid;

        internal GridEXSortKeyCollection(GridEX grid) { this.grid = grid; }

        protected override void InsertItem(int index, GridEXSortKey item) { base.InsertItem(index, item); grid.ApplySort(this); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); grid.ApplySort(this); }
        protected override void ClearItems() { base.ClearItems(); grid.ApplySort(this); }
    }

    public class GridEXRow
    {
        internal GridEXRow(DataRowView row)
        {
            RowType = row == null ? RowType.EmptyRow : RowType.Record;
            Cells = new GridEXCellCollection(row);
        }

        public RowType RowType { get; }
        public GridEXCellCollection Cells { get; }
    }

    /// <summary>The cells of a row, by column index or name; reading one of an EmptyRow throws.</summary>
    public class GridEXCellCollection
    {
        readonly DataRowView row;

        internal GridEXCellCollection(DataRowView row) { this.row = row; }

        public GridEXCell this[int index] => new GridEXCell(Check()[index]);
        public GridEXCell this[string name] => new GridEXCell(Check()[name]);

        DataRowView Check() => row ?? throw new InvalidOperationException("There is no current row.");
    }

    public class GridEXCell
    {
        internal GridEXCell(object value) { Value = value; }

        /// <summary>The value read from the row (DBNull.Value for a null field).</summary>
        public object Value { get; }
    }
}
