// Stand-in for the Infragistics UltraWinGrid drawing of one band: a DataGridView in virtual mode that shows the band's rows, in display order, with the add row.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Mono's DataGridView moves the selection to the cell under a right click after the MouseDown handlers ran;
    /// the grid leaves the selection to those handlers (which select the row a context menu acts on).
    /// </summary>
    internal sealed class RightClickView : DataGridView
    {
        internal MouseEventHandler RightDown;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && RightDown != null) RightDown(this, e);
            else base.OnMouseDown(e);
        }
    }

    internal class BandView
    {
        private const int ButtonWidth = 18;
        private readonly UltraGrid grid;
        private readonly Dictionary<object, UltraGridRow> rowsByKey = new Dictionary<object, UltraGridRow>();
        private readonly List<UltraGridRow> display = new List<UltraGridRow>();
        private IList list;
        private UltraGridRow template;
        private UltraGridColumn sortColumn;
        private bool sortDescending;
        private UltraGridRow lastActiveRow;
        private bool rebuilding;

        internal BandView(UltraGrid grid, UltraGridBand band)
        {
            this.grid = grid;
            Band = band;
            View = new RightClickView();
            grid.Forward(View);
            View.VirtualMode = true;
            View.ReadOnly = true;
            View.EditMode = DataGridViewEditMode.EditProgrammatically;
            View.AllowUserToAddRows = false;
            View.AllowUserToDeleteRows = false;
            View.AllowUserToOrderColumns = true;
            View.AllowUserToResizeRows = true;
            View.AutoGenerateColumns = false;
            View.StandardTab = false;
            View.RowHeadersWidth = 24;
            View.BackgroundColor = SystemColors.Window;
            View.TabStop = true;
            View.CellValueNeeded += OnCellValueNeeded;
            View.CellFormatting += OnCellFormatting;
            View.CellPainting += OnCellPainting;
            View.CellMouseClick += OnCellMouseClick;
            View.CellDoubleClick += OnCellDoubleClick;
            View.CellEnter += OnCellEnter;
            View.CurrentCellChanged += OnCurrentCellChanged;
            View.ColumnHeaderMouseClick += OnColumnHeaderMouseClick;
            View.ColumnWidthChanged += OnColumnPositionChanged;
            View.ColumnDisplayIndexChanged += OnColumnPositionChanged;
            View.KeyDown += OnKeyDown;
            View.KeyPress += OnKeyPress;
            View.Scroll += (s, e) => grid.Editor.Follow(this);
            View.DataError += (s, e) => { e.ThrowException = false; };
        }

        internal UltraGridBand Band { get; private set; }

        internal DataGridView View { get; private set; }

        internal IList List { get { return list; } }

        internal List<UltraGridRow> Display { get { return display; } }

        /// <summary>The add row: shown at the top or bottom when the band allows adding rows.</summary>
        internal bool AddRowShown
        {
            get
            {
                AllowAddNew a = grid.Effective(Band, o => o.AllowAddNew);
                IBindingList bl = list as IBindingList;
                return list != null && a != AllowAddNew.Default && a != AllowAddNew.No && (bl == null || bl.AllowNew);
            }
        }

        internal bool AddRowOnTop
        {
            get
            {
                AllowAddNew a = grid.Effective(Band, o => o.AllowAddNew);
                return a == AllowAddNew.FixedAddRowOnTop || a == AllowAddNew.FixedAddRowOnTopWithButton || a == AllowAddNew.TemplateOnTop;
            }
        }

        private int Offset { get { return AddRowShown && AddRowOnTop ? 1 : 0; } }

        internal UltraGridRow Template { get { return template ?? (template = new UltraGridRow(grid, Band, null, null)); } }

        // ---- binding -------------------------------------------------------------------------

        internal void SetList(IList newList, bool initialize)
        {
            IBindingList old = list as IBindingList;
            if (old != null) old.ListChanged -= OnListChanged;
            list = newList;
            IBindingList bl = list as IBindingList;
            if (bl != null) bl.ListChanged += OnListChanged;
            template = null;
            lastActiveRow = null;
            Rebuild(initialize);
        }

        internal void Detach()
        {
            IBindingList old = list as IBindingList;
            if (old != null) old.ListChanged -= OnListChanged;
            list = null;
        }

        /// <summary>Makes one DataGridView column per band column.</summary>
        internal void BuildColumns()
        {
            View.Columns.Clear();
            foreach (UltraGridColumn c in Band.Columns) AddGridColumn(c, View.Columns.Count);
        }

        internal void AddGridColumn(UltraGridColumn c, int index)
        {
            DataGridViewColumn gc;
            Type t = Nullable.GetUnderlyingType(c.DataType) ?? c.DataType;
            if (c.Style == ColumnStyle.Image || typeof(Image).IsAssignableFrom(t) || t == typeof(byte[]))
                gc = new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom, ValuesAreIcons = false };
            else if ((t == typeof(bool) || c.Style == ColumnStyle.CheckBox) && c.ValueList == null)
                gc = new DataGridViewCheckBoxColumn { ThreeState = false };
            else
                gc = new DataGridViewTextBoxColumn();
            gc.Name = c.Key;
            gc.HeaderText = c.Header.Caption;
            gc.Tag = c;
            gc.SortMode = DataGridViewColumnSortMode.Programmatic;
            gc.ValueType = t == typeof(byte[]) ? typeof(Image) : t;
            View.Columns.Insert(Math.Min(index, View.Columns.Count), gc);
            c.GridColumn = gc;
            c.Apply();
        }

        internal void RebuildGridColumn(UltraGridColumn c)
        {
            if (c.GridColumn == null || c.GridColumn.DataGridView != View) return;
            int index = c.GridColumn.Index;
            int width = c.GridColumn.Width;
            View.Columns.RemoveAt(index);
            AddGridColumn(c, index);
            if (c.StoredWidth < 0) c.GridColumn.Width = width;
        }

        private static object KeyOf(object item)
        {
            DataRowView drv = item as DataRowView;
            return drv != null ? (object)drv.Row : item;
        }

        internal UltraGridRow RowFor(object item)
        {
            object key = KeyOf(item);
            UltraGridRow r;
            if (!rowsByKey.TryGetValue(key, out r))
            {
                r = new UltraGridRow(grid, Band, key, item);
                rowsByKey[key] = r;
            }
            else
            {
                // A row being added keeps the DataRowView that AddNew gave until it is ended.
                DataRowView adding = r.Item as DataRowView;
                if (adding == null || !adding.IsNew || adding == item) r.Item = item;
            }
            return r;
        }

        /// <summary>Reads the list again into display order, then sizes the DataGridView to it.</summary>
        internal void Rebuild(bool initialize)
        {
            grid.Editor.Commit();
            // The row last activated, not the one now at the current cell's index: showing the add row on top shifts the rows.
            UltraGridRow current = lastActiveRow ?? ActiveRow;
            int currentColumn = View.CurrentCell != null ? View.CurrentCell.ColumnIndex : -1;
            display.Clear();
            HashSet<object> seen = new HashSet<object>();
            if (list != null)
            {
                for (int i = 0; i < list.Count; i++)
                {
                    UltraGridRow r = RowFor(list[i]);
                    r.ListIndex = i;
                    display.Add(r);
                    seen.Add(r.Key);
                }
            }
            List<object> gone = new List<object>();
            foreach (object k in rowsByKey.Keys) if (!seen.Contains(k)) gone.Add(k);
            foreach (object k in gone) rowsByKey.Remove(k);
            SortDisplay();
            int count = display.Count + (AddRowShown ? 1 : 0);
            rebuilding = true;
            try
            {
                if (View.RowCount != count)
                {
                    if (count == 0) View.Rows.Clear();
                    else View.RowCount = count;
                }
            }
            catch (InvalidOperationException) { }
            finally { rebuilding = false; }
            ApplyRows();
            View.Invalidate();
            if (initialize) InitializeNewRows();
            if (current != null && current.Key != null && display.Contains(current)) Activate(current, currentColumn >= 0 && currentColumn < View.Columns.Count ? View.Columns[currentColumn].Tag as UltraGridColumn : null);
            else if (ActiveRow != null && ActiveRow.Key == null && (current == null || current.Key != null))
            {
                // Only the user or AddNew enters the add row: the first data row becomes active, or none.
                if (display.Count > 0) Activate(display[0], null);
                else try { View.CurrentCell = null; } catch (InvalidOperationException) { }
            }
            SyncActiveRow();
        }

        /// <summary>Takes the row under the current cell as the active row when the rows moved under it.</summary>
        internal void SyncActiveRow()
        {
            if (lastActiveRow == null || lastActiveRow.Key == null || !display.Contains(lastActiveRow)) lastActiveRow = ActiveRow;
        }

        private void SortDisplay()
        {
            if (sortColumn == null || sortColumn.Band != Band) return;
            UltraGridColumn col = sortColumn;
            Comparison<UltraGridRow> cmp = (a, b) =>
            {
                object x = grid.GetCellValue(a.Cells[col]), y = grid.GetCellValue(b.Cells[col]);
                int r;
                bool xn = x == null || x == DBNull.Value, yn = y == null || y == DBNull.Value;
                if (xn || yn) r = xn == yn ? 0 : (xn ? -1 : 1);
                else if (x is IComparable && x.GetType() == y.GetType()) r = ((IComparable)x).CompareTo(y);
                else r = string.Compare(Convert.ToString(x, CultureInfo.CurrentCulture), Convert.ToString(y, CultureInfo.CurrentCulture), StringComparison.CurrentCulture);
                if (r == 0) r = a.ListIndex.CompareTo(b.ListIndex);
                return sortDescending ? -r : r;
            };
            display.Sort(cmp);
        }

        internal void SortBy(UltraGridColumn column, bool descending)
        {
            sortColumn = column;
            sortDescending = descending;
            foreach (DataGridViewColumn gc in View.Columns) gc.HeaderCell.SortGlyphDirection = SortOrder.None;
            if (column != null && column.GridColumn != null) column.GridColumn.HeaderCell.SortGlyphDirection = descending ? SortOrder.Descending : SortOrder.Ascending;
            Rebuild(false);
        }

        internal void InitializeNewRows()
        {
            foreach (UltraGridRow r in display.ToArray())
                if (!r.Initialized) grid.RaiseInitializeRow(r, false);
            // The template add row is initialised too: handlers set the defaults of new rows there.
            if (AddRowShown && !Template.Initialized) grid.RaiseInitializeRow(Template, false);
        }

        /// <summary>Applies the stored heights and hidden flags to the DataGridView rows.</summary>
        internal void ApplyRows()
        {
            for (int i = 0; i < display.Count; i++) ApplyRow(display[i], i + Offset);
        }

        internal void ApplyRow(UltraGridRow r)
        {
            int vi = ViewIndexOf(r);
            if (vi >= 0) ApplyRow(r, vi);
        }

        private void ApplyRow(UltraGridRow r, int vi)
        {
            if (vi < 0 || vi >= View.Rows.Count) return;
            if (r.StoredHeight <= 0 && !r.Hidden && View.Rows.SharedRow(vi).Visible) return;
            DataGridViewRow vr = View.Rows[vi];
            // A row is never made lower than its text needs.
            if (r.StoredHeight > 0 && vr.Height != r.StoredHeight) vr.Height = Math.Max(Math.Max(vr.MinimumHeight, View.Font.Height + 4), r.StoredHeight);
            if (vr.Visible == r.Hidden)
            {
                if (r.Hidden && View.CurrentCell != null && View.CurrentCell.RowIndex == vi)
                {
                    try { View.CurrentCell = null; } catch (InvalidOperationException) { }
                }
                try { vr.Visible = !r.Hidden; } catch (InvalidOperationException) { }
            }
        }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged)
            {
                if (e.NewIndex >= 0 && e.NewIndex < list.Count)
                {
                    UltraGridRow r = RowFor(list[e.NewIndex]);
                    int vi = ViewIndexOf(r);
                    if (vi >= 0 && vi < View.Rows.Count) View.InvalidateRow(vi);
                    if (r.Initialized) grid.RaiseInitializeRow(r, true);
                }
                return;
            }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorChanged || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted)
                return;
            Rebuild(true);
        }

        // ---- index mapping -------------------------------------------------------------------

        internal UltraGridRow RowAtViewIndex(int vi)
        {
            if (vi < 0) return null;
            if (AddRowShown)
            {
                if (AddRowOnTop) { if (vi == 0) return Template; vi--; }
                else if (vi == display.Count) return Template;
            }
            return vi < display.Count ? display[vi] : null;
        }

        internal int ViewIndexOf(UltraGridRow r)
        {
            if (r == null) return -1;
            if (r.Key == null) return AddRowShown ? (AddRowOnTop ? 0 : display.Count) : -1;
            int i = display.IndexOf(r);
            return i < 0 ? -1 : i + Offset;
        }

        internal UltraGridColumn ColumnAt(int columnIndex)
        {
            if (columnIndex < 0 || columnIndex >= View.Columns.Count) return null;
            return View.Columns[columnIndex].Tag as UltraGridColumn;
        }

        internal UltraGridRow ActiveRow
        {
            get { return View.CurrentCell == null ? null : RowAtViewIndex(View.CurrentCell.RowIndex); }
        }

        internal UltraGridCell ActiveCell
        {
            get
            {
                if (View.CurrentCell == null) return null;
                UltraGridRow r = RowAtViewIndex(View.CurrentCell.RowIndex);
                UltraGridColumn c = ColumnAt(View.CurrentCell.ColumnIndex);
                return r == null || c == null ? null : r.Cells[c];
            }
        }

        internal bool Activate(UltraGridRow r, UltraGridColumn c)
        {
            int vi = ViewIndexOf(r);
            if (vi < 0 || vi >= View.Rows.Count) return false;
            DataGridViewColumn gc = c != null && c.GridColumn != null && c.GridColumn.Visible ? c.GridColumn : null;
            if (gc == null)
            {
                if (View.CurrentCell != null && View.CurrentCell.RowIndex == vi) return true;
                gc = VisibleColumns(View).Count > 0 ? VisibleColumns(View)[0] : null;
            }
            if (gc == null) return false;
            try
            {
                View.CurrentCell = View.Rows[vi].Cells[gc.Index];
                return true;
            }
            catch (InvalidOperationException) { return false; }
        }

        /// <summary>The visible columns in display order.</summary>
        internal static List<DataGridViewColumn> VisibleColumns(DataGridView view)
        {
            List<DataGridViewColumn> list = new List<DataGridViewColumn>();
            foreach (DataGridViewColumn c in view.Columns) if (c.Visible) list.Add(c);
            list.Sort((a, b) => a.DisplayIndex.CompareTo(b.DisplayIndex));
            return list;
        }

        internal List<UltraGridRow> SelectedRows()
        {
            List<int> indexes = new List<int>();
            foreach (DataGridViewRow vr in View.SelectedRows) indexes.Add(vr.Index);
            indexes.Sort();
            List<UltraGridRow> rows = new List<UltraGridRow>();
            foreach (int i in indexes)
            {
                UltraGridRow r = RowAtViewIndex(i);
                if (r != null && r.Key != null) rows.Add(r);
            }
            return rows;
        }

        internal List<UltraGridCell> SelectedCells()
        {
            List<UltraGridCell> cells = new List<UltraGridCell>();
            foreach (DataGridViewCell vc in View.SelectedCells)
            {
                UltraGridRow r = RowAtViewIndex(vc.RowIndex);
                UltraGridColumn c = ColumnAt(vc.ColumnIndex);
                if (r != null && c != null) cells.Add(r.Cells[c]);
            }
            cells.Reverse();
            return cells;
        }

        internal Rectangle CellBounds(UltraGridCell cell)
        {
            int vi = ViewIndexOf(cell.Row);
            if (vi < 0 || cell.Column.GridColumn == null || cell.Column.GridColumn.DataGridView != View) return Rectangle.Empty;
            return View.GetCellDisplayRectangle(cell.Column.GridColumn.Index, vi, false);
        }

        // ---- events of the DataGridView ---------------------------------------------------------

        private void OnCellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r == null || c == null || r.Key == null) { e.Value = null; return; }
            object v = grid.GetCellValue(r.Cells[c]);
            if (v is byte[])
            {
                try { using (System.IO.MemoryStream ms = new System.IO.MemoryStream((byte[])v)) v = new Bitmap(ms); }
                catch (ArgumentException) { v = null; }
            }
            e.Value = v == DBNull.Value ? null : v;
        }

        private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r == null || c == null) return;
            if (r.Key == null)
            {
                Appearance ta = grid.EffectiveAppearance(Band, "TemplateAddRowAppearance") ?? grid.EffectiveAppearance(Band, "AddRowAppearance");
                UltraGrid.ApplyStyle(e.CellStyle, ta, false);
                return;
            }
            UltraGridCell cell = r.Cells.Peek(c);
            UltraGrid.ApplyStyle(e.CellStyle, c.PeekCellAppearance, false);
            if (cell != null)
            {
                UltraGrid.ApplyStyle(e.CellStyle, cell.Peek("Appearance"), false);
                if (View.CurrentCell != null && View.CurrentCell.RowIndex == e.RowIndex && View.CurrentCell.ColumnIndex == e.ColumnIndex)
                    UltraGrid.ApplyStyle(e.CellStyle, cell.Peek("ActiveAppearance"), false);
                UltraGrid.ApplyStyle(e.CellStyle, cell.Peek("SelectedAppearance"), true);
            }
            if (r.Cells[c].Activation == Activation.Disabled) e.CellStyle.ForeColor = SystemColors.GrayText;
            if (View.Columns[e.ColumnIndex] is DataGridViewTextBoxColumn)
            {
                string text = grid.DisplayText(r.Cells[c], e.Value, false);
                if (text != null) { e.Value = text; e.FormattingApplied = true; }
            }
        }

        private Rectangle ButtonRect(Rectangle cellBounds)
        {
            return new Rectangle(cellBounds.Right - ButtonWidth - 1, cellBounds.Top + 1, ButtonWidth, cellBounds.Height - 3);
        }

        private void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r == null || c == null) return;
            UltraGridCell cell = r.Key == null ? null : r.Cells[c];
            bool button = cell != null && cell.EffectiveStyle == ColumnStyle.EditButton;
            bool dropDown = (cell != null ? cell.EffectiveValueList : c.ValueList) != null;
            if (!button && !dropDown) return;
            if (View.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn || View.Columns[e.ColumnIndex] is DataGridViewImageColumn) return;
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All);
            Rectangle b = ButtonRect(e.CellBounds);
            if (b.Width > 4 && b.Height > 4)
            {
                ButtonRenderer.DrawButton(e.Graphics, b, System.Windows.Forms.VisualStyles.PushButtonState.Normal);
                if (button)
                    TextRenderer.DrawText(e.Graphics, "...", View.Font, b, SystemColors.ControlText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                else
                {
                    int cx = b.Left + b.Width / 2, cy = b.Top + b.Height / 2;
                    e.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) });
                }
            }
            e.Handled = true;
        }

        private void OnCellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r == null || c == null) return;
            UltraGridCell cell = r.Cells[c];
            Rectangle bounds = View.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false);
            Rectangle button = ButtonRect(new Rectangle(0, 0, bounds.Width, bounds.Height));
            bool onButton = button.Contains(e.Location);
            if (r.Key != null && cell.EffectiveStyle == ColumnStyle.EditButton && onButton)
            {
                grid.RaiseClickCellButton(cell);
                return;
            }
            if (View.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn)
            {
                if (grid.CanEdit(cell))
                {
                    object v = grid.GetCellValue(cell);
                    bool on = v is bool && (bool)v;
                    grid.SetCellValue(cell, !on);
                }
                return;
            }
            CellClickAction action = c.CellClickAction != CellClickAction.Default ? c.CellClickAction : grid.Effective(Band, o => o.CellClickAction);
            bool edit = action == CellClickAction.Default || action == CellClickAction.Edit || action == CellClickAction.EditAndSelectText;
            if ((edit || onButton) && !(View.Columns[e.ColumnIndex] is DataGridViewImageColumn) && View.SelectedRows.Count <= 1 && Control.ModifierKeys == Keys.None)
                grid.Editor.Begin(this, cell, null);
        }

        private void OnCellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            if (r != null && r.Key != null) grid.RaiseDoubleClickRow(r);
        }

        private void OnCellEnter(object sender, DataGridViewCellEventArgs e)
        {
            UltraGridRow r = RowAtViewIndex(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r != null && c != null) grid.RaiseBeforeCellActivate(r.Cells[c]);
        }

        private void OnCurrentCellChanged(object sender, EventArgs e)
        {
            UltraGridRow now = ActiveRow;
            // The DataGridView puts its current cell on the first row it gets, which may be the add row.
            if (rebuilding && now != null && now.Key == null) return;
            if (now == lastActiveRow) return;
            UltraGridRow before = lastActiveRow;
            lastActiveRow = now;
            if (before != null) grid.FinishRow(before);
            View.Invalidate();
            if (now != null)
            {
                grid.RaiseAfterRowActivate();
                grid.ChildListChanged(this, now);
            }
        }

        private void OnColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left) return;
            HeaderClickAction a = grid.Effective(Band, o => o.HeaderClickAction);
            if (a == HeaderClickAction.Select) return;
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (c == null) return;
            bool descending = sortColumn == c && !sortDescending;
            SortBy(c, descending);
        }

        private void OnColumnPositionChanged(object sender, DataGridViewColumnEventArgs e)
        {
            UltraGridColumn c = e.Column.Tag as UltraGridColumn;
            if (c == null) return;
            if (c.MaxWidth > 0 && e.Column.Width > c.MaxWidth) e.Column.Width = c.MaxWidth;
            if (Control.MouseButtons != MouseButtons.None) grid.RaiseAfterColPosChanged(c);
        }

        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Handled) return;
            UltraGridCell cell = ActiveCell;
            if (e.KeyCode == Keys.F2 && cell != null) { grid.Editor.Begin(this, cell, null); e.Handled = true; }
            else if (e.KeyCode == Keys.Delete && e.Modifiers == Keys.None)
            {
                List<UltraGridRow> rows = SelectedRows();
                if (rows.Count > 0) { grid.DeleteRows(rows, true); e.Handled = true; }
            }
            else if (e.KeyCode == Keys.Escape && cell != null && cell.Row.Key != null && cell.Row.IsAddRow)
            {
                grid.CancelRow(cell.Row);
                e.Handled = true;
            }
        }

        private void OnKeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.Handled || char.IsControl(e.KeyChar)) return;
            UltraGridCell cell = ActiveCell;
            if (cell == null || View.Columns[View.CurrentCell.ColumnIndex] is DataGridViewCheckBoxColumn) return;
            CellClickAction action = grid.Effective(Band, o => o.CellClickAction);
            if (action == CellClickAction.RowSelect) return;
            if (grid.Editor.Begin(this, cell, e.KeyChar.ToString())) e.Handled = true;
        }
    }
}
