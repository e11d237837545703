// Stand-in for the Infragistics Misc controls (UltraLabel, UltraExpandableGroupBox and its panel) on WinForms Label and Panel.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraLabel : Label, ISupportInitialize
    {
        private readonly AppearanceProperty appearance;
        private UIElementBorderStyle outer, inner;

        public UltraLabel()
        {
            appearance = new AppearanceProperty(this, a =>
            {
                a.ApplyTo(this);
                TextAlign = a.GetContentAlignment(ContentAlignment.TopLeft);
                if (a.Image != null) { Image = a.Image; ImageAlign = ContentAlignment.MiddleLeft; }
            });
        }

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        public UIElementBorderStyle BorderStyleOuter
        {
            get { return outer; }
            set { outer = value; BorderStyle = BorderStyles.ToWinForms(value, System.Windows.Forms.BorderStyle.None); }
        }

        /// <summary>Drawn as the outer border when no outer border is set.</summary>
        public UIElementBorderStyle BorderStyleInner
        {
            get { return inner; }
            set { inner = value; if (outer == UIElementBorderStyle.Default || outer == UIElementBorderStyle.None) BorderStyle = BorderStyles.ToWinForms(value, System.Windows.Forms.BorderStyle.None); }
        }

        public void BeginInit() { }

        public void EndInit() { }
    }

    /// <summary>The panel inside an expandable group box that holds its controls.</summary>
    public class UltraExpandableGroupBoxPanel : Panel
    {
        public UltraExpandableGroupBoxPanel() { Dock = DockStyle.Fill; }
    }

    /// <summary>A box with a header that folds its content away (leaving only the header) and back.</summary>
    public class UltraExpandableGroupBox : Control, ISupportInitialize
    {
        private readonly AppearanceProperty appearance, contentAreaAppearance, headerAppearance;
        private bool expanded = true;
        private Size expandedSize;

        public UltraExpandableGroupBox()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            appearance = new AppearanceProperty(this, a => { a.ApplyTo(this); Invalidate(); });
            contentAreaAppearance = new AppearanceProperty(this, a => { foreach (Control c in Controls) if (c is UltraExpandableGroupBoxPanel) a.ApplyTo(c); });
            headerAppearance = new AppearanceProperty(this, a => Invalidate());
            Padding = new Padding(2, HeaderHeight, 2, 2);
        }

        public event CancelEventHandler ExpandedStateChanging;
        public event EventHandler ExpandedStateChanged;

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }
        public Appearance ContentAreaAppearance { get { return contentAreaAppearance.Value; } set { contentAreaAppearance.Value = value; } }
        public Appearance HeaderAppearance { get { return headerAppearance.Value; } set { headerAppearance.Value = value; } }

        private int HeaderHeight { get { return Font.Height + 8; } }

        /// <summary>The size of the box while it is expanded.</summary>
        public Size ExpandedSize
        {
            get { return expandedSize.IsEmpty ? Size : expandedSize; }
            set { expandedSize = value; if (expanded) Size = value; }
        }

        public bool Expanded
        {
            get { return expanded; }
            set
            {
                if (value == expanded) return;
                CancelEventArgs e = new CancelEventArgs();
                ExpandedStateChanging?.Invoke(this, e);
                if (e.Cancel) return;
                if (expanded) expandedSize = Size;
                expanded = value;
                foreach (Control c in Controls) c.Visible = value;
                Size = value ? ExpandedSize : new Size(Width, HeaderHeight + 2);
                Invalidate();
                ExpandedStateChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            Padding = new Padding(2, HeaderHeight, 2, 2);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            e.Control.Visible = expanded;
            Appearance a = contentAreaAppearance.Peek;
            if (a != null && e.Control is UltraExpandableGroupBoxPanel) a.ApplyTo(e.Control);
        }

        private Rectangle HeaderRect { get { return new Rectangle(0, 0, ClientSize.Width, HeaderHeight); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            Appearance a = appearance.Peek, h = headerAppearance.Peek;
            Color back = a != null && !a.BackColor.IsEmpty ? Color.FromArgb(255, a.BackColor) : (Parent != null ? Parent.BackColor : SystemColors.Control);
            Color border = a != null && !a.BorderColor.IsEmpty ? a.BorderColor : SystemColors.ControlDark;
            Color fore = h != null && !h.ForeColor.IsEmpty ? h.ForeColor : (a != null && !a.ForeColor.IsEmpty ? a.ForeColor : SystemColors.ControlText);
            using (SolidBrush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, ClientRectangle);
            Rectangle header = HeaderRect;
            if (h != null && !h.BackColor.IsEmpty) using (SolidBrush b = new SolidBrush(Color.FromArgb(255, h.BackColor))) e.Graphics.FillRectangle(b, header);
            int cx = 10, cy = header.Height / 2;
            Point[] glyph = expanded ? new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 3) } : new[] { new Point(cx - 2, cy - 4), new Point(cx - 2, cy + 4), new Point(cx + 3, cy) };
            using (SolidBrush b = new SolidBrush(fore)) e.Graphics.FillPolygon(b, glyph);
            TextRenderer.DrawText(e.Graphics, Text, Font, new Rectangle(20, 0, Math.Max(0, header.Width - 22), header.Height), fore, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            using (Pen p = new Pen(border))
            {
                if (expanded) e.Graphics.DrawRectangle(p, 0, header.Height / 2, ClientSize.Width - 1, ClientSize.Height - header.Height / 2 - 1);
                else e.Graphics.DrawLine(p, 20 + TextRenderer.MeasureText(Text, Font).Width + 4, cy, ClientSize.Width - 1, cy);
            }
            if (Focused) ControlPaint.DrawFocusRectangle(e.Graphics, new Rectangle(18, 2, Math.Min(header.Width - 20, TextRenderer.MeasureText(Text, Font).Width + 4), header.Height - 4));
            base.OnPaint(e);
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button == MouseButtons.Left && HeaderRect.Contains(e.Location)) Expanded = !Expanded;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Space) Expanded = !Expanded;
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }

        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
    }
}

