// Stand-in for SpiceLogic.WinHTMLEditor.WinForm.WinFormHtmlEditor (SpiceLogic WinForms HTML Editor),
// whose WYSIWYG view needs Internet Explorer's browser control. Here the body HTML is edited as
// source text in a multi-line text box; BodyHtml sets and returns that text. The toolbars carry the
// editor's buttons: Bold, Italic, Underline, StrikeThrough, SuperScript and Subscript wrap the
// selected text in their tags, Cut, Copy, Paste and Undo act on the text box, New empties it.
// Not done: the rendered view, the other buttons (open, save, print, spell check, search, images,
// links, tables, colours, fonts, lists, alignment), the tag navigator footer, FTP upload of
// resources and spell checking (their options are only kept).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SpiceLogic.WinHTMLEditor.WinForm
{
    public class WinFormHtmlEditor : UserControl
    {
        private readonly TextBox textBox = new TextBox();

        public WinFormHtmlEditor()
        {
            textBox.Multiline = true;
            textBox.AcceptsReturn = true;
            textBox.AcceptsTab = true;
            textBox.ScrollBars = ScrollBars.Both;
            textBox.WordWrap = false;
            textBox.Dock = DockStyle.Fill;
            Toolbar1.Dock = DockStyle.Top;
            Toolbar2.Dock = DockStyle.Top;
            ToolbarFooter.Dock = DockStyle.Bottom;
            Controls.Add(textBox);
            Controls.Add(ToolbarFooter);
            Controls.Add(Toolbar2);
            Controls.Add(Toolbar1);

            BtnBold.Click += (s, e) => WrapSelection("b");
            BtnItalic.Click += (s, e) => WrapSelection("i");
            BtnUnderline.Click += (s, e) => WrapSelection("u");
            BtnStrikeThrough.Click += (s, e) => WrapSelection("s");
            BtnSuperScript.Click += (s, e) => WrapSelection("sup");
            BtnSubscript.Click += (s, e) => WrapSelection("sub");
            BtnCut.Click += (s, e) => textBox.Cut();
            BtnCopy.Click += (s, e) => textBox.Copy();
            BtnPaste.Click += (s, e) => textBox.Paste();
            BtnFormatUndo.Click += (s, e) => textBox.Undo();
            BtnNew.Click += (s, e) => textBox.Clear();
        }

        private void WrapSelection(string tag)
        {
            textBox.SelectedText = "<" + tag + ">" + textBox.SelectedText + "</" + tag + ">";
        }

        // The HTML inside the body element.
        public string BodyHtml
        {
            get { return textBox.Text; }
            set { textBox.Text = value ?? ""; }
        }

        public ContextMenuStrip EditorContextMenuStrip
        {
            get { return textBox.ContextMenuStrip; }
            set { textBox.ContextMenuStrip = value; }
        }

        public ContextMenuStrip ToolbarContextMenuStrip
        {
            get { return Toolbar1.ContextMenuStrip; }
            set { Toolbar1.ContextMenuStrip = value; Toolbar2.ContextMenuStrip = value; }
        }

        public string HeaderStyleContentElementID { get; set; }
        public bool z__ignore { get; set; }
        public new HScrollProperties HorizontalScroll { get; set; }
        public new VScrollProperties VerticalScroll { get; set; }

        public EditorOptions Options { get; } = new EditorOptions();
        public SpellCheckOptions SpellCheckOptions { get; } = new SpellCheckOptions();

        public ToolStrip Toolbar1 { get; } = new ToolStrip();
        public ToolStrip Toolbar2 { get; } = new ToolStrip();
        public ToolStrip ToolbarFooter { get; } = new ToolStrip();

        public ToolStripButton BtnAlignCenter { get; } = new ToolStripButton();
        public ToolStripButton BtnAlignLeft { get; } = new ToolStripButton();
        public ToolStripButton BtnAlignRight { get; } = new ToolStripButton();
        public ToolStripButton BtnBodyStyle { get; } = new ToolStripButton();
        public ToolStripButton BtnBold { get; } = new ToolStripButton();
        public ToolStripButton BtnCopy { get; } = new ToolStripButton();
        public ToolStripButton BtnCut { get; } = new ToolStripButton();
        public ToolStripButton BtnFontColor { get; } = new ToolStripButton();
        public ToolStripButton BtnFormatRedo { get; } = new ToolStripButton();
        public ToolStripButton BtnFormatReset { get; } = new ToolStripButton();
        public ToolStripButton BtnFormatUndo { get; } = new ToolStripButton();
        public ToolStripButton BtnHighlightColor { get; } = new ToolStripButton();
        public ToolStripButton BtnHorizontalRule { get; } = new ToolStripButton();
        public ToolStripButton BtnHyperlink { get; } = new ToolStripButton();
        public ToolStripButton BtnImage { get; } = new ToolStripButton();
        public ToolStripButton BtnIndent { get; } = new ToolStripButton();
        public ToolStripButton BtnInsertYouTubeVideo { get; } = new ToolStripButton();
        public ToolStripButton BtnItalic { get; } = new ToolStripButton();
        public ToolStripButton BtnNew { get; } = new ToolStripButton();
        public ToolStripButton BtnOpen { get; } = new ToolStripButton();
        public ToolStripButton BtnOrderedList { get; } = new ToolStripButton();
        public ToolStripButton BtnOutdent { get; } = new ToolStripButton();
        public ToolStripButton BtnPaste { get; } = new ToolStripButton();
        public ToolStripButton BtnPasteFromMSWord { get; } = new ToolStripButton();
        public ToolStripButton BtnPrint { get; } = new ToolStripButton();
        public ToolStripButton BtnSave { get; } = new ToolStripButton();
        public ToolStripButton BtnSearch { get; } = new ToolStripButton();
        public ToolStripButton BtnSpellCheck { get; } = new ToolStripButton();
        public ToolStripButton BtnStrikeThrough { get; } = new ToolStripButton();
        public ToolStripButton BtnSubscript { get; } = new ToolStripButton();
        public ToolStripButton BtnSuperScript { get; } = new ToolStripButton();
        public ToolStripButton BtnSymbol { get; } = new ToolStripButton();
        public ToolStripButton BtnTable { get; } = new ToolStripButton();
        public ToolStripButton BtnUnderline { get; } = new ToolStripButton();
        public ToolStripButton BtnUnOrderedList { get; } = new ToolStripButton();

        public ToolStripComboBox CmbFontName { get; } = new ToolStripComboBox();
        public ToolStripComboBox CmbFontSize { get; } = new ToolStripComboBox();
        public ToolStripComboBox CmbTitleInsert { get; } = new ToolStripComboBox();

        public ToolStripSeparator ToolStripSeparator1 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator2 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator3 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator4 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator5 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator6 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator7 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator8 { get; } = new ToolStripSeparator();
        public ToolStripSeparator ToolStripSeparator9 { get; } = new ToolStripSeparator();
    }
}
