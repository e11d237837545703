// Stand-in for the Infragistics UltraWinExplorerBar UltraExplorerBar: a control that draws its groups (headers that fold) and their items, tracks the mouse, and raises ItemClick.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public delegate void ItemClickEventHandler(object sender, ItemEventArgs e);

    public enum ItemHotTrackStyle { Default, None, HighlightText, Cell, Underline }

    public class ItemEventArgs : EventArgs
    {
        internal ItemEventArgs(UltraExplorerBarItem item) { Item = item; }
        public UltraExplorerBarItem Item { get; private set; }
    }

    /// <summary>Element of a group (header and items) in a hit test.</summary>
    public class GroupAreaUIElement : UIElement
    {
        internal GroupAreaUIElement(UIElement parent, UltraExplorerBar bar, Rectangle rect, UltraExplorerBarGroup group) : base(parent, bar, rect, group) { ExplorerBar = bar; }
        public UltraExplorerBar ExplorerBar { get; private set; }
    }

    /// <summary>Element of an item in a hit test.</summary>
    public class ItemUIElementBase : UIElement
    {
        internal ItemUIElementBase(UIElement parent, UltraExplorerBar bar, Rectangle rect, UltraExplorerBarItem item) : base(parent, bar, rect, item) { Item = item; }
        public UltraExplorerBarItem Item { get; private set; }
    }

    public class UltraExplorerBarGroupAppearances
    {
        private readonly AppearanceSet set;
        internal UltraExplorerBarGroupAppearances(Action changed) { set = new AppearanceSet(changed); }
        internal Appearance Peek(string name) { return set.Peek(name); }
        public Appearance Appearance { get { return set.Get("Appearance"); } set { set.Set("Appearance", value); } }
        public Appearance HeaderAppearance { get { return set.Get("HeaderAppearance"); } set { set.Set("HeaderAppearance", value); } }
    }

    public class UltraExplorerBarItemAppearances
    {
        private readonly AppearanceSet set;
        internal UltraExplorerBarItemAppearances(Action changed) { set = new AppearanceSet(changed); }
        internal Appearance Peek(string name) { return set.Peek(name); }
        public Appearance Appearance { get { return set.Get("Appearance"); } set { set.Set("Appearance", value); } }
        public Appearance ActiveAppearance { get { return set.Get("ActiveAppearance"); } set { set.Set("ActiveAppearance", value); } }
        public Appearance CheckedAppearance { get { return set.Get("CheckedAppearance"); } set { set.Set("CheckedAppearance", value); } }
        public Appearance HotTrackAppearance { get { return set.Get("HotTrackAppearance"); } set { set.Set("HotTrackAppearance", value); } }
    }

    public class UltraExplorerBarGroupSettings
    {
        internal UltraExplorerBarGroupSettings(Action changed)
        {
            AppearancesSmall = new UltraExplorerBarGroupAppearances(changed);
            AppearancesLarge = new UltraExplorerBarGroupAppearances(changed);
        }
        /// <summary>The bar draws small headers; these appearances are used.</summary>
        public UltraExplorerBarGroupAppearances AppearancesSmall { get; private set; }
        public UltraExplorerBarGroupAppearances AppearancesLarge { get; private set; }
        public DefaultableBoolean HotTracking { get; set; }
    }

    public class UltraExplorerBarItemSettings
    {
        internal UltraExplorerBarItemSettings(Action changed)
        {
            AppearancesSmall = new UltraExplorerBarItemAppearances(changed);
            AppearancesLarge = new UltraExplorerBarItemAppearances(changed);
            Indent = -1;
        }
        public UltraExplorerBarItemAppearances AppearancesSmall { get; private set; }
        public UltraExplorerBarItemAppearances AppearancesLarge { get; private set; }
        public ItemHotTrackStyle HotTrackStyle { get; set; }
        /// <summary>Pixels between the group edge and the item; -1 for the default.</summary>
        public int Indent { get; set; }
    }

    public class UltraExplorerBarGroup
    {
        private bool expanded = true;
        private string text;

        internal UltraExplorerBarGroup(UltraExplorerBar bar, string key, string text)
        {
            Bar = bar;
            Key = key;
            this.text = text;
            Items = new UltraExplorerBarItemsCollection(this);
            Settings = new UltraExplorerBarGroupSettings(bar.Changed);
        }

        internal UltraExplorerBar Bar { get; private set; }

        public string Key { get; private set; }
        public string Text { get { return text; } set { text = value; Bar.Changed(); } }
        public string ToolTipText { get; set; }
        public int Index { get { return Bar.Groups.IndexOf(this); } }
        public UltraExplorerBarItemsCollection Items { get; private set; }
        public UltraExplorerBarGroupSettings Settings { get; private set; }
        internal bool Expanded { get { return expanded; } set { expanded = value; Bar.Changed(); } }
        public override string ToString() { return Text; }
    }

    public class UltraExplorerBarItem
    {
        private string text;
        private bool isChecked;

        internal UltraExplorerBarItem(UltraExplorerBarGroup group, string key, string text)
        {
            Group = group;
            Key = key;
            this.text = text;
            Settings = new UltraExplorerBarItemSettings(group.Bar.Changed);
        }

        public UltraExplorerBarGroup Group { get; private set; }
        public string Key { get; private set; }
        public string Text { get { return text; } set { text = value; Group.Bar.Changed(); } }
        public string ToolTipText { get; set; }
        public object Tag { get; set; }
        public UltraExplorerBarItemSettings Settings { get; private set; }
        public bool Active
        {
            get { return Group.Bar.ActiveItem == this; }
            set
            {
                if (value) Group.Bar.ActiveItem = this;
                else if (Group.Bar.ActiveItem == this) Group.Bar.ActiveItem = null;
            }
        }

        public bool Checked { get { return isChecked; } set { isChecked = value; Group.Bar.Changed(); } }

        public override string ToString() { return Text; }
    }

    public class UltraExplorerBarGroupsCollection : IEnumerable
    {
        private readonly UltraExplorerBar bar;
        private readonly List<UltraExplorerBarGroup> groups = new List<UltraExplorerBarGroup>();

        internal UltraExplorerBarGroupsCollection(UltraExplorerBar bar) { this.bar = bar; }

        public int Count { get { return groups.Count; } }
        public UltraExplorerBarGroup this[int index] { get { return groups[index]; } }
        public UltraExplorerBarGroup this[string key]
        {
            get
            {
                UltraExplorerBarGroup g = Find(key);
                if (g == null) throw new ArgumentException("No group with the key '" + key + "'.", "key");
                return g;
            }
        }

        private UltraExplorerBarGroup Find(string key) { return groups.Find(g => g.Key == key); }

        public bool Exists(string key) { return Find(key) != null; }

        internal int IndexOf(UltraExplorerBarGroup g) { return groups.IndexOf(g); }

        public UltraExplorerBarGroup Add(string key, string text)
        {
            UltraExplorerBarGroup g = new UltraExplorerBarGroup(bar, key, text);
            groups.Add(g);
            bar.Changed();
            return g;
        }

        public void Clear()
        {
            groups.Clear();
            bar.ActiveGroup = null;
            bar.ActiveItem = null;
            bar.Changed();
        }

        public IEnumerator GetEnumerator() { return groups.ToArray().GetEnumerator(); }
    }

    public class UltraExplorerBarItemsCollection : IEnumerable
    {
        private readonly UltraExplorerBarGroup group;
        private readonly List<UltraExplorerBarItem> items = new List<UltraExplorerBarItem>();

        internal UltraExplorerBarItemsCollection(UltraExplorerBarGroup group) { this.group = group; }

        public int Count { get { return items.Count; } }
        public UltraExplorerBarItem this[int index] { get { return items[index]; } }
        public UltraExplorerBarItem this[string key]
        {
            get
            {
                UltraExplorerBarItem i = Find(key);
                if (i == null) throw new ArgumentException("No item with the key '" + key + "'.", "key");
                return i;
            }
        }

        private UltraExplorerBarItem Find(string key) { return items.Find(i => i.Key == key); }

        public bool Exists(string key) { return Find(key) != null; }

        internal int IndexOf(UltraExplorerBarItem item) { return items.IndexOf(item); }

        public UltraExplorerBarItem Add(string key, string text)
        {
            UltraExplorerBarItem i = new UltraExplorerBarItem(group, key, text);
            items.Add(i);
            group.Bar.Changed();
            return i;
        }

        public void Remove(UltraExplorerBarItem item)
        {
            items.Remove(item);
            if (group.Bar.ActiveItem == item) group.Bar.ActiveItem = null;
            group.Bar.Changed();
        }

        public void Clear()
        {
            if (group.Bar.ActiveItem != null && group.Bar.ActiveItem.Group == group) group.Bar.ActiveItem = null;
            items.Clear();
            group.Bar.Changed();
        }

        public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }
    }

    public class UltraExplorerBar : ScrollableControl, ISupportInitialize
    {
        private const int HeaderHeight = 26, ItemHeight = 22, Gap = 8, SideMargin = 8;
        private readonly AppearanceProperty appearance;
        private readonly ToolTip toolTip = new ToolTip();
        private readonly List<Tuple<Rectangle, UltraExplorerBarGroup, UltraExplorerBarItem>> parts = new List<Tuple<Rectangle, UltraExplorerBarGroup, UltraExplorerBarItem>>();
        private UltraExplorerBarGroup activeGroup;
        private UltraExplorerBarItem activeItem;
        private object hot;
        private UIElement uiElement;
        private bool layoutDone;

        public UltraExplorerBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            AutoScroll = true;
            BackColor = SystemColors.ControlLight;
            Groups = new UltraExplorerBarGroupsCollection(this);
            GroupSettings = new UltraExplorerBarGroupSettings(Changed);
            ItemSettings = new UltraExplorerBarItemSettings(Changed);
            appearance = new AppearanceProperty(this, a => Changed());
        }

        public event ItemClickEventHandler ItemClick;

        public UltraExplorerBarGroupsCollection Groups { get; private set; }
        public UltraExplorerBarGroupSettings GroupSettings { get; private set; }
        public UltraExplorerBarItemSettings ItemSettings { get; private set; }
        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        /// <summary>Kept; the bar draws no focus rectangle.</summary>
        public IUIElementDrawFilter DrawFilter { get; set; }

        public bool ShowDefaultContextMenu { get; set; }

        public DefaultableBoolean UseOsThemes { get; set; }

        public UltraExplorerBarGroup ActiveGroup
        {
            get { return activeGroup; }
            set { activeGroup = value; Invalidate(); }
        }

        internal UltraExplorerBarItem ActiveItem
        {
            get { return activeItem; }
            set { activeItem = value; if (value != null) activeGroup = value.Group; Invalidate(); }
        }

        /// <summary>Root element, for hit tests with ElementFromPoint.</summary>
        public UIElement UIElement { get { return uiElement ?? (uiElement = new ControlUIElement(this, this, HitTest)); } }

        public void BeginInit() { }

        public void EndInit() { Changed(); }

        internal void Changed()
        {
            layoutDone = false;
            Invalidate();
        }

        // ---- layout and drawing ------------------------------------------------------------------

        private void DoLayout()
        {
            parts.Clear();
            int y = Gap;
            int width = Math.Max(0, ClientSize.Width - 2 * SideMargin);
            foreach (UltraExplorerBarGroup g in Groups)
            {
                int top = y;
                Rectangle header = new Rectangle(SideMargin, y, width, HeaderHeight);
                parts.Add(Tuple.Create(header, g, (UltraExplorerBarItem)null));
                y += HeaderHeight;
                if (g.Expanded)
                {
                    y += 4;
                    int indent = ItemSettings.Indent >= 0 ? ItemSettings.Indent : 8;
                    foreach (UltraExplorerBarItem i in g.Items)
                    {
                        parts.Add(Tuple.Create(new Rectangle(SideMargin + indent, y, Math.Max(0, width - indent - 4), ItemHeight), g, i));
                        y += ItemHeight;
                    }
                    y += 4;
                }
                y += Gap;
            }
            AutoScrollMinSize = new Size(0, y);
            layoutDone = true;
        }

        private Appearance GroupLook(UltraExplorerBarGroup g, string name)
        {
            return g.Settings.AppearancesSmall.Peek(name) ?? GroupSettings.AppearancesSmall.Peek(name);
        }

        private Appearance ItemLook(UltraExplorerBarItem i, string name)
        {
            return i.Settings.AppearancesSmall.Peek(name) ?? ItemSettings.AppearancesSmall.Peek(name);
        }

        private static Color Or(Appearance a, Func<Appearance, Color> get, Color fallback)
        {
            if (a == null) return fallback;
            Color c = get(a);
            return c.IsEmpty ? fallback : (c.A == 255 ? c : Color.FromArgb(255, c));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (!layoutDone) DoLayout();
            Appearance bar = appearance.Peek;
            using (SolidBrush b = new SolidBrush(Or(bar, a => a.BackColor, BackColor))) e.Graphics.FillRectangle(b, ClientRectangle);
            Font baseFont = (bar == null ? null : bar.GetFont(Font)) ?? Font;
            using (Font bold = new Font(baseFont, FontStyle.Bold))
            {
                e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);
                foreach (var part in parts)
                {
                    Rectangle r = part.Item1;
                    UltraExplorerBarGroup g = part.Item2;
                    UltraExplorerBarItem i = part.Item3;
                    if (i == null) DrawHeader(e.Graphics, r, g, bold);
                    else DrawItem(e.Graphics, r, i, baseFont);
                }
                e.Graphics.ResetTransform();
            }
            base.OnPaint(e);
        }

        private void DrawHeader(Graphics g, Rectangle r, UltraExplorerBarGroup group, Font font)
        {
            Appearance look = GroupLook(group, "HeaderAppearance");
            Appearance area = GroupLook(group, "Appearance");
            bool hotNow = hot == group && GroupSettings.HotTracking != DefaultableBoolean.False;
            Color back = Or(look, a => a.BackColor, SystemColors.ActiveCaption);
            Color back2 = Or(look, a => a.BackColor2, back);
            Color fore = Or(look, a => a.ForeColor, SystemColors.ActiveCaptionText);
            if (group.Expanded && group.Items.Count > 0)
            {
                Rectangle body = new Rectangle(r.Left, r.Bottom, r.Width, group.Items.Count * ItemHeight + 8);
                using (SolidBrush b = new SolidBrush(Or(area, a => a.BackColor, SystemColors.Window))) g.FillRectangle(b, body);
                using (Pen p = new Pen(Or(area, a => a.BorderColor, SystemColors.ControlDark))) g.DrawRectangle(p, body.Left, body.Top, body.Width - 1, body.Height - 1);
            }
            using (System.Drawing.Drawing2D.LinearGradientBrush b = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(r.Left, r.Top, Math.Max(1, r.Width), Math.Max(1, r.Height)), back, back2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal))
                g.FillRectangle(b, r);
            int x = r.Left + 6;
            Image img = (area != null ? area.Image : null) ?? (look != null ? look.Image : null);
            if (img != null) { g.DrawImage(img, new Rectangle(x, r.Top + (r.Height - 16) / 2, 16, 16)); x += 20; }
            Rectangle text = new Rectangle(x, r.Top, Math.Max(0, r.Right - x - 20), r.Height);
            TextRenderer.DrawText(g, group.Text ?? "", font, text, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            if (hotNow) using (Pen p = new Pen(fore)) g.DrawRectangle(p, r.Left, r.Top, r.Width - 1, r.Height - 1);
            int cx = r.Right - 12, cy = r.Top + r.Height / 2;
            Point[] arrow = group.Expanded ? new[] { new Point(cx - 4, cy + 2), new Point(cx + 4, cy + 2), new Point(cx, cy - 2) } : new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) };
            using (SolidBrush b = new SolidBrush(fore)) g.FillPolygon(b, arrow);
        }

        private void DrawItem(Graphics g, Rectangle r, UltraExplorerBarItem item, Font font)
        {
            Appearance look = ItemLook(item, "Appearance");
            bool isHot = hot == item;
            bool isActive = item == activeItem;
            Color fore = Or(look, a => a.ForeColor, SystemColors.HotTrack);
            Font f = look == null ? null : look.GetFont(font);
            ItemHotTrackStyle style = item.Settings.HotTrackStyle != ItemHotTrackStyle.Default ? item.Settings.HotTrackStyle : ItemSettings.HotTrackStyle;
            Appearance state = isActive ? ItemLook(item, "ActiveAppearance") : item.Checked ? ItemLook(item, "CheckedAppearance") : isHot ? ItemLook(item, "HotTrackAppearance") : null;
            if ((isHot && style == ItemHotTrackStyle.Cell) || state != null && !state.BackColor.IsEmpty || isActive)
            {
                Color back = Or(state, a => a.BackColor, isActive ? SystemColors.GradientInactiveCaption : SystemColors.GradientActiveCaption);
                using (SolidBrush b = new SolidBrush(back)) g.FillRectangle(b, r);
            }
            fore = Or(state, a => a.ForeColor, isHot && style == ItemHotTrackStyle.HighlightText ? SystemColors.Highlight : fore);
            int x = r.Left + 4;
            Image img = look != null ? look.Image : null;
            if (img != null) { g.DrawImage(img, new Rectangle(x, r.Top + (r.Height - 16) / 2, 16, 16)); x += 20; }
            Font use = f ?? font;
            Font underline = isHot && (style == ItemHotTrackStyle.Underline || style == ItemHotTrackStyle.Default) ? new Font(use, use.Style | FontStyle.Underline) : null;
            TextRenderer.DrawText(g, item.Text ?? "", underline ?? use, new Rectangle(x, r.Top, Math.Max(0, r.Right - x), r.Height), fore, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            if (underline != null) underline.Dispose();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            Changed();
        }

        // ---- mouse -------------------------------------------------------------------------------

        private Tuple<Rectangle, UltraExplorerBarGroup, UltraExplorerBarItem> PartAt(Point client)
        {
            if (!layoutDone) DoLayout();
            Point p = new Point(client.X - AutoScrollPosition.X, client.Y - AutoScrollPosition.Y);
            foreach (var part in parts) if (part.Item1.Contains(p)) return part;
            return null;
        }

        private UIElement HitTest(UIElement root, Point point)
        {
            var part = PartAt(point);
            if (part == null) return null;
            Rectangle shown = part.Item1;
            shown.Offset(AutoScrollPosition);
            GroupAreaUIElement area = new GroupAreaUIElement(root, this, shown, part.Item2);
            if (part.Item3 == null) return area;
            return new ItemUIElementBase(area, this, shown, part.Item3);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            var part = PartAt(e.Location);
            object now = part == null ? null : (object)part.Item3 ?? part.Item2;
            if (now != hot)
            {
                hot = now;
                string tip = part == null ? null : part.Item3 != null ? part.Item3.ToolTipText : part.Item2.ToolTipText;
                toolTip.SetToolTip(this, tip ?? "");
                Cursor = part != null && part.Item3 != null ? Cursors.Hand : Cursors.Default;
                Invalidate();
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            if (hot != null) { hot = null; Invalidate(); }
            base.OnMouseLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (CanFocus) Focus();
            base.OnMouseDown(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            var part = PartAt(e.Location);
            if (part == null) return;
            if (part.Item3 == null)
            {
                activeGroup = part.Item2;
                part.Item2.Expanded = !part.Item2.Expanded;
                return;
            }
            ActiveItem = part.Item3;
            ItemClick?.Invoke(this, new ItemEventArgs(part.Item3));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) toolTip.Dispose();
            base.Dispose(disposing);
        }
    }
}
