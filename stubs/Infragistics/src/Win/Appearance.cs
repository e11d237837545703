// Stand-in for Infragistics.Win Appearance and FontData: colour, image, alignment and font settings that the controls apply to their WinForms parts.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class Appearance
    {
        private Color backColor = Color.Empty, backColor2 = Color.Empty, foreColor = Color.Empty, borderColor = Color.Empty, borderColor2 = Color.Empty;
        private Image image;
        private HAlign textHAlign = HAlign.Default;
        private VAlign textVAlign = VAlign.Default;
        private FontData fontData;

        /// <summary>Raised whenever a setting changes, so the control that shows this appearance can apply it again.</summary>
        internal event EventHandler Changed;

        public Appearance() { }

        internal void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public Color BackColor { get { return backColor; } set { backColor = value; OnChanged(); } }
        public Color BackColor2 { get { return backColor2; } set { backColor2 = value; OnChanged(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; OnChanged(); } }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; OnChanged(); } }
        public Color BorderColor2 { get { return borderColor2; } set { borderColor2 = value; OnChanged(); } }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public Image Image { get { return image; } set { image = value; OnChanged(); } }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public HAlign TextHAlign { get { return textHAlign; } set { textHAlign = value; OnChanged(); } }
        public VAlign TextVAlign { get { return textVAlign; } set { textVAlign = value; OnChanged(); } }
        public TextTrimming TextTrimming { get; set; }

        public string TextHAlignAsString
        {
            get { return TextHAlign.ToString(); }
            set { TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value, true); }
        }

        public string TextVAlignAsString
        {
            get { return TextVAlign.ToString(); }
            set { TextVAlign = (VAlign)Enum.Parse(typeof(VAlign), value, true); }
        }

        public FontData FontData
        {
            get
            {
                if (fontData == null) fontData = new FontData(this);
                return fontData;
            }
        }

        /// <summary>The font this appearance asks for, built on the given font; null when it asks for nothing.</summary>
        internal Font GetFont(Font baseFont)
        {
            if (fontData == null || !fontData.IsSet) return null;
            Font f = baseFont ?? Control.DefaultFont;
            FontStyle style = f.Style;
            style = Apply(style, FontStyle.Bold, fontData.Bold);
            style = Apply(style, FontStyle.Italic, fontData.Italic);
            style = Apply(style, FontStyle.Underline, fontData.Underline);
            string name = string.IsNullOrEmpty(fontData.Name) ? f.FontFamily.Name : fontData.Name;
            float size = fontData.SizeInPoints > 0 ? fontData.SizeInPoints : f.SizeInPoints;
            try { return new Font(name, size, style); }
            catch (ArgumentException) { return new Font(f.FontFamily, size, style); }
        }

        private static FontStyle Apply(FontStyle style, FontStyle flag, DefaultableBoolean value)
        {
            if (value == DefaultableBoolean.True) return style | flag;
            if (value == DefaultableBoolean.False) return style & ~flag;
            return style;
        }

        internal ContentAlignment GetContentAlignment(ContentAlignment fallback)
        {
            int col = textHAlign == HAlign.Center ? 1 : textHAlign == HAlign.Right ? 2 : textHAlign == HAlign.Left ? 0 : -1;
            int row = textVAlign == VAlign.Middle ? 1 : textVAlign == VAlign.Bottom ? 2 : textVAlign == VAlign.Top ? 0 : -1;
            if (col < 0 && row < 0) return fallback;
            int fcol = 0, frow = 1;
            switch (fallback)
            {
                case ContentAlignment.TopCenter: case ContentAlignment.MiddleCenter: case ContentAlignment.BottomCenter: fcol = 1; break;
                case ContentAlignment.TopRight: case ContentAlignment.MiddleRight: case ContentAlignment.BottomRight: fcol = 2; break;
            }
            switch (fallback)
            {
                case ContentAlignment.TopLeft: case ContentAlignment.TopCenter: case ContentAlignment.TopRight: frow = 0; break;
                case ContentAlignment.BottomLeft: case ContentAlignment.BottomCenter: case ContentAlignment.BottomRight: frow = 2; break;
            }
            if (col < 0) col = fcol;
            if (row < 0) row = frow;
            return (ContentAlignment)(1 << (row * 4 + col));
        }

        /// <summary>Sets the colours and font of a plain WinForms control from this appearance.</summary>
        internal void ApplyTo(Control control)
        {
            if (control == null) return;
            if (!backColor.IsEmpty) { try { control.BackColor = backColor; } catch (ArgumentException) { control.BackColor = Color.FromArgb(255, backColor); } }
            if (!foreColor.IsEmpty) control.ForeColor = foreColor;
            Font f = GetFont(control.Font);
            if (f != null) control.Font = f;
        }
    }

    public class FontData
    {
        private readonly Appearance owner;
        private DefaultableBoolean bold, italic, underline;
        private string name;
        private float sizeInPoints;

        internal FontData(Appearance owner) { this.owner = owner; }

        internal bool IsSet { get { return bold != DefaultableBoolean.Default || italic != DefaultableBoolean.Default || underline != DefaultableBoolean.Default || !string.IsNullOrEmpty(name) || sizeInPoints > 0; } }

        public DefaultableBoolean Bold { get { return bold; } set { bold = value; owner.OnChanged(); } }
        public DefaultableBoolean Italic { get { return italic; } set { italic = value; owner.OnChanged(); } }
        public DefaultableBoolean Underline { get { return underline; } set { underline = value; owner.OnChanged(); } }
        public string Name { get { return name; } set { name = value; owner.OnChanged(); } }
        public float SizeInPoints { get { return sizeInPoints; } set { sizeInPoints = value; owner.OnChanged(); } }
    }

    /// <summary>Holds lazily made appearances by name and tells the owner when one of them changes.</summary>
    internal class AppearanceSet
    {
        private readonly System.Collections.Generic.Dictionary<string, Appearance> items = new System.Collections.Generic.Dictionary<string, Appearance>();
        private readonly Action changed;

        internal AppearanceSet(Action changed) { this.changed = changed; }

        internal bool Has(string name) { return items.ContainsKey(name); }

        internal Appearance Peek(string name)
        {
            Appearance a;
            return items.TryGetValue(name, out a) ? a : null;
        }

        internal Appearance Get(string name)
        {
            Appearance a;
            if (!items.TryGetValue(name, out a)) { a = new Appearance(); Attach(name, a); }
            return a;
        }

        internal void Set(string name, Appearance value)
        {
            Appearance old;
            if (items.TryGetValue(name, out old)) old.Changed -= OnChanged;
            if (value == null) items.Remove(name); else Attach(name, value);
            changed?.Invoke();
        }

        private void Attach(string name, Appearance a)
        {
            items[name] = a;
            a.Changed -= OnChanged;
            a.Changed += OnChanged;
        }

        private void OnChanged(object sender, EventArgs e) { changed?.Invoke(); }
    }
}

namespace Infragistics.Win
{
    /// <summary>The Appearance property of a control: applied to the control whenever it or one of its settings changes.</summary>
    internal class AppearanceProperty
    {
        private readonly Control control;
        private readonly Action<Appearance> apply;
        private Appearance value;

        internal AppearanceProperty(Control control) : this(control, null) { }

        internal AppearanceProperty(Control control, Action<Appearance> apply)
        {
            this.control = control;
            this.apply = apply ?? (a => a.ApplyTo(control));
        }

        internal Appearance Peek { get { return value; } }

        internal Appearance Value
        {
            get
            {
                if (value == null) Set(new Appearance());
                return value;
            }
            set { Set(value); }
        }

        private void Set(Appearance a)
        {
            if (value != null) value.Changed -= OnChanged;
            value = a;
            if (value != null) { value.Changed += OnChanged; apply(value); }
            control.Invalidate();
        }

        private void OnChanged(object sender, EventArgs e)
        {
            apply(value);
            control.Invalidate();
        }
    }
}
