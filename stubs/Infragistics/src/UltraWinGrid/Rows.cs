// Stand-in for the Infragistics UltraWinGrid row and cell model: each row wraps one item of the bound list, each cell reads and writes that item's property.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class RowsCollection : IEnumerable
    {
        private readonly UltraGrid grid;

        internal RowsCollection(UltraGrid grid) { this.grid = grid; }

        public UltraGridBand Band { get { return grid.DisplayLayout.Bands[0]; } }

        public int Count { get { return grid.TopRowCount; } }

        public UltraGridRow this[int index]
        {
            get
            {
                if (index < 0 || index >= Count) throw new ArgumentOutOfRangeException("index");
                return grid.TopRow(index);
            }
        }

        /// <summary>Shows the rows again; FireInitializeRow raises InitializeRow for each, ReloadData reads the list anew.</summary>
        public void Refresh(RefreshRow action, bool recursive)
        {
            grid.RefreshRows(action);
        }

        public IEnumerator GetEnumerator()
        {
            List<UltraGridRow> rows = new List<UltraGridRow>();
            for (int i = 0; i < Count; i++) rows.Add(grid.TopRow(i));
            return rows.GetEnumerator();
        }
    }

    public class UltraGridRow
    {
        private readonly UltraGrid grid;
        private CellsCollection cells;
        private int height = -1;
        private bool hidden;
        internal readonly Dictionary<UltraGridColumn, object> UnboundValues = new Dictionary<UltraGridColumn, object>();

        internal UltraGridRow(UltraGrid grid, UltraGridBand band, object key, object item)
        {
            this.grid = grid;
            Band = band;
            Key = key;
            Item = item;
        }

        /// <summary>What identifies the row across list changes (the DataRow for ADO.NET data); null for the empty add row.</summary>
        internal object Key { get; private set; }

        /// <summary>The item of the bound list (a DataRowView for ADO.NET data); null for the empty add row.</summary>
        internal object Item { get; set; }

        internal object ListObject { get { return Item; } }

        /// <summary>Position of the item in the bound list at the last read.</summary>
        internal int ListIndex { get; set; }

        /// <summary>BeginEdit was called on the item and EndEdit is still due.</summary>
        internal bool Editing { get; set; }

        /// <summary>The row has values that were not yet handed on with AfterRowUpdate.</summary>
        internal bool Dirty { get; set; }

        internal bool Initialized { get; set; }

        internal UltraGrid Grid { get { return grid; } }

        public UltraGridBand Band { get; private set; }

        public int Index { get { return grid.IndexOfRow(this); } }

        public CellsCollection Cells { get { return cells ?? (cells = new CellsCollection(this)); } }

        /// <summary>True for a row that is being added and is not yet part of the data.</summary>
        public bool IsAddRow
        {
            get
            {
                if (Key == null) return true;
                DataRowView drv = Item as DataRowView;
                return drv != null && drv.IsNew;
            }
        }

        /// <summary>The grid has no filter row.</summary>
        public bool IsFilterRow { get { return false; } }

        public int Height
        {
            get
            {
                DataGridViewRow vr = grid.ViewRow(this);
                if (vr != null) return vr.Height;
                return height > 0 ? height : grid.DefaultRowHeight;
            }
            set
            {
                height = value;
                grid.ApplyRow(this);
            }
        }

        internal int StoredHeight { get { return height; } }

        public bool Hidden { get { return hidden; } set { hidden = value; grid.ApplyRow(this); } }

        public bool Selected
        {
            get { DataGridViewRow vr = grid.ViewRow(this); return vr != null && vr.Selected; }
            set { grid.SelectRow(this, value); }
        }

        public bool Activated
        {
            get { return grid.ActiveRow == this; }
            set { if (value) Activate(); }
        }

        public bool Activate() { return grid.ActivateRow(this, null); }

        /// <summary>Commits pending changes of the row to its list item and raises AfterRowUpdate.</summary>
        public bool Update() { return grid.UpdateRow(this); }

        /// <summary>Drops the pending changes of the row (a row being added is removed).</summary>
        public void CancelUpdate() { grid.CancelRow(this); }

        public override string ToString()
        {
            return Item == null ? "" : Item.ToString();
        }
    }

    public class CellsCollection : IEnumerable
    {
        private readonly UltraGridRow row;
        private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();

        internal CellsCollection(UltraGridRow row) { this.row = row; }

        public int Count { get { return row.Band.Columns.Count; } }

        public UltraGridCell this[int index] { get { return this[row.Band.Columns[index]]; } }

        public UltraGridCell this[string key] { get { return this[row.Band.Columns[key]]; } }

        public UltraGridCell this[UltraGridColumn column]
        {
            get
            {
                UltraGridCell c;
                if (!cells.TryGetValue(column, out c)) { c = new UltraGridCell(row, column); cells[column] = c; }
                return c;
            }
        }

        internal UltraGridCell Peek(UltraGridColumn column)
        {
            UltraGridCell c;
            return cells.TryGetValue(column, out c) ? c : null;
        }

        internal IEnumerable<UltraGridCell> Existing { get { return new List<UltraGridCell>(cells.Values); } }

        public IEnumerator GetEnumerator()
        {
            List<UltraGridCell> list = new List<UltraGridCell>();
            foreach (UltraGridColumn c in row.Band.Columns) list.Add(this[c]);
            return list.GetEnumerator();
        }
    }

    public class UltraGridCell
    {
        private readonly AppearanceSet appearances;
        private Activation activation;
        private IValueList valueList;
        private ColumnStyle style;
        private System.ComponentModel.Component editorComponent;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
        {
            Row = row;
            Column = column;
            appearances = new AppearanceSet(() => row.Grid.InvalidateView());
            TabStop = DefaultableBoolean.Default;
        }

        public UltraGridRow Row { get; private set; }

        public UltraGridColumn Column { get; private set; }

        internal Appearance Peek(string name) { return appearances.Peek(name); }

        /// <summary>The value of the cell (DBNull.Value for an empty database field).</summary>
        public object Value
        {
            get { return Row.Grid.GetCellValue(this); }
            set { SetValue(value, true); }
        }

        /// <summary>The value as the grid shows it.</summary>
        public string Text { get { return Row.Grid.GetCellText(this); } }

        public bool SetValue(object value, bool storeInUndo)
        {
            return Row.Grid.SetCellValue(this, value);
        }

        public Activation Activation { get { return activation; } set { activation = value; Row.Grid.InvalidateView(); } }

        public bool Selected
        {
            get { DataGridViewCell vc = Row.Grid.ViewCell(this); return vc != null && vc.Selected; }
            set { DataGridViewCell vc = Row.Grid.ViewCell(this); if (vc != null) vc.Selected = value; }
        }

        public bool Activated
        {
            get { return Row.Grid.ActiveCell == this; }
            set { if (value) Activate(); }
        }

        public bool Activate() { return Row.Grid.ActivateRow(Row, Column); }

        public Appearance Appearance { get { return appearances.Get("Appearance"); } set { appearances.Set("Appearance", value); } }

        public Appearance ActiveAppearance { get { return appearances.Get("ActiveAppearance"); } set { appearances.Set("ActiveAppearance", value); } }

        public Appearance SelectedAppearance { get { return appearances.Get("SelectedAppearance"); } set { appearances.Set("SelectedAppearance", value); } }

        public CellDisplayStyle CellDisplayStyle { get; set; }

        public DefaultableBoolean TabStop { get; set; }

        /// <summary>A drop-down of values for this cell only.</summary>
        public ValueList ValueList
        {
            get { return valueList as ValueList; }
            set { valueList = value; Row.Grid.ApplyCellKind(this); }
        }

        internal IValueList EffectiveValueList { get { return valueList ?? Column.ValueList; } }

        /// <summary>EditButton shows a button that raises the grid's ClickCellButton.</summary>
        public ColumnStyle Style
        {
            get { return style; }
            set { style = value; Row.Grid.ApplyCellKind(this); }
        }

        internal ColumnStyle EffectiveStyle { get { return style != ColumnStyle.Default ? style : Column.Style; } }

        /// <summary>The editor used while the cell is edited (a password text editor masks the text).</summary>
        public System.ComponentModel.Component EditorComponent
        {
            get { return editorComponent; }
            set { editorComponent = value; Row.Grid.InvalidateView(); }
        }

        public override string ToString() { return Text; }
    }

    public class Selected
    {
        internal Selected(UltraGrid grid)
        {
            Rows = new SelectedRowsCollection(grid);
            Cells = new SelectedCellsCollection(grid);
        }

        public SelectedRowsCollection Rows { get; private set; }

        public SelectedCellsCollection Cells { get; private set; }
    }

    public class SelectedRowsCollection : IEnumerable
    {
        private readonly UltraGrid grid;

        internal SelectedRowsCollection(UltraGrid grid) { this.grid = grid; }

        public int Count { get { return grid.SelectedRowList().Count; } }

        public UltraGridRow this[int index] { get { return grid.SelectedRowList()[index]; } }

        public IEnumerator GetEnumerator() { return grid.SelectedRowList().GetEnumerator(); }
    }

    public class SelectedCellsCollection : IEnumerable
    {
        private readonly UltraGrid grid;

        internal SelectedCellsCollection(UltraGrid grid) { this.grid = grid; }

        public int Count { get { return grid.SelectedCellList().Count; } }

        public UltraGridCell this[int index] { get { return grid.SelectedCellList()[index]; } }

        public void Clear() { grid.ClearSelection(); }

        public IEnumerator GetEnumerator() { return grid.SelectedCellList().GetEnumerator(); }
    }
}