namespace Infragistics.Win.UltraActivityIndicator
{
    public enum MarqueeAnimationStyle { Continuous, BounceBack }

    /// <summary>A strip with a marker that moves while AnimationEnabled is set.</summary>
    public class UltraActivityIndicator : Control, ISupportInitialize
    {
        private readonly Timer timer = new Timer();
        private readonly AppearanceProperty appearance, marqueeFillAppearance;
        private bool animationEnabled;
        private int position, direction = 1, markerWidth = 60;

        public UltraActivityIndicator()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            appearance = new AppearanceProperty(this, a => Invalidate());
            marqueeFillAppearance = new AppearanceProperty(this, a => Invalidate());
            timer.Interval = 50;
            timer.Tick += (s, e) => Step();
        }

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }
        public Appearance MarqueeFillAppearance { get { return marqueeFillAppearance.Value; } set { marqueeFillAppearance.Value = value; } }
        public MarqueeAnimationStyle MarqueeAnimationStyle { get; set; }
        public int MarqueeMarkerWidth { get { return markerWidth; } set { markerWidth = Math.Max(1, value); Invalidate(); } }
        public DefaultableBoolean UseFlatMode { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }

        /// <summary>Milliseconds between two steps of the marker.</summary>
        public int AnimationSpeed { get { return timer.Interval; } set { timer.Interval = Math.Max(1, value); } }

        public bool AnimationEnabled
        {
            get { return animationEnabled; }
            set { animationEnabled = value; UpdateTimer(); }
        }

        public void BeginInit() { }

        public void EndInit() { }

        private void UpdateTimer() { timer.Enabled = animationEnabled && Visible && IsHandleCreated; }

        protected override void OnVisibleChanged(EventArgs e) { base.OnVisibleChanged(e); UpdateTimer(); }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); UpdateTimer(); }

        protected override void OnHandleDestroyed(EventArgs e) { timer.Enabled = false; base.OnHandleDestroyed(e); }

        private void Step()
        {
            int step = Math.Max(2, Width / 50);
            position += step * direction;
            if (MarqueeAnimationStyle == MarqueeAnimationStyle.BounceBack)
            {
                if (position + markerWidth >= Width) { position = Math.Max(0, Width - markerWidth); direction = -1; }
                else if (position <= 0) { position = 0; direction = 1; }
            }
            else if (position > Width) position = -markerWidth;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Appearance a = appearance.Peek, m = marqueeFillAppearance.Peek;
            Color back = a != null && !a.BackColor.IsEmpty ? Color.FromArgb(255, a.BackColor) : SystemColors.Control;
            Color fill = m != null && !m.BackColor.IsEmpty ? Color.FromArgb(255, m.BackColor) : SystemColors.Highlight;
            using (SolidBrush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, ClientRectangle);
            if (animationEnabled) using (SolidBrush b = new SolidBrush(fill)) e.Graphics.FillRectangle(b, new Rectangle(position, 0, markerWidth, Height));
            base.OnPaint(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
