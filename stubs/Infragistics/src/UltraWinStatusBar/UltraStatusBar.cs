// Stand-in for the Infragistics UltraWinStatusBar UltraStatusBar: a bar docked at the bottom that draws its panels (text panels and the list of MDI child windows).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Default, Fixed, Adjustable, Automatic, Spring }

    public enum PanelStyle { Default, Text, MDIList, Date, Time, Progress }

    public class UltraStatusPanel
    {
        private string text = "";
        private int width = 100;
        private bool visible = true;
        private PanelSizingMode sizingMode;
        private PanelStyle style;
        private Appearance appearance;

        internal UltraStatusBar Bar { get; set; }

        private void Changed() { if (Bar != null) Bar.Invalidate(); }

        public string Key { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; Changed(); } }
        public string ToolTipText { get; set; }
        public int Width { get { return width; } set { width = value; Changed(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }
        public PanelSizingMode SizingMode { get { return sizingMode; } set { sizingMode = value; Changed(); } }
        public PanelStyle Style { get { return style; } set { style = value; Changed(); } }
        public UIElementBorderStyle BorderStyle { get; set; }

        public Appearance Appearance
        {
            get { return appearance ?? (appearance = new Appearance()); }
            set { appearance = value; Changed(); }
        }

        internal Appearance PeekAppearance { get { return appearance; } }
    }

    public class PanelsCollection : IEnumerable
    {
        private readonly UltraStatusBar bar;
        private readonly List<UltraStatusPanel> panels = new List<UltraStatusPanel>();

        internal PanelsCollection(UltraStatusBar bar) { this.bar = bar; }

        public int Count { get { return panels.Count; } }

        public UltraStatusPanel this[int index] { get { return panels[index]; } }

        public UltraStatusPanel this[string key]
        {
            get
            {
                UltraStatusPanel p = panels.Find(x => x.Key == key);
                if (p == null) throw new ArgumentException("No panel with the key '" + key + "'.", "key");
                return p;
            }
        }

        public void AddRange(UltraStatusPanel[] items)
        {
            foreach (UltraStatusPanel p in items) { p.Bar = bar; panels.Add(p); }
            bar.Invalidate();
        }

        public IEnumerator GetEnumerator() { return panels.ToArray().GetEnumerator(); }
    }

    public class UltraStatusBar : Control, ISupportInitialize
    {
        private readonly AppearanceProperty appearance;
        private readonly ToolTip toolTip = new ToolTip();
        private readonly List<Tuple<Rectangle, UltraStatusPanel, Form>> parts = new List<Tuple<Rectangle, UltraStatusPanel, Form>>();
        private Form host;

        public UltraStatusBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Dock = DockStyle.Bottom;
            Height = 23;
            Panels = new PanelsCollection(this);
            appearance = new AppearanceProperty(this, a => Invalidate());
        }

        public PanelsCollection Panels { get; private set; }

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        public UIElementBorderStyle BorderStyle { get; set; }

        public DefaultableBoolean UseOsThemes { get; set; }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (host != null) host.MdiChildActivate -= OnMdiChildActivate;
            host = FindForm();
            if (host != null) host.MdiChildActivate += OnMdiChildActivate;
        }

        private void OnMdiChildActivate(object sender, EventArgs e) { Invalidate(); }

        private int NaturalWidth(Graphics g, UltraStatusPanel p)
        {
            if (p.Style == PanelStyle.MDIList) return 0;
            if (p.SizingMode == PanelSizingMode.Automatic) return TextRenderer.MeasureText(g, p.Text, Font).Width + 12;
            return p.Width;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Appearance a = appearance.Peek;
            Color back = a != null && !a.BackColor.IsEmpty ? Color.FromArgb(255, a.BackColor) : SystemColors.Control;
            Color fore = a != null && !a.ForeColor.IsEmpty ? a.ForeColor : SystemColors.ControlText;
            Font font = (a == null ? null : a.GetFont(Font)) ?? Font;
            using (SolidBrush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, ClientRectangle);
            parts.Clear();
            List<UltraStatusPanel> shown = new List<UltraStatusPanel>();
            foreach (UltraStatusPanel p in Panels) if (p.Visible) shown.Add(p);
            int fixedWidth = 0, springs = 0;
            foreach (UltraStatusPanel p in shown)
            {
                if (p.SizingMode == PanelSizingMode.Spring) springs++;
                else fixedWidth += NaturalWidth(e.Graphics, p) + 2;
            }
            int springWidth = springs == 0 ? 0 : Math.Max(20, (ClientSize.Width - 4 - fixedWidth) / springs);
            int x = 2;
            foreach (UltraStatusPanel p in shown)
            {
                int w = p.SizingMode == PanelSizingMode.Spring ? springWidth : NaturalWidth(e.Graphics, p);
                Rectangle r = new Rectangle(x, 2, w, ClientSize.Height - 4);
                x += w + 2;
                Appearance pa = p.PeekAppearance;
                Color pf = pa != null && !pa.ForeColor.IsEmpty ? pa.ForeColor : fore;
                if (pa != null && !pa.BackColor.IsEmpty) using (SolidBrush b = new SolidBrush(Color.FromArgb(255, pa.BackColor))) e.Graphics.FillRectangle(b, r);
                ControlPaint.DrawBorder3D(e.Graphics, r, Border3DStyle.SunkenOuter);
                if (p.Style == PanelStyle.MDIList) DrawWindowList(e.Graphics, r, p, font, pf);
                else
                {
                    parts.Add(Tuple.Create(r, p, (Form)null));
                    TextRenderer.DrawText(e.Graphics, p.Text, font, Rectangle.Inflate(r, -3, 0), pf, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
                }
            }
            base.OnPaint(e);
        }

        private void DrawWindowList(Graphics g, Rectangle r, UltraStatusPanel p, Font font, Color fore)
        {
            Form f = FindForm();
            if (f == null || !f.IsMdiContainer) return;
            int x = r.Left + 2;
            foreach (Form child in f.MdiChildren)
            {
                int w = Math.Min(160, TextRenderer.MeasureText(g, child.Text, font).Width + 12);
                if (x + w > r.Right) break;
                Rectangle b = new Rectangle(x, r.Top + 1, w, r.Height - 2);
                bool active = f.ActiveMdiChild == child;
                ControlPaint.DrawButton(g, b, active ? ButtonState.Pushed : ButtonState.Normal);
                TextRenderer.DrawText(g, child.Text, font, b, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis);
                parts.Add(Tuple.Create(b, p, child));
                x += w + 2;
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            foreach (var part in parts)
            {
                if (part.Item3 == null || !part.Item1.Contains(e.Location)) continue;
                Form child = part.Item3;
                if (child.WindowState == FormWindowState.Minimized) child.WindowState = FormWindowState.Normal;
                child.Activate();
                return;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            foreach (var part in parts)
                if (part.Item1.Contains(e.Location))
                {
                    string tip = part.Item3 != null ? part.Item3.Text : part.Item2.ToolTipText;
                    if (toolTip.GetToolTip(this) != (tip ?? "")) toolTip.SetToolTip(this, tip ?? "");
                    return;
                }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                toolTip.Dispose();
                if (host != null) host.MdiChildActivate -= OnMdiChildActivate;
            }
            base.Dispose(disposing);
        }
    }
}
