using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using briraRo.data.chapter;
using briraRo.windows.forms;

namespace briraRo.chapters.forms
{
    /// <summary>
    /// The chapters with the questions assigned to them (clsChapters.return_GridChaptersAndQuestions).
    /// The context menu creates, edits and deletes chapters and adds or removes their questions.
    /// </summary>
    public class frmStart : frmStandard
    {
        private clsLanguages private_clsLanguages = new clsLanguages();

        private bradavel.windows.controls.grids.ctlGridDataSet ctlGridDataSet_Chapters;
        private ContextMenuStrip contextMenuStrip_Start;
        private ToolStripMenuItem ToolStripMenuItem_CreateChapter;
        private ToolStripMenuItem ToolStripMenuItem_EditChapter;
        private ToolStripMenuItem ToolStripMenuItem_DeleteChapter;
        private ToolStripMenuItem ToolStripMenuItem_QuestionsAdd;
        private ToolStripMenuItem ToolStripMenuItem_QuestionsRemove;

        public frmStart()
        {
            InitializeComponent();

            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            ctlGridDataSet_Chapters.DoubleClickRow += new DoubleClickRowEventHandler(ctlGridDataSet_Chapters_DoubleClickRow);
        }

        private void InitializeComponent()
        {
            this.ctlGridDataSet_Chapters = new bradavel.windows.controls.grids.ctlGridDataSet();
            this.contextMenuStrip_Start = new ContextMenuStrip();
            this.ToolStripMenuItem_CreateChapter = new ToolStripMenuItem("Create chapter", null, this.ToolStripMenuItem_CreateChapter_Click, "ToolStripMenuItem_CreateChapter");
            this.ToolStripMenuItem_EditChapter = new ToolStripMenuItem("Edit chapter", null, this.ToolStripMenuItem_EditChapter_Click, "ToolStripMenuItem_EditChapter");
            this.ToolStripMenuItem_DeleteChapter = new ToolStripMenuItem("Delete chapter", null, this.ToolStripMenuItem_DeleteChapter_Click, "ToolStripMenuItem_DeleteChapter");
            this.ToolStripMenuItem_QuestionsAdd = new ToolStripMenuItem("Add questions", null, this.ToolStripMenuItem_QuestionsAdd_Click, "ToolStripMenuItem_QuestionsAdd");
            this.ToolStripMenuItem_QuestionsRemove = new ToolStripMenuItem("Remove questions", null, this.ToolStripMenuItem_QuestionsRemove_Click, "ToolStripMenuItem_QuestionsRemove");
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Chapters)).BeginInit();
            this.SuspendLayout();
            this.contextMenuStrip_Start.Items.AddRange(new ToolStripItem[] {
                this.ToolStripMenuItem_CreateChapter, this.ToolStripMenuItem_EditChapter, this.ToolStripMenuItem_DeleteChapter, new ToolStripSeparator(),
                this.ToolStripMenuItem_QuestionsAdd, this.ToolStripMenuItem_QuestionsRemove });
            this.contextMenuStrip_Start.Name = "contextMenuStrip_Start";
            this.ctlGridDataSet_Chapters.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlGridDataSet_Chapters.ContextMenuStrip = this.contextMenuStrip_Start;
            this.ctlGridDataSet_Chapters.Location = new System.Drawing.Point(3, 10);
            this.ctlGridDataSet_Chapters.Name = "ctlGridDataSet_Chapters";
            this.ctlGridDataSet_Chapters.Size = new System.Drawing.Size(631, 303);
            this.ctlGridDataSet_Chapters.TabIndex = 3;
            this.ClientSize = new System.Drawing.Size(637, 348);
            this.Controls.Add(this.ctlGridDataSet_Chapters);
            this.Name = "frmStart";
            this.Text = "Chapters";
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Chapters)).EndInit();
            this.ResumeLayout(false);
        }

        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) { SetTexts(); }
                Cursor.Current = Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                ctlButton_Left.Visible = false;
                Load_ctlGridDataSet_Chapters();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
                WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                Close();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ctlGridDataSet_Chapters_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            ToolStripMenuItem_EditChapter_Click(ToolStripMenuItem_EditChapter, e);
        }

        #region ContextMenu

        // Band 0 holds the chapters, band 1 their questions (with FK_Chapter).
        private int ChapterID
        {
            get
            {
                UltraGridRow row = ctlGridDataSet_Chapters.ActiveRow;
                if (row == null) return 0;
                return Convert.ToInt32(row.Band.Index == 0 ? row.Cells["ID"].Value : row.Cells["FK_Chapter"].Value);
            }
        }

        private string Chapter
        {
            get { return ctlGridDataSet_Chapters.input_DataSet.Tables[0].Rows.Find(ChapterID)["Chapter"].ToString(); }
        }

        private void ToolStripMenuItem_CreateChapter_Click(object sender, EventArgs e)
        {
            try
            {
                frmChapter frmChapter = new frmChapter();
                frmChapter.input_ActionType = "ADD";
                OpenDialog(frmChapter, ((ToolStripItem)sender).Text);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_EditChapter_Click(object sender, EventArgs e)
        {
            try
            {
                if (ChapterID == 0) return;
                frmChapter frmChapter = new frmChapter();
                frmChapter.input_ActionType = "UPDATE";
                frmChapter.input_ChapterID = ChapterID;
                frmChapter.input_Chapter = Chapter;
                OpenDialog(frmChapter, frmChapter.input_Chapter);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_DeleteChapter_Click(object sender, EventArgs e)
        {
            try
            {
                if (ChapterID == 0) return;
                if (MessageBox.Show(this, private_clsLanguages.GetText("global.Delete", bradavel.foundation._Variables.static_LanguageNamespace, "Delete") + " '" + Chapter + "' ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
                new clsChapters(briraRo.foundation._Variables.static_clsData).DeleteChapter(ChapterID);
                Load_ctlGridDataSet_Chapters();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_QuestionsAdd_Click(object sender, EventArgs e)
        {
            try
            {
                if (ChapterID == 0) return;
                frmQuestionsAdd frmQuestionsAdd = new frmQuestionsAdd();
                frmQuestionsAdd.input_ChapterID = ChapterID;
                frmQuestionsAdd.input_Chapter = Chapter;
                OpenDialog(frmQuestionsAdd, null);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_QuestionsRemove_Click(object sender, EventArgs e)
        {
            try
            {
                if (ChapterID == 0) return;
                frmQuestionsRemove frmQuestionsRemove = new frmQuestionsRemove();
                frmQuestionsRemove.input_ChapterID = ChapterID;
                frmQuestionsRemove.input_Chapter = Chapter;
                OpenDialog(frmQuestionsRemove, null);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Opens the dialog over this window and reloads the grid when it closes with OK.
        /// </summary>
        private void OpenDialog(frmStandard _Form, string _Title)
        {
            if (_Title != null) _Form.Text = _Title;
            _Form.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            _Form.ShowInTaskbar = false;
            _Form.input_Parent = this;
            _Form.input_DoCenterForm = true;
            if (_Form.ShowDialog() == DialogResult.OK)
            {
                Load_ctlGridDataSet_Chapters();
            }
        }

        #endregion

        public void SetTexts()
        {
            try
            {
                Text = private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
                foreach (ToolStripItem item in contextMenuStrip_Start.Items)
                {
                    if (item is ToolStripMenuItem)
                        item.Text = private_clsLanguages.GetText("frmStart." + item.Name + ".Text", _Variables.static_LanguageNamespace, item.Text);
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void Load_ctlGridDataSet_Chapters()
        {
            ctlGridDataSet_Chapters.input_DataSet = new clsChapters(briraRo.foundation._Variables.static_clsData).return_GridChaptersAndQuestions;
            ctlGridDataSet_Chapters.input_WithFullRowSelect = true;
            ctlGridDataSet_Chapters.input_WithRowSelectors = false;
            ctlGridDataSet_Chapters.input_AllowAddNew = false;
            ctlGridDataSet_Chapters.input_AllowDelete = false;
            ctlGridDataSet_Chapters.input_AllowUpdate = false;
            ctlGridDataSet_Chapters.input_WithDataMerge = false;
            ctlGridDataSet_Chapters.input_WithAutoSizeColumns = true;
            ctlGridDataSet_Chapters.Load();
            ctlGridDataSet_Chapters.SetLayout();
        }
    }
}
