// Stand-in for the Infragistics UltraWinTabControl UltraTabControl: draws a row of tabs and shows the page of the selected tab.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    public class UltraTab
    {
        private string text = "";
        private UltraTabPageControl tabPage;

        public UltraTab() { }

        internal UltraTabControl Control { get; set; }

        public string Key { get; set; }

        public string Text { get { return text; } set { text = value ?? ""; if (Control != null) Control.Invalidate(); } }

        public UltraTabPageControl TabPage
        {
            get { return tabPage; }
            set { tabPage = value; if (Control != null) Control.PerformLayout(); }
        }

        public override string ToString() { return Text; }
    }

    /// <summary>The page that a tab shows.</summary>
    public class UltraTabPageControl : Panel
    {
    }

    /// <summary>Controls shared by all pages; shown under the selected page when it holds controls.</summary>
    public class UltraTabSharedControlsPage : Panel
    {
    }

    public class UltraTabsCollection : IEnumerable
    {
        private readonly UltraTabControl owner;
        private readonly List<UltraTab> tabs = new List<UltraTab>();

        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }

        public int Count { get { return tabs.Count; } }

        public UltraTab this[int index] { get { return tabs[index]; } }

        public UltraTab this[string key]
        {
            get
            {
                UltraTab t = tabs.Find(x => x.Key == key);
                if (t == null) throw new ArgumentException("No tab with the key '" + key + "'.", "key");
                return t;
            }
        }

        internal int IndexOf(UltraTab tab) { return tabs.IndexOf(tab); }

        public void AddRange(UltraTab[] items)
        {
            foreach (UltraTab t in items) { t.Control = owner; tabs.Add(t); }
            owner.TabsChanged();
        }

        public IEnumerator GetEnumerator() { return tabs.ToArray().GetEnumerator(); }
    }

    public class UltraTabControl : Control, ISupportInitialize
    {
        private UltraTab selected;
        private UltraTabSharedControlsPage sharedPage;
        private int minTabWidth;

        public UltraTabControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            Tabs = new UltraTabsCollection(this);
        }

        public UltraTabsCollection Tabs { get; private set; }

        public int MinTabWidth { get { return minTabWidth; } set { minTabWidth = value; Invalidate(); } }

        public UltraTabSharedControlsPage SharedControlsPage
        {
            get { return sharedPage; }
            set { sharedPage = value; PerformLayout(); }
        }

        public UltraTab SelectedTab
        {
            get { return selected; }
            set
            {
                if (selected == value) return;
                selected = value;
                PerformLayout();
                Invalidate();
            }
        }

        public void BeginInit() { }

        public void EndInit() { TabsChanged(); }

        internal void TabsChanged()
        {
            if (selected == null || Tabs.IndexOf(selected) < 0) selected = Tabs.Count > 0 ? Tabs[0] : null;
            PerformLayout();
            Invalidate();
        }

        private int HeaderHeight { get { return Font.Height + 10; } }

        private List<Rectangle> TabRects(Graphics g)
        {
            List<Rectangle> rects = new List<Rectangle>();
            int x = 2;
            foreach (UltraTab t in Tabs)
            {
                int w = Math.Max(minTabWidth, TextRenderer.MeasureText(g, t.Text, Font).Width + 20);
                rects.Add(new Rectangle(x, 2, w, HeaderHeight - 2));
                x += w;
            }
            return rects;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            Rectangle content = new Rectangle(0, HeaderHeight, ClientSize.Width, Math.Max(0, ClientSize.Height - HeaderHeight));
            foreach (UltraTab t in Tabs)
            {
                UltraTabPageControl page = t.TabPage;
                if (page == null) continue;
                if (page.Parent != this) Controls.Add(page);
                page.Bounds = content;
                page.Visible = t == selected;
                if (t == selected) page.BringToFront();
            }
            if (sharedPage != null)
            {
                if (sharedPage.Controls.Count > 0)
                {
                    if (sharedPage.Parent != this) Controls.Add(sharedPage);
                    sharedPage.Bounds = content;
                    sharedPage.Visible = true;
                    sharedPage.SendToBack();
                }
                else sharedPage.Visible = false;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Color fore = ForeColor;
            using (SolidBrush b = new SolidBrush(BackColor)) e.Graphics.FillRectangle(b, ClientRectangle);
            List<Rectangle> rects = TabRects(e.Graphics);
            for (int i = 0; i < rects.Count; i++)
            {
                UltraTab t = Tabs[i];
                Rectangle r = rects[i];
                bool isSelected = t == selected;
                using (SolidBrush b = new SolidBrush(isSelected ? SystemColors.Window : SystemColors.ControlLight)) e.Graphics.FillRectangle(b, r);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r.Left, r.Top, r.Width - 1, r.Height);
                TextRenderer.DrawText(e.Graphics, t.Text, isSelected ? new Font(Font, FontStyle.Bold) : Font, r, fore, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                if (isSelected && Focused)
                {
                    Rectangle f = r;
                    f.Inflate(-3, -3);
                    ControlPaint.DrawFocusRectangle(e.Graphics, f);
                }
            }
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, HeaderHeight - 1, ClientSize.Width, HeaderHeight - 1);
            base.OnPaint(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            using (Graphics g = CreateGraphics())
            {
                List<Rectangle> rects = TabRects(g);
                for (int i = 0; i < rects.Count; i++)
                    if (rects[i].Contains(e.Location)) { SelectedTab = Tabs[i]; Focus(); return; }
            }
        }

        protected override bool IsInputKey(Keys keyData)
        {
            Keys k = keyData & Keys.KeyCode;
            return k == Keys.Left || k == Keys.Right || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (selected == null || (e.KeyCode != Keys.Left && e.KeyCode != Keys.Right)) return;
            int i = Tabs.IndexOf(selected) + (e.KeyCode == Keys.Right ? 1 : -1);
            if (i >= 0 && i < Tabs.Count) SelectedTab = Tabs[i];
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }

        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
    }
}
