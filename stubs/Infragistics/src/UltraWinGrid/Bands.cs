// Stand-in for the Infragistics UltraWinGrid band and column model: one band per bound list (child bands from data relations), one column per list property.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class BandsCollection : IEnumerable
    {
        private readonly UltraGrid grid;
        private readonly List<UltraGridBand> bands = new List<UltraGridBand>();

        internal BandsCollection(UltraGrid grid)
        {
            this.grid = grid;
            bands.Add(new UltraGridBand(grid, 0, "", null));
        }

        public int Count { get { return bands.Count; } }

        public UltraGridBand this[int index] { get { return bands[index]; } }

        internal void Reset(List<UltraGridBand> newBands)
        {
            bands.Clear();
            bands.AddRange(newBands);
            if (bands.Count == 0) bands.Add(new UltraGridBand(grid, 0, "", null));
        }

        /// <summary>
        /// New data of the same bands and bound columns (keys and types) keeps the bands with their settings, which
        /// take the new data's accessors; other data replaces them. Returns the bands now in use.
        /// </summary>
        internal List<UltraGridBand> Rebind(List<UltraGridBand> newBands)
        {
            bool same = newBands.Count == bands.Count;
            for (int i = 0; same && i < bands.Count; i++) same = bands[i].Shape() == newBands[i].Shape();
            if (!same) { Reset(newBands); return newBands; }
            for (int i = 0; i < bands.Count; i++) bands[i].TakeData(newBands[i]);
            return new List<UltraGridBand>(bands);
        }

        public IEnumerator GetEnumerator() { return bands.ToArray().GetEnumerator(); }
    }

    public class UltraGridBand
    {
        private readonly UltraGrid grid;
        private bool colHeadersVisible = true;

        internal UltraGridBand(UltraGrid grid, int index, string key, UltraGridBand parentBand)
        {
            this.grid = grid;
            Index = index;
            Key = key;
            ParentBand = parentBand;
            Columns = new ColumnsCollection(this);
            Override = new UltraGridOverride(() => grid.LayoutChanged());
            HeaderVisible = false;
        }

        internal UltraGrid Grid { get { return grid; } }

        /// <summary>For a child band: the relation property of the parent list that yields its rows.</summary>
        internal PropertyDescriptor RelationProperty { get; set; }

        internal UltraGridBand ParentBand { get; private set; }

        public int Index { get; private set; }

        internal void SetIndex(int index) { Index = index; }

        /// <summary>The columns not hidden, in the order they are shown (the exporters write these).</summary>
        internal List<UltraGridColumn> ShownColumns()
        {
            List<UltraGridColumn> columns = new List<UltraGridColumn>();
            foreach (UltraGridColumn c in Columns) if (!c.Hidden) columns.Add(c);
            columns.Sort((a, b) => (a.GridColumn == null ? a.Index : a.GridColumn.DisplayIndex).CompareTo(b.GridColumn == null ? b.Index : b.GridColumn.DisplayIndex));
            return columns;
        }

        /// <summary>The band's key, its parent's key and its bound columns' keys and types.</summary>
        internal string Shape()
        {
            string s = Key + "<" + (ParentBand == null ? "" : ParentBand.Key);
            foreach (UltraGridColumn c in Columns) if (c.Descriptor != null) s += "|" + c.Key + ":" + c.DataType;
            return s;
        }

        internal void TakeData(UltraGridBand from)
        {
            RelationProperty = from.RelationProperty;
            foreach (UltraGridColumn c in from.Columns) Columns.Find(c.Key).Descriptor = c.Descriptor;
        }

        public string Key { get; private set; }

        public ColumnsCollection Columns { get; private set; }

        public UltraGridOverride Override { get; private set; }

        public bool ColHeadersVisible { get { return colHeadersVisible; } set { colHeadersVisible = value; grid.LayoutChanged(); } }

        /// <summary>Band headers are not drawn; the value is kept.</summary>
        public bool HeaderVisible { get; set; }

        public int Indentation { get; set; }

        /// <summary>Adds a new row to this band's list and makes it the active row.</summary>
        public UltraGridRow AddNew()
        {
            return grid.AddNewRow(this);
        }

        public override string ToString() { return Key; }
    }

    public class ColumnsCollection : IEnumerable
    {
        private readonly UltraGridBand band;
        private readonly List<UltraGridColumn> columns = new List<UltraGridColumn>();

        internal ColumnsCollection(UltraGridBand band) { this.band = band; }

        public int Count { get { return columns.Count; } }

        public UltraGridColumn this[int index] { get { return columns[index]; } }

        public UltraGridColumn this[string key]
        {
            get
            {
                UltraGridColumn c = Find(key);
                if (c == null) throw new ArgumentException("No column with the key '" + key + "' in band " + band.Index + ".", "key");
                return c;
            }
        }

        internal UltraGridColumn Find(string key)
        {
            foreach (UltraGridColumn c in columns) if (string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }

        internal void AddBound(UltraGridColumn column)
        {
            column.Index = columns.Count;
            columns.Add(column);
        }

        /// <summary>Inserts an unbound column; its cell values live in the grid rows only.</summary>
        public UltraGridColumn Insert(int index, string key)
        {
            UltraGridColumn c = new UltraGridColumn(band, key, typeof(string), null);
            columns.Insert(Math.Max(0, Math.Min(index, columns.Count)), c);
            for (int i = 0; i < columns.Count; i++) columns[i].Index = i;
            band.Grid.ColumnAdded(c);
            return c;
        }

        public IEnumerator GetEnumerator() { return columns.ToArray().GetEnumerator(); }
    }

    public class ColumnHeader
    {
        private readonly UltraGridColumn column;
        private string caption;

        internal ColumnHeader(UltraGridColumn column) { this.column = column; }

        public string Caption
        {
            get { return caption ?? column.Key; }
            set { caption = value; column.Apply(); }
        }

        public UltraGridColumn Column { get { return column; } }
    }

    public class UltraGridColumn
    {
        private readonly AppearanceSet appearances;
        private bool hidden;
        private int width = -1, maxWidth;
        private string format;
        private DefaultableBoolean cellMultiLine;
        private SortIndicator sortIndicator;
        private ColumnStyle style;
        private IValueList valueList;

        internal UltraGridColumn(UltraGridBand band, string key, Type dataType, PropertyDescriptor descriptor)
        {
            Band = band;
            Key = key;
            Descriptor = descriptor;
            this.dataType = dataType;
            Header = new ColumnHeader(this);
            appearances = new AppearanceSet(() => Band.Grid.InvalidateView());
            TabStop = true;
        }

        /// <summary>Null for an unbound column.</summary>
        internal PropertyDescriptor Descriptor { get; set; }

        /// <summary>The DataGridView column that shows this column, when its band is on screen.</summary>
        internal DataGridViewColumn GridColumn { get; set; }

        internal Appearance PeekCellAppearance { get { return appearances.Peek("CellAppearance"); } }

        public UltraGridBand Band { get; private set; }
        public string Key { get; private set; }
        public int Index { get; internal set; }
        private Type dataType;

        /// <summary>The type of the values; settable for an unbound column.</summary>
        public Type DataType
        {
            get { return dataType; }
            set
            {
                if (Descriptor != null && value != Descriptor.PropertyType) throw new InvalidOperationException("The data type of a bound column cannot be changed.");
                dataType = value;
                if (GridColumn != null) Band.Grid.RebuildGridColumn(this);
            }
        }
        public ColumnHeader Header { get; private set; }

        public bool Hidden { get { return hidden; } set { hidden = value; Apply(); } }

        public int Width
        {
            get { return GridColumn != null ? GridColumn.Width : (width < 0 ? 100 : width); }
            set { width = value; Apply(); }
        }

        public int MaxWidth { get { return maxWidth; } set { maxWidth = value; Apply(); } }

        public string Format { get { return format; } set { format = value; Apply(); } }

        public DefaultableBoolean CellMultiLine { get { return cellMultiLine; } set { cellMultiLine = value; Apply(); } }


        public CellClickAction CellClickAction { get; set; }

        public object DefaultCellValue { get; set; }

        public bool TabStop { get; set; }

        public SortIndicator SortIndicator { get { return sortIndicator; } set { sortIndicator = value; Band.Grid.SortBy(this); } }

        public ColumnStyle Style { get { return style; } set { style = value; Band.Grid.RebuildGridColumn(this); } }

        public IValueList ValueList
        {
            get { return valueList; }
            set
            {
                ValueList old = valueList as ValueList;
                if (old != null) old.ItemsChanged -= OnValueListItemsChanged;
                valueList = value;
                ValueList vl = value as ValueList;
                if (vl != null) vl.ItemsChanged += OnValueListItemsChanged;
                Band.Grid.RebuildGridColumn(this);
            }
        }

        public Appearance CellAppearance { get { return appearances.Get("CellAppearance"); } set { appearances.Set("CellAppearance", value); } }

        private void OnValueListItemsChanged(object sender, EventArgs e) { Band.Grid.RebuildGridColumn(this); }

        internal int StoredWidth { get { return width; } }

        /// <summary>Pushes the column settings to its DataGridView column.</summary>
        internal void Apply()
        {
            DataGridViewColumn gc = GridColumn;
            if (gc == null) return;
            if (gc.Visible == hidden)
            {
                try { gc.Visible = !hidden; }
                catch (InvalidOperationException) { }
            }
            if (width >= 0 && gc.Width != width && gc.AutoSizeMode != DataGridViewAutoSizeColumnMode.Fill) gc.Width = Math.Max(gc.MinimumWidth, maxWidth > 0 ? Math.Min(width, maxWidth) : width);
            if (gc.HeaderText != Header.Caption) gc.HeaderText = Header.Caption;
            gc.DefaultCellStyle.Format = format ?? "";
            gc.DefaultCellStyle.WrapMode = cellMultiLine == DefaultableBoolean.True ? DataGridViewTriState.True : DataGridViewTriState.NotSet;
        }

        public override string ToString() { return Key; }
    }
}
