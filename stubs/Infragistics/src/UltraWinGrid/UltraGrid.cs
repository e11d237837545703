// Stand-in for the Infragistics UltraWinGrid UltraGrid: shows a DataTable, DataView, DataSet or list in DataGridViews (one per band on the path of first child relations), edits rows back into it and raises the grid's events.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGrid : Control, ISupportInitialize
    {
        private readonly List<BandView> views = new List<BandView>();
        private readonly Label caption;
        private readonly HashSet<UltraGridRow> initializing = new HashSet<UltraGridRow>();
        private object dataSource;
        // The view of the band whose row was last activated, by code or by entering the view.
        private BandView activeView;
        private bool inInit, bindPending, layoutReady, binding;

        public UltraGrid()
        {
            caption = new Label { Visible = false, TextAlign = ContentAlignment.MiddleCenter, BackColor = SystemColors.ActiveCaption, ForeColor = SystemColors.ActiveCaptionText, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
            Controls.Add(caption);
            DisplayLayout = new UltraGridLayout(this);
            Rows = new RowsCollection(this);
            Selected = new Selected(this);
            Editor = new CellEditor(this);
            AddView(new BandView(this, DisplayLayout.Bands[0]));
            layoutReady = true;
            ApplyLayout();
        }

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event RowEventHandler AfterRowUpdate;
        public event RowEventHandler AfterRowInsert;
        public event EventHandler AfterRowsDeleted;
        public event CellEventHandler AfterCellUpdate;
        public event CellEventHandler ClickCellButton;
        public event CancelableCellEventHandler BeforeCellActivate;
        public event EventHandler AfterEnterEditMode;
        public event EventHandler AfterRowActivate;
        public event AfterColPosChangedEventHandler AfterColPosChanged;
        public event DoubleClickRowEventHandler DoubleClickRow;
        /// <summary>The grid has no filter row, so this is never raised.</summary>
        public event BeforeRowFilterDropDownEventHandler BeforeRowFilterDropDown;

        internal CellEditor Editor { get; private set; }

        public UltraGridLayout DisplayLayout { get; private set; }

        public RowsCollection Rows { get; private set; }

        public Selected Selected { get; private set; }

        /// <summary>A DataTable, DataView, DataSet (its first table without a parent relation is band 0) or another list.</summary>
        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; Bind(); }
        }

        public UltraGridRow ActiveRow
        {
            get { BandView v = ActiveView(); return v.ActiveRow; }
            set { if (value != null) value.Activate(); }
        }

        public UltraGridCell ActiveCell
        {
            get
            {
                if (Editor.Active) return Editor.Cell;
                return ActiveView().ActiveCell;
            }
            set { if (value != null) value.Activate(); }
        }

        public bool PerformAction(UltraGridAction action)
        {
            switch (action)
            {
                case UltraGridAction.EnterEditMode:
                    UltraGridCell cell = ActiveCell;
                    BandView v = cell == null ? null : ViewFor(cell.Row.Band);
                    return v != null && Editor.Begin(v, cell, null);
                case UltraGridAction.ExitEditMode:
                    Editor.Commit();
                    return true;
                case UltraGridAction.CommitRow:
                    Editor.Commit();
                    return ActiveRow != null && FinishRow(ActiveRow, true);
            }
            return false;
        }

        /// <summary>Deletes the selected rows from the data, after asking when displayPrompt is true.</summary>
        public bool DeleteSelectedRows(bool displayPrompt)
        {
            return DeleteRows(SelectedRowList(), displayPrompt);
        }

        public void BeginInit() { inInit = true; }

        public void EndInit()
        {
            inInit = false;
            if (bindPending) Bind();
        }

        // ---- binding ---------------------------------------------------------------------------

        private void AddView(BandView v)
        {
            views.Add(v);
            v.View.ContextMenuStrip = ContextMenuStrip;
            v.View.Enter += (s, e) => activeView = v;
            Controls.Add(v.View);
            Editor.BringToFront();
        }

        private static IList ListOf(object source)
        {
            if (source == null) return null;
            DataSet ds = source as DataSet;
            if (ds != null)
            {
                DataTable table = null;
                foreach (DataTable t in ds.Tables) if (t.ParentRelations.Count == 0) { table = t; break; }
                if (table == null && ds.Tables.Count > 0) table = ds.Tables[0];
                return table == null ? null : table.DefaultView;
            }
            DataTable dt = source as DataTable;
            if (dt != null) return dt.DefaultView;
            IList list = source as IList;
            if (list != null) return list;
            IListSource ls = source as IListSource;
            if (ls != null) return ls.GetList();
            BindingSource bs = source as BindingSource;
            return bs != null ? bs.List : null;
        }

        private static bool IsListProperty(PropertyDescriptor pd)
        {
            return typeof(IList).IsAssignableFrom(pd.PropertyType) || typeof(IBindingList).IsAssignableFrom(pd.PropertyType);
        }

        private void AddBand(List<UltraGridBand> bands, UltraGridBand band, IList list, PropertyDescriptor[] accessors, int depth)
        {
            bands.Add(band);
            PropertyDescriptorCollection props;
            ITypedList typed = list as ITypedList;
            if (typed != null) props = typed.GetItemProperties(accessors);
            else if (accessors.Length == 0) props = ListBindingHelper.GetListItemProperties(list);
            else return;
            foreach (PropertyDescriptor pd in props)
            {
                if (IsListProperty(pd))
                {
                    if (depth >= 4) continue;
                    UltraGridBand child = new UltraGridBand(this, -1, pd.Name, band) { RelationProperty = pd };
                    PropertyDescriptor[] path = new PropertyDescriptor[accessors.Length + 1];
                    accessors.CopyTo(path, 0);
                    path[accessors.Length] = pd;
                    childBands.Add(Tuple.Create(child, path, depth + 1));
                    continue;
                }
                band.Columns.AddBound(new UltraGridColumn(band, pd.Name, pd.PropertyType, pd));
            }
        }

        private List<Tuple<UltraGridBand, PropertyDescriptor[], int>> childBands;

        private void Bind()
        {
            if (inInit) { bindPending = true; return; }
            bindPending = false;
            binding = true;
            try { BindLists(); }
            finally { binding = false; }
            UltraGridRow first = views[0].ActiveRow ?? (views[0].Display.Count > 0 ? views[0].Display[0] : null);
            ChildListChanged(views[0], first);
            PerformLayout();
        }

        private void BindLists()
        {
            Editor.Cancel();
            foreach (BandView v in views)
            {
                v.Detach();
                Controls.Remove(v.View);
                v.View.Dispose();
            }
            views.Clear();
            activeView = null;

            IList list = ListOf(dataSource);
            List<UltraGridBand> bands = new List<UltraGridBand>();
            UltraGridBand band0 = new UltraGridBand(this, 0, BandKey(list), null);
            if (list != null)
            {
                childBands = new List<Tuple<UltraGridBand, PropertyDescriptor[], int>>();
                AddBand(bands, band0, list, new PropertyDescriptor[0], 0);
                for (int i = 0; i < childBands.Count; i++)
                {
                    var c = childBands[i];
                    AddBand(bands, c.Item1, list, c.Item2, c.Item3);
                }
                childBands = null;
            }
            else bands.Add(band0);
            for (int i = 0; i < bands.Count; i++) bands[i].SetIndex(i);
            bands = DisplayLayout.Bands.Rebind(bands);

            // Band 0, and below it the first child band of each shown band.
            UltraGridBand shown = bands[0];
            while (shown != null)
            {
                BandView bv = new BandView(this, shown);
                AddView(bv);
                bv.BuildColumns();
                UltraGridBand next = null;
                foreach (UltraGridBand b in bands) if (b.ParentBand == shown) { next = b; break; }
                shown = next;
            }
            // Kept columns keep their sorting.
            foreach (BandView bv in views)
                foreach (UltraGridColumn c in bv.Band.Columns)
                    if (c.SortIndicator == SortIndicator.Ascending || c.SortIndicator == SortIndicator.Descending) SortBy(c);
            views[0].SetList(list, false);
            // The layout is initialised after a data source is assigned, not when it is removed.
            if (dataSource != null) InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
            ApplyLayout();
            views[0].InitializeNewRows();
        }

        private static string BandKey(IList list)
        {
            DataView dv = list as DataView;
            return dv != null && dv.Table != null ? dv.Table.TableName : "";
        }

        /// <summary>Shows in the next band's view the child rows of the given row.</summary>
        internal void ChildListChanged(BandView parent, UltraGridRow row)
        {
            if (binding) return;
            int i = views.IndexOf(parent);
            if (i < 0 || i + 1 >= views.Count) return;
            BandView child = views[i + 1];
            IList list = null;
            if (row != null && row.Key != null && child.Band.RelationProperty != null)
            {
                try { list = child.Band.RelationProperty.GetValue(row.Item) as IList; }
                catch (Exception) { list = null; }
            }
            child.SetList(list, true);
            UltraGridRow first = child.Display.Count > 0 ? child.Display[0] : null;
            ChildListChanged(child, first);
        }

        internal BandView ViewFor(UltraGridBand band)
        {
            foreach (BandView v in views) if (v.Band == band) return v;
            return null;
        }

        private BandView ActiveView()
        {
            if (Editor.Active) return ViewFor(Editor.Cell.Row.Band) ?? views[0];
            return activeView ?? views[0];
        }

        // ---- layout ----------------------------------------------------------------------------

        internal T Effective<T>(UltraGridBand band, Func<UltraGridOverride, T> get)
        {
            T v = get(band.Override);
            if (!EqualityComparer<T>.Default.Equals(v, default(T))) return v;
            return get(DisplayLayout.Override);
        }

        internal Appearance EffectiveAppearance(UltraGridBand band, string name)
        {
            return band.Override.Peek(name) ?? DisplayLayout.Override.Peek(name);
        }

        internal void LayoutChanged()
        {
            if (!layoutReady) return;
            ApplyLayout();
        }

        internal void InvalidateView()
        {
            foreach (BandView v in views) v.View.Invalidate();
        }

        private static Color Opaque(Color c) { return c.A == 255 ? c : Color.FromArgb(255, c); }

        internal static void ApplyStyle(DataGridViewCellStyle style, Appearance a, bool selection)
        {
            if (a == null) return;
            if (selection)
            {
                if (!a.BackColor.IsEmpty) style.SelectionBackColor = Opaque(a.BackColor);
                if (!a.ForeColor.IsEmpty) style.SelectionForeColor = a.ForeColor;
                return;
            }
            if (!a.BackColor.IsEmpty) style.BackColor = Opaque(a.BackColor);
            if (!a.ForeColor.IsEmpty) style.ForeColor = a.ForeColor;
            Font f = a.GetFont(style.Font);
            if (f != null) style.Font = f;
            DataGridViewContentAlignment fallback = style.Alignment == DataGridViewContentAlignment.NotSet ? DataGridViewContentAlignment.MiddleLeft : style.Alignment;
            ContentAlignment ca = a.GetContentAlignment((ContentAlignment)fallback);
            if ((int)ca != (int)fallback) style.Alignment = (DataGridViewContentAlignment)ca;
        }

        private void ApplyLayout()
        {
            if (views.Count == 0) return;
            Appearance layoutAppearance = DisplayLayout.PeekAppearance;
            foreach (BandView bv in views)
            {
                DataGridView v = bv.View;
                UltraGridBand b = bv.Band;
                CellClickAction click = Effective(b, o => o.CellClickAction);
                DataGridViewSelectionMode mode = click == CellClickAction.RowSelect ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
                if (v.SelectionMode != mode) { try { v.SelectionMode = mode; } catch (InvalidOperationException) { } }
                SelectType st = Effective(b, o => o.SelectTypeRow);
                v.MultiSelect = st != SelectType.Single && st != SelectType.None;
                v.RowHeadersVisible = Effective(b, o => o.RowSelectors) != DefaultableBoolean.False;
                v.ColumnHeadersVisible = b.ColHeadersVisible;
                RowSizing rs = Effective(b, o => o.RowSizing);
                v.AllowUserToResizeRows = rs != RowSizing.Fixed && rs != RowSizing.AutoFixed;
                v.BorderStyle = BorderStyles.ToWinForms(DisplayLayout.BorderStyle, System.Windows.Forms.BorderStyle.FixedSingle);
                v.AutoSizeColumnsMode = DisplayLayout.AutoFitStyle == AutoFitStyle.ResizeAllColumns ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;

                DataGridViewCellStyle cells = new DataGridViewCellStyle
                {
                    BackColor = SystemColors.Window,
                    ForeColor = SystemColors.ControlText,
                    SelectionBackColor = SystemColors.Highlight,
                    SelectionForeColor = SystemColors.HighlightText,
                    Font = Font,
                    Alignment = DataGridViewContentAlignment.MiddleLeft,
                    WrapMode = DataGridViewTriState.False
                };
                ApplyStyle(cells, layoutAppearance, false);
                ApplyStyle(cells, EffectiveAppearance(b, "CellAppearance"), false);
                ApplyStyle(cells, EffectiveAppearance(b, "SelectedRowAppearance"), true);
                ApplyStyle(cells, EffectiveAppearance(b, "SelectedCellAppearance"), true);
                v.DefaultCellStyle = cells;
                DataGridViewCellStyle rows = new DataGridViewCellStyle();
                ApplyStyle(rows, EffectiveAppearance(b, "RowAppearance"), false);
                v.RowsDefaultCellStyle = rows;
                DataGridViewCellStyle alternate = new DataGridViewCellStyle();
                ApplyStyle(alternate, EffectiveAppearance(b, "RowAlternateAppearance"), false);
                v.AlternatingRowsDefaultCellStyle = alternate;
                Appearance header = EffectiveAppearance(b, "HeaderAppearance");
                v.EnableHeadersVisualStyles = header == null;
                DataGridViewCellStyle headers = new DataGridViewCellStyle(v.ColumnHeadersDefaultCellStyle);
                ApplyStyle(headers, header, false);
                v.ColumnHeadersDefaultCellStyle = headers;
                DataGridViewCellStyle selectors = new DataGridViewCellStyle(v.RowHeadersDefaultCellStyle);
                ApplyStyle(selectors, EffectiveAppearance(b, "RowSelectorAppearance"), false);
                v.RowHeadersDefaultCellStyle = selectors;
                if (layoutAppearance != null && !layoutAppearance.BackColor.IsEmpty) v.BackgroundColor = Opaque(layoutAppearance.BackColor);
                int addRows = bv.AddRowShown ? 1 : 0;
                if (v.RowCount != bv.Display.Count + addRows) bv.Rebuild(false);
                foreach (UltraGridColumn c in b.Columns) c.Apply();
            }
            DefaultableBoolean cv = DisplayLayout.CaptionVisible;
            caption.Visible = cv == DefaultableBoolean.True || (cv == DefaultableBoolean.Default && !string.IsNullOrEmpty(Text));
            caption.Text = Text;
            Appearance ha = EffectiveAppearance(DisplayLayout.Bands[0], "HeaderAppearance");
            if (ha != null) ha.ApplyTo(caption);
            PerformLayout();
            InvalidateView();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (views.Count == 0 || (levent.AffectedControl != null && levent.AffectedControl != this && !(levent.AffectedControl is DataGridView) && levent.AffectedControl != caption)) return;
            int y = 0;
            int w = ClientSize.Width;
            if (caption.Visible) { SetBounds(caption, new Rectangle(0, 0, w, Math.Max(caption.PreferredHeight, 20))); y = caption.Height; }
            int h = Math.Max(0, ClientSize.Height - y);
            if (views.Count == 1) { SetBounds(views[0].View, new Rectangle(0, y, w, h)); return; }
            const int gap = 4;
            int first = h * 55 / 100;
            SetBounds(views[0].View, new Rectangle(0, y, w, first));
            int rest = h - first - gap * (views.Count - 1);
            int each = Math.Max(0, rest / (views.Count - 1));
            int top = y + first + gap;
            for (int i = 1; i < views.Count; i++)
            {
                SetBounds(views[i].View, new Rectangle(0, top, w, each));
                top += each + gap;
            }
        }

        private static void SetBounds(Control c, Rectangle r)
        {
            if (c.Bounds != r) c.Bounds = r;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (layoutReady) ApplyLayout();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            if (layoutReady) ApplyLayout();
        }

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            base.OnContextMenuStripChanged(e);
            foreach (BandView v in views) v.View.ContextMenuStrip = ContextMenuStrip;
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (views.Count > 0 && !Editor.Active) views[0].View.Focus();
        }

        protected override void OnLeave(EventArgs e)
        {
            Editor.Commit();
            foreach (BandView v in views)
            {
                UltraGridRow r = v.ActiveRow;
                if (r != null) FinishRow(r);
            }
            base.OnLeave(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (BandView v in views) v.Detach();
            base.Dispose(disposing);
        }

        // ---- events of the parts ---------------------------------------------------------------

        internal void Forward(Control part)
        {
            MouseEventHandler down = (s, e) => OnMouseDown(Translate(part, e));
            part.MouseDown += down;
            if (part is RightClickView) ((RightClickView)part).RightDown = down;
            part.MouseUp += (s, e) => OnMouseUp(Translate(part, e));
            part.MouseMove += (s, e) => OnMouseMove(Translate(part, e));
            part.Click += (s, e) => OnClick(e);
            part.DoubleClick += (s, e) => OnDoubleClick(e);
            part.KeyDown += (s, e) => OnKeyDown(e);
            part.KeyUp += (s, e) => OnKeyUp(e);
            part.KeyPress += (s, e) => OnKeyPress(e);
        }

        internal void ForwardKeyDown(KeyEventArgs e) { OnKeyDown(e); }
        internal void ForwardKeyUp(KeyEventArgs e) { OnKeyUp(e); }
        internal void ForwardKeyPress(KeyPressEventArgs e) { OnKeyPress(e); }

        private MouseEventArgs Translate(Control part, MouseEventArgs e)
        {
            Point p = PointToClient(part.PointToScreen(e.Location));
            return new MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta);
        }

        internal void RaiseInitializeRow(UltraGridRow row, bool reInitialize)
        {
            if (!initializing.Add(row)) return;
            try
            {
                row.Initialized = true;
                InitializeRow?.Invoke(this, new InitializeRowEventArgs(row, reInitialize));
            }
            finally { initializing.Remove(row); }
        }

        internal void RaiseClickCellButton(UltraGridCell cell) { ClickCellButton?.Invoke(this, new CellEventArgs(cell)); }
        internal void RaiseDoubleClickRow(UltraGridRow row) { DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(row)); }
        internal void RaiseAfterRowActivate() { AfterRowActivate?.Invoke(this, EventArgs.Empty); }
        internal void RaiseAfterEnterEditMode() { AfterEnterEditMode?.Invoke(this, EventArgs.Empty); }
        internal void RaiseAfterColPosChanged(UltraGridColumn column) { AfterColPosChanged?.Invoke(this, new AfterColPosChangedEventArgs(column)); }

        internal bool RaiseBeforeCellActivate(UltraGridCell cell)
        {
            CancelableCellEventArgs e = new CancelableCellEventArgs(cell);
            BeforeCellActivate?.Invoke(this, e);
            return !e.Cancel;
        }

        // ---- rows ------------------------------------------------------------------------------

        internal int TopRowCount { get { return views.Count == 0 ? 0 : views[0].Display.Count; } }

        internal UltraGridRow TopRow(int index) { return views[0].Display[index]; }

        internal int IndexOfRow(UltraGridRow row)
        {
            BandView v = ViewFor(row.Band);
            return v == null ? -1 : v.Display.IndexOf(row);
        }

        internal int DefaultRowHeight { get { return views.Count == 0 ? 22 : views[0].View.RowTemplate.Height; } }

        internal DataGridViewRow ViewRow(UltraGridRow row)
        {
            BandView v = ViewFor(row.Band);
            if (v == null) return null;
            int vi = v.ViewIndexOf(row);
            return vi >= 0 && vi < v.View.Rows.Count ? v.View.Rows[vi] : null;
        }

        internal DataGridViewCell ViewCell(UltraGridCell cell)
        {
            DataGridViewRow vr = ViewRow(cell.Row);
            if (vr == null || cell.Column.GridColumn == null || cell.Column.GridColumn.DataGridView != vr.DataGridView) return null;
            return vr.Cells[cell.Column.GridColumn.Index];
        }

        internal void ApplyRow(UltraGridRow row)
        {
            BandView v = ViewFor(row.Band);
            if (v != null) v.ApplyRow(row);
        }

        internal void SelectRow(UltraGridRow row, bool selected)
        {
            DataGridViewRow vr = ViewRow(row);
            if (vr == null) return;
            try { vr.Selected = selected; }
            catch (InvalidOperationException)
            {
                foreach (DataGridViewCell c in vr.Cells) c.Selected = selected;
            }
        }

        internal bool ActivateRow(UltraGridRow row, UltraGridColumn column)
        {
            BandView v = ViewFor(row.Band);
            if (v == null || !v.Activate(row, column)) return false;
            activeView = v;
            return true;
        }

        internal List<UltraGridRow> SelectedRowList()
        {
            return ActiveView().SelectedRows();
        }

        internal List<UltraGridCell> SelectedCellList()
        {
            return ActiveView().SelectedCells();
        }

        internal void ClearSelection()
        {
            foreach (BandView v in views) v.View.ClearSelection();
        }

        internal void RefreshRows(RefreshRow action)
        {
            foreach (BandView v in views)
            {
                if (action == RefreshRow.ReloadData) v.Rebuild(true);
                else if (action == RefreshRow.FireInitializeRow)
                    foreach (UltraGridRow r in v.Display.ToArray()) RaiseInitializeRow(r, true);
                v.ApplyRows();
                v.View.Invalidate();
            }
        }

        internal UltraGridRow AddNewRow(UltraGridBand band)
        {
            BandView v = ViewFor(band);
            if (v == null) return null;
            Editor.Commit();
            UltraGridRow current = v.ActiveRow;
            if (current != null && current.Key != null) FinishRow(current, true);
            UltraGridRow row = CreateRow(v);
            if (row != null) { v.Activate(row, null); v.SyncActiveRow(); activeView = v; }
            return row;
        }

        private UltraGridRow CreateRow(BandView v)
        {
            IBindingList bl = v.List as IBindingList;
            if (bl == null || !bl.AllowNew) return null;
            object item = bl.AddNew();
            // A new row takes the DefaultCellValue of its bound columns.
            foreach (UltraGridColumn c in v.Band.Columns)
                if (c.DefaultCellValue != null && c.Descriptor != null && !c.Descriptor.IsReadOnly)
                    try { c.Descriptor.SetValue(item, c.DefaultCellValue); } catch (ArgumentException) { } catch (FormatException) { } catch (InvalidCastException) { }
            UltraGridRow row = v.RowFor(item);
            row.Editing = item is IEditableObject;
            if (!v.Display.Contains(row)) v.Rebuild(false);
            if (!row.Initialized) RaiseInitializeRow(row, false);
            AfterRowInsert?.Invoke(this, new RowEventArgs(row));
            return row;
        }

        /// <summary>Ends the edit of the row's item and raises AfterRowUpdate when its values changed.</summary>
        internal bool FinishRow(UltraGridRow row) { return FinishRow(row, false); }

        internal bool FinishRow(UltraGridRow row, bool throwErrors)
        {
            if (row == null || row.Key == null) return false;
            bool changed = row.Dirty;
            if (row.Editing)
            {
                try
                {
                    EndEdit(row);
                    row.Editing = false;
                }
                catch (Exception ex)
                {
                    if (throwErrors) throw;
                    MessageBox.Show(FindForm(), ex.Message, "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
            }
            if (!changed) return false;
            row.Dirty = false;
            AfterRowUpdate?.Invoke(this, new RowEventArgs(row));
            return true;
        }

        // A row of a DataView is edited on its DataRow (DataRowView objects of a view are not kept);
        // a row being added is edited on the DataRowView that AddNew gave.
        private static DataRow EditableRow(UltraGridRow row)
        {
            DataRowView drv = row.Item as DataRowView;
            return drv != null && !drv.IsNew ? drv.Row : null;
        }

        private static void WriteValue(UltraGridRow row, UltraGridColumn column, object value)
        {
            DataRow dr = EditableRow(row);
            if (dr != null && dr.Table.Columns.Contains(column.Descriptor.Name))
            {
                if (!row.Editing) { dr.BeginEdit(); row.Editing = true; }
                dr[column.Descriptor.Name] = value;
                return;
            }
            IEditableObject eo = row.Item as IEditableObject;
            if (eo != null && !row.Editing) { eo.BeginEdit(); row.Editing = true; }
            column.Descriptor.SetValue(row.Item, value);
        }

        private static void EndEdit(UltraGridRow row)
        {
            DataRow dr = EditableRow(row);
            if (dr != null) { if (dr.HasVersion(DataRowVersion.Proposed)) dr.EndEdit(); return; }
            IEditableObject eo = row.Item as IEditableObject;
            if (eo != null) eo.EndEdit();
        }

        private static void CancelEdit(UltraGridRow row)
        {
            DataRow dr = EditableRow(row);
            if (dr != null) { if (dr.HasVersion(DataRowVersion.Proposed)) dr.CancelEdit(); return; }
            IEditableObject eo = row.Item as IEditableObject;
            if (eo != null) eo.CancelEdit();
        }

        internal bool UpdateRow(UltraGridRow row)
        {
            Editor.Commit();
            return FinishRow(row, true);
        }

        internal void CancelRow(UltraGridRow row)
        {
            Editor.Cancel();
            if (row == null || row.Key == null) return;
            if (row.Editing)
            {
                row.Editing = false;
                CancelEdit(row);
            }
            row.Dirty = false;
            InvalidateView();
        }

        internal bool DeleteRows(List<UltraGridRow> rows, bool prompt)
        {
            rows = rows.FindAll(r => r.Key != null);
            if (rows.Count == 0) return false;
            if (Effective(rows[0].Band, o => o.AllowDelete) == DefaultableBoolean.False) return false;
            if (prompt && MessageBox.Show(FindForm(), rows.Count + " row(s) selected for deletion. Delete them?", "Delete Rows", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                return false;
            Editor.Cancel();
            foreach (UltraGridRow r in rows)
            {
                if (r.IsAddRow) { CancelRow(r); continue; }
                r.Editing = false;
                r.Dirty = false;
                DataRowView drv = r.Item as DataRowView;
                if (drv != null) { drv.Delete(); continue; }
                BandView v = ViewFor(r.Band);
                IList list = v == null ? null : v.List;
                if (list != null && !list.IsReadOnly && !list.IsFixedSize) list.Remove(r.Item);
            }
            AfterRowsDeleted?.Invoke(this, EventArgs.Empty);
            return true;
        }

        internal void MoveToNextCell(BandView v, bool back)
        {
            DataGridView dgv = v.View;
            dgv.Focus();
            if (dgv.CurrentCell == null) return;
            int row = dgv.CurrentCell.RowIndex;
            List<DataGridViewColumn> columns = BandView.VisibleColumns(dgv);
            int at = columns.IndexOf(dgv.Columns[dgv.CurrentCell.ColumnIndex]) + (back ? -1 : 1);
            DataGridViewColumn next = at >= 0 && at < columns.Count ? columns[at] : null;
            if (next == null && columns.Count > 0)
            {
                row += back ? -1 : 1;
                next = back ? columns[columns.Count - 1] : columns[0];
            }
            if (next == null || row < 0 || row >= dgv.Rows.Count) return;
            try { dgv.CurrentCell = dgv.Rows[row].Cells[next.Index]; } catch (InvalidOperationException) { }
        }

        internal void MoveRow(BandView v, UltraGridCell cell, int delta)
        {
            DataGridView dgv = v.View;
            dgv.Focus();
            int vi = v.ViewIndexOf(cell.Row) + delta;
            if (vi < 0 || vi >= dgv.Rows.Count || cell.Column.GridColumn == null) return;
            try { dgv.CurrentCell = dgv.Rows[vi].Cells[cell.Column.GridColumn.Index]; } catch (InvalidOperationException) { }
        }

        // ---- columns and cells -----------------------------------------------------------------

        internal void ColumnAdded(UltraGridColumn column)
        {
            BandView v = ViewFor(column.Band);
            if (v != null) v.AddGridColumn(column, column.Index);
        }

        internal void RebuildGridColumn(UltraGridColumn column)
        {
            BandView v = ViewFor(column.Band);
            if (v != null) v.RebuildGridColumn(column);
        }

        internal void SortBy(UltraGridColumn column)
        {
            BandView v = ViewFor(column.Band);
            if (v == null) return;
            if (column.SortIndicator == SortIndicator.Ascending) v.SortBy(column, false);
            else if (column.SortIndicator == SortIndicator.Descending) v.SortBy(column, true);
            else v.SortBy(null, false);
        }

        internal void ApplyCellKind(UltraGridCell cell)
        {
            InvalidateView();
        }

        internal bool CanEdit(UltraGridCell cell)
        {
            if (cell.Activation != Activation.AllowEdit) return false;
            if (cell.Column.Descriptor != null && cell.Column.Descriptor.IsReadOnly) return false;
            BandView v = ViewFor(cell.Row.Band);
            if (cell.Row.Key == null) return v != null && v.AddRowShown;
            if (!cell.Row.IsAddRow && Effective(cell.Row.Band, o => o.AllowUpdate) == DefaultableBoolean.False) return false;
            return true;
        }

        internal object GetCellValue(UltraGridCell cell)
        {
            UltraGridRow row = cell.Row;
            if (row.Key == null) return DBNull.Value;
            if (cell.Column.Descriptor == null)
            {
                object v;
                return row.UnboundValues.TryGetValue(cell.Column, out v) ? v : cell.Column.DefaultCellValue;
            }
            try { return cell.Column.Descriptor.GetValue(row.Item); }
            catch (Exception) { return DBNull.Value; }
        }

        /// <summary>The text shown for a value: the ValueList text, a masked password, or null for the plain formatted value.</summary>
        internal string DisplayText(UltraGridCell cell, object value, bool forEdit)
        {
            IValueList vl = cell.EffectiveValueList;
            if (vl != null && value != null && value != DBNull.Value)
            {
                string t = vl.GetText(value);
                if (t != null) return t;
            }
            Infragistics.Win.UltraWinSchedule.UltraCalendarCombo calendar = cell.EditorComponent as Infragistics.Win.UltraWinSchedule.UltraCalendarCombo;
            if (calendar != null && value is DateTime && !string.IsNullOrEmpty(calendar.Format))
                return ((DateTime)value).ToString(calendar.Format, CultureInfo.CurrentCulture);
            UltraTextEditor te = TextEditorOf(cell);
            if (!forEdit && te != null && te.PasswordChar != '\0' && value != null)
                return new string(te.PasswordChar, Convert.ToString(value, CultureInfo.CurrentCulture).Length);
            return null;
        }

        /// <summary>The text editor a cell edits with, given directly or inside a container editor.</summary>
        internal static UltraTextEditor TextEditorOf(UltraGridCell cell)
        {
            UltraTextEditor te = cell.EditorComponent as UltraTextEditor;
            if (te != null) return te;
            UltraControlContainerEditor container = cell.EditorComponent as UltraControlContainerEditor;
            return container == null ? null : container.EditingControl as UltraTextEditor;
        }

        internal string EditText(UltraGridCell cell)
        {
            object v = GetCellValue(cell);
            string t = DisplayText(cell, v, true);
            if (t != null) return t;
            return v == null || v == DBNull.Value ? "" : Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        internal string GetCellText(UltraGridCell cell)
        {
            object v = GetCellValue(cell);
            string t = DisplayText(cell, v, false);
            if (t != null) return t;
            if (v == null || v == DBNull.Value) return "";
            IFormattable f = v as IFormattable;
            if (f != null && !string.IsNullOrEmpty(cell.Column.Format)) return f.ToString(cell.Column.Format, CultureInfo.CurrentCulture);
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        private static object ToColumnType(object value, Type type, bool dbNull)
        {
            object empty = dbNull ? (object)DBNull.Value : null;
            if (value == null || value == DBNull.Value) return empty;
            if (type == null || type == typeof(object) || type.IsInstanceOfType(value)) return value;
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            string s = value as string;
            if (s != null && s.Length == 0 && t != typeof(string)) return empty;
            try
            {
                if (t == typeof(Guid)) return new Guid(value.ToString());
                if (t.IsEnum) return s != null ? Enum.Parse(t, s, true) : Enum.ToObject(t, value);
                return Convert.ChangeType(value, t, CultureInfo.CurrentCulture);
            }
            catch (Exception) { return value; }
        }

        /// <summary>Writes a value to the cell's item; a value for the add row first adds a new item.</summary>
        internal bool SetCellValue(UltraGridCell cell, object value)
        {
            UltraGridRow row = cell.Row;
            UltraGridColumn column = cell.Column;
            if (row.Key == null)
            {
                BandView v = ViewFor(row.Band);
                if (v == null) return false;
                row = CreateRow(v);
                if (row == null) return false;
                v.Activate(row, column);
                v.SyncActiveRow();
                cell = row.Cells[column];
            }
            object converted = ToColumnType(value, column.DataType, row.Item is DataRowView);
            if (column.Descriptor == null)
            {
                // Values of unbound columns live in the grid only: the data is not changed.
                row.UnboundValues[column] = converted;
                InvalidateView();
                return true;
            }
            WriteValue(row, column, converted);
            InvalidateView();
            // Values set while the row is being initialized are part of setting it up, not an update.
            if (initializing.Contains(row)) return true;
            row.Dirty = true;
            AfterCellUpdate?.Invoke(this, new CellEventArgs(cell));
            return true;
        }

        // ---- hit test --------------------------------------------------------------------------

        internal UIElement HitTest(UIElement root, Point p)
        {
            foreach (BandView bv in views)
            {
                DataGridView v = bv.View;
                Point vp = v.PointToClient(PointToScreen(p));
                if (!v.Visible || !v.ClientRectangle.Contains(vp)) continue;
                UIElement area = new UIElement(root, this, RectangleToClient(v.RectangleToScreen(v.ClientRectangle)), bv.Band);
                DataGridView.HitTestInfo hit = v.HitTest(vp.X, vp.Y);
                UltraGridRow row = bv.RowAtViewIndex(hit.RowIndex);
                UltraGridColumn column = bv.ColumnAt(hit.ColumnIndex);
                if (hit.Type == DataGridViewHitTestType.Cell && row != null && column != null)
                {
                    UIElement re = new UIElement(area, this, RectangleToClient(v.RectangleToScreen(v.GetRowDisplayRectangle(hit.RowIndex, false))), row);
                    return new UIElement(re, this, RectangleToClient(v.RectangleToScreen(v.GetCellDisplayRectangle(hit.ColumnIndex, hit.RowIndex, false))), row.Cells[column]);
                }
                if (hit.Type == DataGridViewHitTestType.RowHeader && row != null)
                    return new UIElement(area, this, RectangleToClient(v.RectangleToScreen(v.GetRowDisplayRectangle(hit.RowIndex, false))), row);
                if (hit.Type == DataGridViewHitTestType.ColumnHeader && column != null)
                    return new UIElement(area, this, RectangleToClient(v.RectangleToScreen(v.GetColumnDisplayRectangle(hit.ColumnIndex, false))), column);
                return area;
            }
            return null;
        }
    }
}
