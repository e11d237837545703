using bradavel.windows.forms.foundation;

namespace bradavel.windows.forms
{
    partial class frmHTMLEditor : frmStandard
    {
        private SpiceLogic.WinHTMLEditor.WinForm.WinFormHtmlEditor WinFormHtmlEditor_Editor;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmHTMLEditor));
            SpiceLogic.HtmlEditorControl.Domain.DesignTime.DictionaryFileInfo dictionaryFileInfo1 = new SpiceLogic.HtmlEditorControl.Domain.DesignTime.DictionaryFileInfo();
            this.WinFormHtmlEditor_Editor = new SpiceLogic.WinHTMLEditor.WinForm.WinFormHtmlEditor();
            this.WinFormHtmlEditor_Editor.Toolbar1.SuspendLayout();
            this.WinFormHtmlEditor_Editor.Toolbar2.SuspendLayout();
            this.WinFormHtmlEditor_Editor.SuspendLayout();
            this.SuspendLayout();
            // 
            // WinFormHtmlEditor_Editor
            // 
            this.WinFormHtmlEditor_Editor.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.WinFormHtmlEditor_Editor.AutoScrollMargin = new System.Drawing.Size(0, 0);
            this.WinFormHtmlEditor_Editor.AutoScrollMinSize = new System.Drawing.Size(0, 0);
            this.WinFormHtmlEditor_Editor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnAlignCenter.Image")));
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.Name = "_factoryBtnAlignCenter";
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.Size = new System.Drawing.Size(26, 26);
            this.WinFormHtmlEditor_Editor.BtnAlignCenter.Text = "Align Centre";
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnAlignLeft.Image")));
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.Name = "_factoryBtnAlignLeft";
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.Size = new System.Drawing.Size(26, 26);
            this.WinFormHtmlEditor_Editor.BtnAlignLeft.Text = "Align Left";
            this.WinFormHtmlEditor_Editor.BtnAlignRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnAlignRight.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnAlignRight.Image")));
            this.WinFormHtmlEditor_Editor.BtnAlignRight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnAlignRight.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnAlignRight.Name = "_factoryBtnAlignRight";
            this.WinFormHtmlEditor_Editor.BtnAlignRight.Size = new System.Drawing.Size(26, 26);
            this.WinFormHtmlEditor_Editor.BtnAlignRight.Text = "Align Right";
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnBodyStyle.Image")));
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.Name = "_factoryBtnBodyStyle";
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnBodyStyle.Text = "Document Style ";
            this.WinFormHtmlEditor_Editor.BtnBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnBold.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnBold.Image")));
            this.WinFormHtmlEditor_Editor.BtnBold.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnBold.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnBold.Name = "_factoryBtnBold";
            this.WinFormHtmlEditor_Editor.BtnBold.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnBold.Text = "Bold";
            this.WinFormHtmlEditor_Editor.BtnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnCopy.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnCopy.Image")));
            this.WinFormHtmlEditor_Editor.BtnCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnCopy.Name = "_factoryBtnCopy";
            this.WinFormHtmlEditor_Editor.BtnCopy.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnCopy.Text = "Copy";
            this.WinFormHtmlEditor_Editor.BtnCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnCut.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnCut.Image")));
            this.WinFormHtmlEditor_Editor.BtnCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnCut.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnCut.Name = "_factoryBtnCut";
            this.WinFormHtmlEditor_Editor.BtnCut.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnCut.Text = "Cut";
            this.WinFormHtmlEditor_Editor.BtnFontColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnFontColor.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnFontColor.Image")));
            this.WinFormHtmlEditor_Editor.BtnFontColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnFontColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnFontColor.Name = "_factoryBtnFontColor";
            this.WinFormHtmlEditor_Editor.BtnFontColor.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnFontColor.Text = "Apply Font Color";
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnFormatRedo.Image")));
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.Name = "_factoryBtnRedo";
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnFormatRedo.Text = "Redo";
            this.WinFormHtmlEditor_Editor.BtnFormatReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnFormatReset.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnFormatReset.Image")));
            this.WinFormHtmlEditor_Editor.BtnFormatReset.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnFormatReset.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnFormatReset.Name = "_factoryBtnFormatReset";
            this.WinFormHtmlEditor_Editor.BtnFormatReset.Size = new System.Drawing.Size(34, 26);
            this.WinFormHtmlEditor_Editor.BtnFormatReset.Text = "Remove Format";
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnFormatUndo.Image")));
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.Name = "_factoryBtnUndo";
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnFormatUndo.Text = "Undo";
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnHighlightColor.Image")));
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.Name = "_factoryBtnHighlightColor";
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnHighlightColor.Text = "Apply Highlight Color";
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnHorizontalRule.Image")));
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.Name = "_factoryBtnHorizontalRule";
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.Size = new System.Drawing.Size(24, 26);
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule.Text = "Insert Horizontal Rule";
            this.WinFormHtmlEditor_Editor.BtnHyperlink.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnHyperlink.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnHyperlink.Image")));
            this.WinFormHtmlEditor_Editor.BtnHyperlink.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnHyperlink.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnHyperlink.Name = "_factoryBtnHyperlink";
            this.WinFormHtmlEditor_Editor.BtnHyperlink.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnHyperlink.Text = "Hyperlink";
            this.WinFormHtmlEditor_Editor.BtnImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnImage.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnImage.Image")));
            this.WinFormHtmlEditor_Editor.BtnImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnImage.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnImage.Name = "_factoryBtnImage";
            this.WinFormHtmlEditor_Editor.BtnImage.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnImage.Text = "Image";
            this.WinFormHtmlEditor_Editor.BtnIndent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnIndent.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnIndent.Image")));
            this.WinFormHtmlEditor_Editor.BtnIndent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnIndent.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnIndent.Name = "_factoryBtnIndent";
            this.WinFormHtmlEditor_Editor.BtnIndent.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnIndent.Text = "Indent";
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.Image")));
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.Name = "_factoryBtnInsertYouTubeVideo";
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo.Text = "Insert YouTube Video";
            this.WinFormHtmlEditor_Editor.BtnItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnItalic.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnItalic.Image")));
            this.WinFormHtmlEditor_Editor.BtnItalic.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnItalic.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnItalic.Name = "_factoryBtnItalic";
            this.WinFormHtmlEditor_Editor.BtnItalic.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnItalic.Text = "Italic";
            this.WinFormHtmlEditor_Editor.BtnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnNew.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnNew.Image")));
            this.WinFormHtmlEditor_Editor.BtnNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnNew.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnNew.Name = "_factoryBtnNew";
            this.WinFormHtmlEditor_Editor.BtnNew.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnNew.Text = "New";
            this.WinFormHtmlEditor_Editor.BtnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnOpen.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnOpen.Image")));
            this.WinFormHtmlEditor_Editor.BtnOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnOpen.Name = "_factoryBtnOpen";
            this.WinFormHtmlEditor_Editor.BtnOpen.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnOpen.Text = "Open";
            this.WinFormHtmlEditor_Editor.BtnOrderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnOrderedList.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnOrderedList.Image")));
            this.WinFormHtmlEditor_Editor.BtnOrderedList.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnOrderedList.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnOrderedList.Name = "_factoryBtnOrderedList";
            this.WinFormHtmlEditor_Editor.BtnOrderedList.Size = new System.Drawing.Size(24, 26);
            this.WinFormHtmlEditor_Editor.BtnOrderedList.Text = "Numbered List";
            this.WinFormHtmlEditor_Editor.BtnOutdent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnOutdent.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnOutdent.Image")));
            this.WinFormHtmlEditor_Editor.BtnOutdent.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnOutdent.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnOutdent.Name = "_factoryBtnOutdent";
            this.WinFormHtmlEditor_Editor.BtnOutdent.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnOutdent.Text = "Outdent";
            this.WinFormHtmlEditor_Editor.BtnPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnPaste.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnPaste.Image")));
            this.WinFormHtmlEditor_Editor.BtnPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnPaste.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnPaste.Name = "_factoryBtnPaste";
            this.WinFormHtmlEditor_Editor.BtnPaste.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnPaste.Text = "Paste";
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnPasteFromMSWord.Image")));
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.Name = "_factoryBtnPasteFromMSWord";
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord.Text = "Paste the Content that you Copied from MS Word";
            this.WinFormHtmlEditor_Editor.BtnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnPrint.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnPrint.Image")));
            this.WinFormHtmlEditor_Editor.BtnPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnPrint.Name = "_factoryBtnPrint";
            this.WinFormHtmlEditor_Editor.BtnPrint.Size = new System.Drawing.Size(23, 20);
            this.WinFormHtmlEditor_Editor.BtnPrint.Text = "Print";
            this.WinFormHtmlEditor_Editor.BtnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSave.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSave.Image")));
            this.WinFormHtmlEditor_Editor.BtnSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSave.Name = "_factoryBtnSave";
            this.WinFormHtmlEditor_Editor.BtnSave.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnSave.Text = "Save";
            this.WinFormHtmlEditor_Editor.BtnSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSearch.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSearch.Image")));
            this.WinFormHtmlEditor_Editor.BtnSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSearch.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSearch.Name = "_factoryBtnSearch";
            this.WinFormHtmlEditor_Editor.BtnSearch.Size = new System.Drawing.Size(24, 24);
            this.WinFormHtmlEditor_Editor.BtnSearch.Text = "Search";
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSpellCheck.Image")));
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.Name = "_factoryBtnSpellCheck";
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.Size = new System.Drawing.Size(26, 26);
            this.WinFormHtmlEditor_Editor.BtnSpellCheck.Text = "Check Spelling";
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnStrikeThrough.Image")));
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.Name = "_factoryBtnStrikeThrough";
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.Size = new System.Drawing.Size(24, 26);
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough.Text = "Strike Thru";
            this.WinFormHtmlEditor_Editor.BtnSubscript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSubscript.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSubscript.Image")));
            this.WinFormHtmlEditor_Editor.BtnSubscript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSubscript.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSubscript.Name = "_factoryBtnSubscript";
            this.WinFormHtmlEditor_Editor.BtnSubscript.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnSubscript.Text = "Subscript";
            this.WinFormHtmlEditor_Editor.BtnSuperScript.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSuperScript.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSuperScript.Image")));
            this.WinFormHtmlEditor_Editor.BtnSuperScript.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSuperScript.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSuperScript.Name = "_factoryBtnSuperScript";
            this.WinFormHtmlEditor_Editor.BtnSuperScript.Size = new System.Drawing.Size(27, 26);
            this.WinFormHtmlEditor_Editor.BtnSuperScript.Text = "Superscript";
            this.WinFormHtmlEditor_Editor.BtnSymbol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnSymbol.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnSymbol.Image")));
            this.WinFormHtmlEditor_Editor.BtnSymbol.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnSymbol.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnSymbol.Name = "_factoryBtnSymbol";
            this.WinFormHtmlEditor_Editor.BtnSymbol.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnSymbol.Text = "Insert Symbols";
            this.WinFormHtmlEditor_Editor.BtnTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnTable.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnTable.Image")));
            this.WinFormHtmlEditor_Editor.BtnTable.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnTable.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnTable.Name = "_factoryBtnTable";
            this.WinFormHtmlEditor_Editor.BtnTable.Size = new System.Drawing.Size(24, 26);
            this.WinFormHtmlEditor_Editor.BtnTable.Text = "Table";
            this.WinFormHtmlEditor_Editor.BtnUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnUnderline.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnUnderline.Image")));
            this.WinFormHtmlEditor_Editor.BtnUnderline.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnUnderline.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnUnderline.Name = "_factoryBtnUnderline";
            this.WinFormHtmlEditor_Editor.BtnUnderline.Size = new System.Drawing.Size(23, 26);
            this.WinFormHtmlEditor_Editor.BtnUnderline.Text = "Underline";
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.Image = ((System.Drawing.Image)(resources.GetObject("WinFormHtmlEditor_Editor.BtnUnOrderedList.Image")));
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.Name = "_factoryBtnUnOrderedList";
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.Size = new System.Drawing.Size(24, 26);
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList.Text = "Bullet List";
            this.WinFormHtmlEditor_Editor.CmbFontName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.WinFormHtmlEditor_Editor.CmbFontName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.WinFormHtmlEditor_Editor.CmbFontName.MaxDropDownItems = 17;
            this.WinFormHtmlEditor_Editor.CmbFontName.Name = "_factoryCmbFontName";
            this.WinFormHtmlEditor_Editor.CmbFontName.Size = new System.Drawing.Size(125, 29);
            this.WinFormHtmlEditor_Editor.CmbFontName.Text = "Times New Roman";
            this.WinFormHtmlEditor_Editor.CmbFontSize.Name = "_factoryCmbFontSize";
            this.WinFormHtmlEditor_Editor.CmbFontSize.Size = new System.Drawing.Size(75, 29);
            this.WinFormHtmlEditor_Editor.CmbFontSize.Text = "12pt";
            this.WinFormHtmlEditor_Editor.CmbTitleInsert.Name = "_factoryCmbTitleInsert";
            this.WinFormHtmlEditor_Editor.CmbTitleInsert.Size = new System.Drawing.Size(100, 29);
            this.WinFormHtmlEditor_Editor.EditorContextMenuStrip = null;
            this.WinFormHtmlEditor_Editor.HeaderStyleContentElementID = "page_style";
            this.WinFormHtmlEditor_Editor.HorizontalScroll = null;
            this.WinFormHtmlEditor_Editor.Location = new System.Drawing.Point(3, 6);
            this.WinFormHtmlEditor_Editor.Name = "WinFormHtmlEditor_Editor";
            this.WinFormHtmlEditor_Editor.Options.ConvertFileUrlsToLocalPaths = true;
            this.WinFormHtmlEditor_Editor.Options.CustomDOCTYPE = null;
            this.WinFormHtmlEditor_Editor.Options.FooterTagNavigatorFont = null;
            this.WinFormHtmlEditor_Editor.Options.FooterTagNavigatorTextColor = System.Drawing.Color.Teal;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.ConnectionMode = SpiceLogic.HtmlEditorControl.Domain.BOs.UserOptions.FTPSettings.ConnectionModes.Passive;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.Host = null;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.Password = null;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.Port = null;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.RemoteFolderPath = null;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.Timeout = 4000;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.UrlOfTheRemoteFolderPath = null;
            this.WinFormHtmlEditor_Editor.Options.FTPSettingsForRemoteResources.UserName = null;
            this.WinFormHtmlEditor_Editor.Size = new System.Drawing.Size(579, 322);
            this.WinFormHtmlEditor_Editor.SpellCheckOptions.CurlyUnderlineImageFilePath = null;
            dictionaryFileInfo1.AffixFilePath = null;
            dictionaryFileInfo1.DictionaryFilePath = null;
            dictionaryFileInfo1.EnableUserDictionary = true;
            dictionaryFileInfo1.UserDictionaryFilePath = null;
            this.WinFormHtmlEditor_Editor.SpellCheckOptions.DictionaryFile = dictionaryFileInfo1;
            this.WinFormHtmlEditor_Editor.SpellCheckOptions.WaitAlertMessage = "Searching next misspelled word..... (please wait)";
            this.WinFormHtmlEditor_Editor.TabIndex = 3;
            this.WinFormHtmlEditor_Editor.ToolStripSeparator1.Name = "_toolStripSeparator1";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator1.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator2.Name = "_toolStripSeparator2";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator2.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator3.Name = "_toolStripSeparator3";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator3.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator4.Name = "_toolStripSeparator4";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator4.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.Toolbar1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.WinFormHtmlEditor_Editor.BtnNew,
            this.WinFormHtmlEditor_Editor.BtnOpen,
            this.WinFormHtmlEditor_Editor.BtnSave,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator1,
            this.WinFormHtmlEditor_Editor.CmbFontName,
            this.WinFormHtmlEditor_Editor.CmbFontSize,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator2,
            this.WinFormHtmlEditor_Editor.BtnCut,
            this.WinFormHtmlEditor_Editor.BtnCopy,
            this.WinFormHtmlEditor_Editor.BtnPaste,
            this.WinFormHtmlEditor_Editor.BtnPasteFromMSWord,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator3,
            this.WinFormHtmlEditor_Editor.BtnBold,
            this.WinFormHtmlEditor_Editor.BtnItalic,
            this.WinFormHtmlEditor_Editor.BtnUnderline,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator4,
            this.WinFormHtmlEditor_Editor.BtnFormatReset,
            this.WinFormHtmlEditor_Editor.BtnFormatUndo,
            this.WinFormHtmlEditor_Editor.BtnFormatRedo,
            this.WinFormHtmlEditor_Editor.BtnPrint,
            this.WinFormHtmlEditor_Editor.BtnSpellCheck,
            this.WinFormHtmlEditor_Editor.BtnSearch});
            this.WinFormHtmlEditor_Editor.Toolbar1.Location = new System.Drawing.Point(0, 0);
            this.WinFormHtmlEditor_Editor.Toolbar1.Name = "WinFormHtmlEditor_Toolbar1";
            this.WinFormHtmlEditor_Editor.Toolbar1.Size = new System.Drawing.Size(579, 29);
            this.WinFormHtmlEditor_Editor.Toolbar1.TabIndex = 0;
            this.WinFormHtmlEditor_Editor.ToolStripSeparator5.Name = "_toolStripSeparator5";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator5.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator6.Name = "_toolStripSeparator6";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator6.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator7.Name = "_toolStripSeparator7";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator7.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator8.Name = "_toolStripSeparator8";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator8.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.ToolStripSeparator9.Name = "_toolStripSeparator9";
            this.WinFormHtmlEditor_Editor.ToolStripSeparator9.Size = new System.Drawing.Size(6, 29);
            this.WinFormHtmlEditor_Editor.Toolbar2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.WinFormHtmlEditor_Editor.CmbTitleInsert,
            this.WinFormHtmlEditor_Editor.BtnHighlightColor,
            this.WinFormHtmlEditor_Editor.BtnFontColor,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator5,
            this.WinFormHtmlEditor_Editor.BtnHyperlink,
            this.WinFormHtmlEditor_Editor.BtnImage,
            this.WinFormHtmlEditor_Editor.BtnInsertYouTubeVideo,
            this.WinFormHtmlEditor_Editor.BtnTable,
            this.WinFormHtmlEditor_Editor.BtnSymbol,
            this.WinFormHtmlEditor_Editor.BtnHorizontalRule,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator6,
            this.WinFormHtmlEditor_Editor.BtnOrderedList,
            this.WinFormHtmlEditor_Editor.BtnUnOrderedList,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator7,
            this.WinFormHtmlEditor_Editor.BtnAlignLeft,
            this.WinFormHtmlEditor_Editor.BtnAlignCenter,
            this.WinFormHtmlEditor_Editor.BtnAlignRight,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator8,
            this.WinFormHtmlEditor_Editor.BtnOutdent,
            this.WinFormHtmlEditor_Editor.BtnIndent,
            this.WinFormHtmlEditor_Editor.ToolStripSeparator9,
            this.WinFormHtmlEditor_Editor.BtnStrikeThrough,
            this.WinFormHtmlEditor_Editor.BtnSuperScript,
            this.WinFormHtmlEditor_Editor.BtnSubscript,
            this.WinFormHtmlEditor_Editor.BtnBodyStyle});
            this.WinFormHtmlEditor_Editor.Toolbar2.Location = new System.Drawing.Point(0, 29);
            this.WinFormHtmlEditor_Editor.Toolbar2.Name = "WinFormHtmlEditor_Toolbar2";
            this.WinFormHtmlEditor_Editor.Toolbar2.Size = new System.Drawing.Size(579, 29);
            this.WinFormHtmlEditor_Editor.Toolbar2.TabIndex = 0;
            this.WinFormHtmlEditor_Editor.ToolbarContextMenuStrip = null;
            this.WinFormHtmlEditor_Editor.ToolbarFooter.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.WinFormHtmlEditor_Editor.ToolbarFooter.Location = new System.Drawing.Point(0, 297);
            this.WinFormHtmlEditor_Editor.ToolbarFooter.Name = "WinFormHtmlEditor_ToolbarFooter";
            this.WinFormHtmlEditor_Editor.ToolbarFooter.Size = new System.Drawing.Size(579, 25);
            this.WinFormHtmlEditor_Editor.ToolbarFooter.TabIndex = 7;
            this.WinFormHtmlEditor_Editor.VerticalScroll = null;
            this.WinFormHtmlEditor_Editor.z__ignore = false;
            // 
            // frmHTMLEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(585, 361);
            this.Controls.Add(this.WinFormHtmlEditor_Editor);
            this.Name = "frmHTMLEditor";
            this.Text = "frmHTMLEditor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmHTMLEditor_FormClosing);
            this.Load += new System.EventHandler(this.frmHTMLEditor_Load);
            this.Shown += new System.EventHandler(this.frmHTMLEditor_Shown);
            this.Controls.SetChildIndex(this.WinFormHtmlEditor_Editor, 0);
            this.WinFormHtmlEditor_Editor.Toolbar1.ResumeLayout(false);
            this.WinFormHtmlEditor_Editor.Toolbar1.PerformLayout();
            this.WinFormHtmlEditor_Editor.Toolbar2.ResumeLayout(false);
            this.WinFormHtmlEditor_Editor.Toolbar2.PerformLayout();
            this.WinFormHtmlEditor_Editor.ResumeLayout(false);
            this.WinFormHtmlEditor_Editor.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
