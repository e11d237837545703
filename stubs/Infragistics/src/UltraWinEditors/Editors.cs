// Stand-in for the Infragistics editor controls (UltraTextEditor, UltraComboEditor, UltraControlContainerEditor, UltraMaskedEdit, UltraCalendarCombo, UltraFormattedTextEditor) on the WinForms text box, combo box, masked text box and date picker.
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        private UIElementBorderStyle borderStyle;

        public new UIElementBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; base.BorderStyle = BorderStyles.ToWinForms(value, System.Windows.Forms.BorderStyle.Fixed3D); }
        }

        public ScrollBars Scrollbars { get { return ScrollBars; } set { ScrollBars = value; } }

        /// <summary>The editor is drawn by WinForms either way; the value is kept.</summary>
        public DefaultableBoolean UseOsThemes { get; set; }

        public void BeginInit() { }

        public void EndInit() { }
    }

    public class UltraComboEditor : ComboBox, ISupportInitialize
    {
        private readonly AppearanceProperty appearance;

        public UltraComboEditor()
        {
            appearance = new AppearanceProperty(this);
            SelectedIndexChanged += (s, e) => OnValueChanged(EventArgs.Empty);
        }

        public event EventHandler ValueChanged;

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        /// <summary>Reads the items from DataSource again.</summary>
        public void DataBind()
        {
            object source = DataSource;
            string display = DisplayMember, value = ValueMember;
            DataSource = null;
            DataSource = source;
            DisplayMember = display;
            if (!string.IsNullOrEmpty(value)) ValueMember = value;
        }

        /// <summary>The chosen entry as value and text.</summary>
        public new ValueListItem SelectedItem
        {
            get
            {
                if (SelectedIndex < 0) return null;
                object item = base.SelectedItem;
                ValueListItem vli = item as ValueListItem;
                if (vli != null) return vli;
                object value = DataSource != null && !string.IsNullOrEmpty(ValueMember) ? SelectedValue : item;
                return new ValueListItem(value, GetItemText(item));
            }
        }

        protected virtual void OnValueChanged(EventArgs e) { ValueChanged?.Invoke(this, e); }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (DropDownStyle != ComboBoxStyle.DropDownList && SelectedIndex < 0) OnValueChanged(e);
        }

        public void BeginInit() { }

        public void EndInit() { }
    }

    /// <summary>Hosts a control as a grid cell's editor; the grid edits with the EditingControl's settings (multiline, password character).</summary>
    public class UltraControlContainerEditor : Component
    {
        public UltraControlContainerEditor() { }

        public UltraControlContainerEditor(IContainer container) { if (container != null) container.Add(this); }

        public Control EditingControl { get; set; }

        public Control RenderingControl { get; set; }
    }
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
    public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth, IncludeLiteralsWithPadding }

    public class UltraMaskedEdit : MaskedTextBox, ISupportInitialize
    {
        private string inputMask = "";

        /// <summary>The mask; h, m, s, d, y, M and # stand for digits.</summary>
        public string InputMask
        {
            get { return inputMask; }
            set
            {
                inputMask = value ?? "";
                StringBuilder sb = new StringBuilder();
                foreach (char c in inputMask) sb.Append("hmsdyMH#n".IndexOf(c) >= 0 ? '0' : c);
                Mask = sb.ToString();
            }
        }

        public MaskMode DataMode
        {
            get { return TextMaskFormat == MaskFormat.IncludePromptAndLiterals ? MaskMode.IncludeBoth : TextMaskFormat == MaskFormat.IncludeLiterals ? MaskMode.IncludeLiterals : TextMaskFormat == MaskFormat.IncludePrompt ? MaskMode.IncludePromptChars : MaskMode.Raw; }
            set
            {
                TextMaskFormat = value == MaskMode.IncludeBoth ? MaskFormat.IncludePromptAndLiterals
                    : value == MaskMode.IncludePromptChars ? MaskFormat.IncludePrompt
                    : value == MaskMode.Raw ? MaskFormat.ExcludePromptAndLiterals : MaskFormat.IncludeLiterals;
            }
        }

        public void BeginInit() { }

        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinSchedule
{
    public class UltraCalendarCombo : DateTimePicker, ISupportInitialize
    {
        /// <summary>A .NET date format string, shown in the box.</summary>
        public new string Format
        {
            get { return CustomFormat; }
            set { CustomFormat = value; base.Format = string.IsNullOrEmpty(value) ? DateTimePickerFormat.Short : DateTimePickerFormat.Custom; }
        }

        public DefaultableBoolean UseFlatMode { get; set; }

        public DefaultableBoolean UseOsThemes { get; set; }

        public void BeginInit() { }

        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinScrollBar
{
    public enum ScrollBarViewStyle { Default, Standard, Office2007, VisualStudio2005Toolbox }
}

namespace Infragistics.Win.FormattedLinkLabel
{
    public class ScrollBarLook
    {
        /// <summary>WinForms scroll bars are drawn; the value is kept.</summary>
        public Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle ViewStyle { get; set; }
    }

    /// <summary>Shows and edits its text; the stand-in keeps formatting markup as plain text.</summary>
    public class UltraFormattedTextEditor : TextBox, ISupportInitialize
    {
        private readonly AppearanceProperty appearance;

        public UltraFormattedTextEditor()
        {
            appearance = new AppearanceProperty(this);
            Multiline = true;
            ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            ScrollBarLook = new ScrollBarLook();
        }

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        public ScrollBarLook ScrollBarLook { get; private set; }

        public object Value { get { return Text; } set { Text = value == null ? "" : value.ToString(); } }

        public void BeginInit() { }

        public void EndInit() { }
    }
}
