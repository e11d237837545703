// Stand-in for the Infragistics UltraWinGrid cell editor: a text box that the grid shows over the cell being edited, as its first child control, with a drop-down list for cells that have a ValueList.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinGrid
{
    internal class CellEditor : TextBox
    {
        private readonly UltraGrid grid;
        private readonly ListBox drop;
        private BandView view;
        private UltraGridCell cell;
        private IValueList valueList;
        private string startText;
        private bool busy;

        internal CellEditor(UltraGrid grid)
        {
            this.grid = grid;
            Visible = false;
            BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            drop = new ListBox { Visible = false, IntegralHeight = true, DisplayMember = "DisplayText" };
            drop.MouseClick += (s, e) => PickFromList();
            grid.Controls.Add(drop);
            grid.Controls.Add(this);
            KeyDown += (s, e) => grid.ForwardKeyDown(e);
            KeyPress += (s, e) => grid.ForwardKeyPress(e);
            KeyUp += (s, e) => grid.ForwardKeyUp(e);
        }

        internal bool Active { get { return cell != null; } }

        internal UltraGridCell Cell { get { return cell; } }

        /// <summary>Shows the editor over the cell; the text typed so far replaces the value when given.</summary>
        internal bool Begin(BandView bandView, UltraGridCell target, string typed)
        {
            if (busy) return false;
            if (cell == target) return true;
            Commit();
            if (target == null || !grid.CanEdit(target)) return false;
            bandView.Activate(target.Row, target.Column);
            Rectangle bounds = bandView.CellBounds(target);
            if (bounds.Width <= 0 || bounds.Height <= 0) return false;
            view = bandView;
            cell = target;
            valueList = target.EffectiveValueList;
            UltraTextEditor textEditor = UltraGrid.TextEditorOf(target);
            PasswordChar = textEditor != null ? textEditor.PasswordChar : '\0';
            Multiline = target.Column.CellMultiLine == DefaultableBoolean.True || (textEditor != null && textEditor.Multiline);
            WordWrap = Multiline;
            ScrollBars = Multiline ? System.Windows.Forms.ScrollBars.Vertical : System.Windows.Forms.ScrollBars.None;
            Font = bandView.View.Font;
            startText = grid.EditText(target);
            Text = typed ?? startText;
            Rectangle r = grid.RectangleToClient(bandView.View.RectangleToScreen(bounds));
            if (Multiline && r.Height < 60) r.Height = 60;
            Bounds = r;
            Visible = true;
            BringToFront();
            Focus();
            if (typed != null) SelectionStart = Text.Length; else SelectAll();
            ShowList(r);
            grid.RaiseAfterEnterEditMode();
            return true;
        }

        /// <summary>Keeps the editor over its cell when the view scrolls; ends the edit when the cell leaves the view.</summary>
        internal void Follow(BandView bandView)
        {
            if (cell == null || view != bandView || busy) return;
            Rectangle bounds = bandView.CellBounds(cell);
            if (bounds.Width <= 0 || bounds.Height <= 0) { Commit(); return; }
            Rectangle r = grid.RectangleToClient(bandView.View.RectangleToScreen(bounds));
            if (Multiline && r.Height < 60) r.Height = 60;
            if (Bounds != r) Bounds = r;
            if (drop.Visible) drop.Location = new Point(r.Left, drop.Top < r.Top ? r.Top - drop.Height : r.Bottom);
        }

        private void ShowList(Rectangle r)
        {
            drop.Visible = false;
            ValueList vl = valueList as ValueList;
            if (vl == null) return;
            drop.Items.Clear();
            foreach (ValueListItem item in vl.ValueListItems) drop.Items.Add(item);
            if (drop.Items.Count == 0) return;
            vl.Appearance.ApplyTo(drop);
            drop.Font = Font;
            int height = Math.Min(drop.Items.Count, 8) * drop.ItemHeight + 4;
            int top = r.Bottom;
            if (top + height > grid.ClientSize.Height && r.Top - height >= 0) top = r.Top - height;
            drop.Bounds = new Rectangle(r.Left, top, Math.Max(r.Width, 120), height);
            drop.SelectedIndex = IndexOfText(Text);
            drop.Visible = true;
            drop.BringToFront();
            BringToFront();
        }

        private int IndexOfText(string text)
        {
            for (int i = 0; i < drop.Items.Count; i++)
                if (string.Equals(((ValueListItem)drop.Items[i]).DisplayText, text, StringComparison.CurrentCultureIgnoreCase)) return i;
            return -1;
        }

        private void PickFromList()
        {
            if (drop.SelectedItem is ValueListItem) Text = ((ValueListItem)drop.SelectedItem).DisplayText;
            Commit();
        }

        /// <summary>Writes the edited text to the cell and hides the editor.</summary>
        internal void Commit() { End(false); }

        internal void Cancel() { End(true); }

        private void End(bool cancel)
        {
            if (cell == null || busy) return;
            busy = true;
            UltraGridCell target = cell;
            BandView bandView = view;
            string text = Text;
            bool focused = Focused || drop.Focused;
            cell = null;
            view = null;
            try
            {
                Visible = false;
                drop.Visible = false;
                if (focused && bandView != null) bandView.View.Focus();
                if (!cancel && text != startText)
                {
                    object value = text;
                    ValueList vl = valueList as ValueList;
                    if (vl != null)
                    {
                        foreach (ValueListItem item in vl.ValueListItems)
                            if (string.Equals(item.DisplayText, text, StringComparison.CurrentCultureIgnoreCase)) { value = item.DataValue; break; }
                    }
                    grid.SetCellValue(target, value);
                }
            }
            finally { busy = false; }
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            if (drop.Visible && drop.Bounds.Contains(grid.PointToClient(Control.MousePosition))) return;
            Commit();
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            Keys key = keyData & Keys.KeyCode;
            if (key == Keys.Escape) { Cancel(); return true; }
            if (key == Keys.Tab)
            {
                BandView bandView = view;
                Commit();
                if (bandView != null) grid.MoveToNextCell(bandView, (keyData & Keys.Shift) == Keys.Shift);
                return true;
            }
            if (key == Keys.Enter && (!Multiline || (keyData & Keys.Control) == Keys.Control))
            {
                if (drop.Visible && drop.SelectedItem is ValueListItem) Text = ((ValueListItem)drop.SelectedItem).DisplayText;
                Commit();
                return true;
            }
            return base.ProcessDialogKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || cell == null) return;
            if ((e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) && !Multiline)
            {
                if (drop.Visible)
                {
                    int i = drop.SelectedIndex + (e.KeyCode == Keys.Down ? 1 : -1);
                    if (i >= 0 && i < drop.Items.Count) { drop.SelectedIndex = i; Text = ((ValueListItem)drop.Items[i]).DisplayText; SelectAll(); }
                }
                else
                {
                    BandView bandView = view;
                    UltraGridCell target = cell;
                    Commit();
                    if (bandView != null) grid.MoveRow(bandView, target, e.KeyCode == Keys.Down ? 1 : -1);
                }
                e.Handled = true;
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (drop.Visible && Focused)
            {
                for (int i = 0; i < drop.Items.Count; i++)
                    if (((ValueListItem)drop.Items[i]).DisplayText.StartsWith(Text, StringComparison.CurrentCultureIgnoreCase)) { drop.SelectedIndex = i; break; }
            }
        }
    }
}
