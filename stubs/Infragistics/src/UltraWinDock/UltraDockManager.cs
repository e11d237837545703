// Stand-in for the Infragistics UltraWinDock dock manager: the designer's docking areas and windows become panels docked to the form, with a splitter edge that resizes the area.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
    public enum DockedLocation { Floating, DockedLeft, DockedRight, DockedTop, DockedBottom }

    public enum DockedState { Docked, Floating }

    public class PaneSettings
    {
        private readonly DockablePaneBase pane;
        private DefaultableBoolean showCaption;

        internal PaneSettings(DockablePaneBase pane) { this.pane = pane; }

        /// <summary>Panes are never closed, floated or pinned by the stand-in; the values are kept.</summary>
        public DefaultableBoolean AllowClose { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowPin { get; set; }

        public DefaultableBoolean ShowCaption { get { return showCaption; } set { showCaption = value; pane.Changed(); } }
    }

    public abstract class DockablePaneBase
    {
        private string text = "";

        protected DockablePaneBase() { Settings = new PaneSettings(this); }

        internal DockAreaPane Area { get; set; }

        public PaneSettings Settings { get; private set; }

        public string Key { get; set; }

        public string Text { get { return text; } set { text = value ?? ""; Changed(); } }

        public DockedState DockedState { get { return DockedState.Docked; } }

        internal virtual void Changed() { }
    }

    public class DockableControlPane : DockablePaneBase
    {
        private Control control;
        private Size size;

        public DockableControlPane() { }

        public DockableControlPane(Guid id, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex) { }

        public Control Control
        {
            get { return control; }
            set { control = value; if (control != null) control.Dock = DockStyle.Fill; Changed(); }
        }

        public Rectangle OriginalControlBounds { get; set; }

        /// <summary>The size of the docking area that shows the pane.</summary>
        public Size Size
        {
            get { return Area != null && Area.DockingArea != null ? Area.Size : size; }
            set { size = value; if (Area != null && Area.DockingArea != null) Area.Size = value; }
        }

        internal override void Changed()
        {
            DockableWindow w = control == null ? null : control.Parent as DockableWindow;
            if (w != null) w.UpdateCaption();
        }
    }

    public class DockablePanesCollection : IEnumerable
    {
        private readonly DockAreaPane area;
        private readonly List<DockablePaneBase> panes = new List<DockablePaneBase>();

        internal DockablePanesCollection(DockAreaPane area) { this.area = area; }

        public int Count { get { return panes.Count; } }

        public DockablePaneBase this[int index] { get { return panes[index]; } }

        public void AddRange(DockablePaneBase[] items)
        {
            foreach (DockablePaneBase p in items) { p.Area = area; panes.Add(p); }
        }

        public IEnumerator GetEnumerator() { return panes.ToArray().GetEnumerator(); }
    }

    public class DockAreaPane
    {
        private Size size;

        public DockAreaPane(DockedLocation location) : this(location, Guid.NewGuid()) { }

        public DockAreaPane(DockedLocation location, Guid id)
        {
            DockedLocation = location;
            Panes = new DockablePanesCollection(this);
        }

        internal UltraDockManager Manager { get; set; }

        public string Key { get; set; }

        public DockedLocation DockedLocation { get; private set; }

        public DockablePanesCollection Panes { get; private set; }

        /// <summary>The docking area on the form that shows this pane's controls.</summary>
        internal WindowDockingArea DockingArea
        {
            get
            {
                if (Manager == null) return null;
                foreach (WindowDockingArea a in Manager.Areas)
                {
                    foreach (DockablePaneBase p in Panes)
                    {
                        DockableControlPane cp = p as DockableControlPane;
                        if (cp != null && cp.Control != null && a.Contains(cp.Control)) return a;
                    }
                }
                foreach (WindowDockingArea a in Manager.Areas) if (a.Dock == UltraDockManager.DockOf(DockedLocation)) return a;
                return null;
            }
        }

        public Size Size
        {
            get
            {
                WindowDockingArea a = DockingArea;
                return a == null ? size : a.PaneSize;
            }
            set
            {
                size = value;
                WindowDockingArea a = DockingArea;
                if (a != null) a.PaneSize = value;
            }
        }
    }

    public class DockAreasCollection : IEnumerable
    {
        private readonly UltraDockManager manager;
        private readonly List<DockAreaPane> areas = new List<DockAreaPane>();

        internal DockAreasCollection(UltraDockManager manager) { this.manager = manager; }

        public int Count { get { return areas.Count; } }

        public DockAreaPane this[int index] { get { return areas[index]; } }

        public DockAreaPane this[string key]
        {
            get
            {
                DockAreaPane a = areas.Find(x => x.Key == key);
                if (a == null) throw new ArgumentException("No dock area with the key '" + key + "'.", "key");
                return a;
            }
        }

        public void AddRange(DockAreaPane[] items)
        {
            foreach (DockAreaPane a in items) { a.Manager = manager; areas.Add(a); }
        }

        public IEnumerator GetEnumerator() { return areas.ToArray().GetEnumerator(); }
    }

    public class UltraDockManager : Component, ISupportInitialize
    {
        private readonly List<WindowDockingArea> dockingAreas = new List<WindowDockingArea>();
        private Appearance splitterBarAppearance;
        private int splitterBarWidth = 4;

        public UltraDockManager() { DockAreas = new DockAreasCollection(this); }

        public UltraDockManager(IContainer container) : this() { if (container != null) container.Add(this); }

        public DockAreasCollection DockAreas { get; private set; }

        public Control HostControl { get; set; }

        public bool CompressUnpinnedTabs { get; set; }

        public Appearance SplitterBarAppearance
        {
            get
            {
                if (splitterBarAppearance == null)
                {
                    splitterBarAppearance = new Appearance();
                    splitterBarAppearance.Changed += (s, e) => Relayout();
                }
                return splitterBarAppearance;
            }
        }

        internal Appearance PeekSplitterBarAppearance { get { return splitterBarAppearance; } }

        public int SplitterBarWidth { get { return splitterBarWidth; } set { splitterBarWidth = Math.Max(0, value); Relayout(); } }

        internal List<WindowDockingArea> Areas { get { return dockingAreas; } }

        internal void Register(WindowDockingArea area)
        {
            if (!dockingAreas.Contains(area)) dockingAreas.Add(area);
        }

        internal void Relayout()
        {
            foreach (WindowDockingArea a in dockingAreas) { a.UpdateSplitter(); a.Invalidate(); }
        }

        internal static DockStyle DockOf(DockedLocation location)
        {
            switch (location)
            {
                case DockedLocation.DockedLeft: return DockStyle.Left;
                case DockedLocation.DockedRight: return DockStyle.Right;
                case DockedLocation.DockedTop: return DockStyle.Top;
                case DockedLocation.DockedBottom: return DockStyle.Bottom;
                default: return DockStyle.None;
            }
        }

        /// <summary>The pane that shows the control, or null.</summary>
        public DockableControlPane PaneFromControl(Control control)
        {
            foreach (DockAreaPane a in DockAreas)
                foreach (DockablePaneBase p in a.Panes)
                {
                    DockableControlPane cp = p as DockableControlPane;
                    if (cp != null && cp.Control == control) return cp;
                }
            return null;
        }

        public void BeginInit() { }

        public void EndInit()
        {
            foreach (DockAreaPane a in DockAreas)
                foreach (DockablePaneBase p in a.Panes)
                {
                    DockableControlPane cp = p as DockableControlPane;
                    if (cp != null) cp.Changed();
                }
            Relayout();
        }
    }

    /// <summary>A panel docked to a side of the form that holds docked windows; its inner edge is a splitter bar.</summary>
    public class WindowDockingArea : Panel
    {
        private UltraDockManager owner;
        private int dragStart = -1, sizeAtStart;

        public WindowDockingArea() { DoubleBuffered = true; }

        public UltraDockManager Owner
        {
            get { return owner; }
            set { owner = value; if (owner != null) owner.Register(this); UpdateSplitter(); }
        }

        private int Bar { get { return owner == null ? 4 : owner.SplitterBarWidth; } }

        internal Size PaneSize
        {
            get { return Dock == DockStyle.Left || Dock == DockStyle.Right ? new Size(Width - Bar, Height) : new Size(Width, Height - Bar); }
            set
            {
                if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = Math.Max(Bar, value.Width + Bar);
                else Height = Math.Max(Bar, value.Height + Bar);
            }
        }

        internal void UpdateSplitter()
        {
            int bar = Bar;
            switch (Dock)
            {
                case DockStyle.Left: Padding = new Padding(0, 0, bar, 0); break;
                case DockStyle.Right: Padding = new Padding(bar, 0, 0, 0); break;
                case DockStyle.Top: Padding = new Padding(0, 0, 0, bar); break;
                case DockStyle.Bottom: Padding = new Padding(0, bar, 0, 0); break;
                default: Padding = Padding.Empty; break;
            }
        }

        protected override void OnDockChanged(EventArgs e)
        {
            base.OnDockChanged(e);
            UpdateSplitter();
        }

        private Rectangle SplitterRect
        {
            get
            {
                int bar = Bar;
                switch (Dock)
                {
                    case DockStyle.Left: return new Rectangle(Width - bar, 0, bar, Height);
                    case DockStyle.Right: return new Rectangle(0, 0, bar, Height);
                    case DockStyle.Top: return new Rectangle(0, Height - bar, Width, bar);
                    case DockStyle.Bottom: return new Rectangle(0, 0, Width, bar);
                    default: return Rectangle.Empty;
                }
            }
        }

        private bool Horizontal { get { return Dock == DockStyle.Left || Dock == DockStyle.Right; } }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle r = SplitterRect;
            if (r.Width <= 0 || r.Height <= 0) return;
            Appearance a = owner == null ? null : owner.PeekSplitterBarAppearance;
            Color c1 = a != null && !a.BackColor.IsEmpty ? Color.FromArgb(255, a.BackColor) : SystemColors.Control;
            Color c2 = a != null && !a.BackColor2.IsEmpty ? Color.FromArgb(255, a.BackColor2) : c1;
            using (System.Drawing.Drawing2D.LinearGradientBrush b = new System.Drawing.Drawing2D.LinearGradientBrush(r, c1, c2, Horizontal ? System.Drawing.Drawing2D.LinearGradientMode.Horizontal : System.Drawing.Drawing2D.LinearGradientMode.Vertical))
                e.Graphics.FillRectangle(b, r);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragStart >= 0)
            {
                int now = PointToScreenAxis(e.Location);
                int delta = now - dragStart;
                if (Dock == DockStyle.Right || Dock == DockStyle.Bottom) delta = -delta;
                int size = Math.Max(Bar + 20, sizeAtStart + delta);
                if (Horizontal) Width = size; else Height = size;
                return;
            }
            Cursor = SplitterRect.Contains(e.Location) ? (Horizontal ? Cursors.VSplit : Cursors.HSplit) : Cursors.Default;
        }

        private int PointToScreenAxis(Point p)
        {
            Point s = PointToScreen(p);
            return Horizontal ? s.X : s.Y;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left || !SplitterRect.Contains(e.Location)) return;
            dragStart = PointToScreenAxis(e.Location);
            sizeAtStart = Horizontal ? Width : Height;
            Capture = true;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            dragStart = -1;
            Capture = false;
        }
    }

    /// <summary>A docked window: fills its docking area and shows the pane's caption above the pane's control.</summary>
    public class DockableWindow : Panel
    {
        private UltraDockManager owner;

        public DockableWindow()
        {
            Dock = DockStyle.Fill;
            DoubleBuffered = true;
        }

        public UltraDockManager Owner { get { return owner; } set { owner = value; UpdateCaption(); } }

        private DockableControlPane Pane
        {
            get
            {
                if (owner == null) return null;
                foreach (Control c in Controls)
                {
                    DockableControlPane p = owner.PaneFromControl(c);
                    if (p != null) return p;
                }
                return null;
            }
        }

        private bool ShowsCaption
        {
            get
            {
                DockableControlPane p = Pane;
                return p != null && p.Settings.ShowCaption != DefaultableBoolean.False;
            }
        }

        internal void UpdateCaption()
        {
            Padding = new Padding(0, ShowsCaption ? Font.Height + 6 : 0, 0, 0);
            Invalidate();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            UpdateCaption();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            DockableControlPane p = Pane;
            if (p == null || Padding.Top == 0) return;
            Rectangle r = new Rectangle(0, 0, ClientSize.Width, Padding.Top);
            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, r);
            TextRenderer.DrawText(e.Graphics, p.Text, Font, Rectangle.Inflate(r, -4, 0), SystemColors.ActiveCaptionText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
        }
    }

    /// <summary>Holds the tabs of unpinned panes; the stand-in never unpins, so it stays empty.</summary>
    public class UnpinnedTabArea : Panel
    {
        public UltraDockManager Owner { get; set; }
    }

    /// <summary>Shows an unpinned pane when its tab is hovered; the stand-in never unpins, so it stays empty.</summary>
    public class AutoHideControl : Panel
    {
        public AutoHideControl() { Visible = false; }

        public UltraDockManager Owner { get; set; }
    }
}
