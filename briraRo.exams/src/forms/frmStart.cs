using System;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using briraRo.data.exam;
using briraRo.data.question;
using briraRo.data.answer;
using briraRo.data.help;
using briraRo.data.video;
using briraRo.windows.forms;

namespace briraRo.exams.forms
{
    /// <summary>
    /// The groups with their exams, the exams' questions and the questions' answers
    /// (clsExams.return_GridDataSet, one band each). The context menu works on the active row:
    /// create and edit exams, questions and answers, delete them, add or remove existing questions,
    /// attach help texts, pictures and videos to the exam, question or answer, and edit or delete its help texts.
    /// </summary>
    public class frmStart : frmStandard
    {
        private clsLanguages private_clsLanguages = new clsLanguages();

        private bradavel.windows.controls.grids.ctlGridDataSet ctlGridDataSet_Exams;
        private ContextMenuStrip contextMenuStrip_Start;
        private ToolStripMenuItem ToolStripMenuItem_CreateExam;
        private ToolStripMenuItem ToolStripMenuItem_CreateQuestion;
        private ToolStripMenuItem ToolStripMenuItem_CreateAnswer;
        private ToolStripMenuItem ToolStripMenuItem_Edit;
        private ToolStripMenuItem ToolStripMenuItem_Delete;
        private ToolStripMenuItem ToolStripMenuItem_QuestionsAdd;
        private ToolStripMenuItem ToolStripMenuItem_QuestionsRemove;
        private ToolStripMenuItem ToolStripMenuItem_AddHelp;
        private ToolStripMenuItem ToolStripMenuItem_AddPicture;
        private ToolStripMenuItem ToolStripMenuItem_EditHelp;
        private ToolStripMenuItem ToolStripMenuItem_DeleteHelp;
        private ToolStripMenuItem ToolStripMenuItem_AddVideo;

        public frmStart()
        {
            InitializeComponent();

            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            ctlGridDataSet_Exams.DoubleClickRow += new DoubleClickRowEventHandler(ctlGridDataSet_Exams_DoubleClickRow);
        }

        private void InitializeComponent()
        {
            this.ctlGridDataSet_Exams = new bradavel.windows.controls.grids.ctlGridDataSet();
            this.contextMenuStrip_Start = new ContextMenuStrip();
            this.ToolStripMenuItem_CreateExam = new ToolStripMenuItem("Create exam", null, this.ToolStripMenuItem_CreateExam_Click, "ToolStripMenuItem_CreateExam");
            this.ToolStripMenuItem_CreateQuestion = new ToolStripMenuItem("Create question", null, this.ToolStripMenuItem_CreateQuestion_Click, "ToolStripMenuItem_CreateQuestion");
            this.ToolStripMenuItem_CreateAnswer = new ToolStripMenuItem("Create answer", null, this.ToolStripMenuItem_CreateAnswer_Click, "ToolStripMenuItem_CreateAnswer");
            this.ToolStripMenuItem_Edit = new ToolStripMenuItem("Edit", null, this.ToolStripMenuItem_Edit_Click, "ToolStripMenuItem_Edit");
            this.ToolStripMenuItem_Delete = new ToolStripMenuItem("Delete", null, this.ToolStripMenuItem_Delete_Click, "ToolStripMenuItem_Delete");
            this.ToolStripMenuItem_QuestionsAdd = new ToolStripMenuItem("Add questions", null, this.ToolStripMenuItem_QuestionsAdd_Click, "ToolStripMenuItem_QuestionsAdd");
            this.ToolStripMenuItem_QuestionsRemove = new ToolStripMenuItem("Remove questions", null, this.ToolStripMenuItem_QuestionsRemove_Click, "ToolStripMenuItem_QuestionsRemove");
            this.ToolStripMenuItem_AddHelp = new ToolStripMenuItem("Add help", null, this.ToolStripMenuItem_AddHelp_Click, "ToolStripMenuItem_AddHelp");
            this.ToolStripMenuItem_AddPicture = new ToolStripMenuItem("Add picture", null, this.ToolStripMenuItem_AddPicture_Click, "ToolStripMenuItem_AddPicture");
            this.ToolStripMenuItem_EditHelp = new ToolStripMenuItem("Edit help", null, this.ToolStripMenuItem_EditHelp_Click, "ToolStripMenuItem_EditHelp");
            this.ToolStripMenuItem_DeleteHelp = new ToolStripMenuItem("Delete help", null, this.ToolStripMenuItem_DeleteHelp_Click, "ToolStripMenuItem_DeleteHelp");
            this.ToolStripMenuItem_AddVideo = new ToolStripMenuItem("Add video", null, this.ToolStripMenuItem_AddVideo_Click, "ToolStripMenuItem_AddVideo");
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Exams)).BeginInit();
            this.SuspendLayout();
            this.contextMenuStrip_Start.Items.AddRange(new ToolStripItem[] {
                this.ToolStripMenuItem_CreateExam, this.ToolStripMenuItem_CreateQuestion, this.ToolStripMenuItem_CreateAnswer,
                this.ToolStripMenuItem_Edit, this.ToolStripMenuItem_Delete, new ToolStripSeparator(),
                this.ToolStripMenuItem_QuestionsAdd, this.ToolStripMenuItem_QuestionsRemove, new ToolStripSeparator(),
                this.ToolStripMenuItem_AddHelp, this.ToolStripMenuItem_EditHelp, this.ToolStripMenuItem_DeleteHelp,
                this.ToolStripMenuItem_AddPicture, this.ToolStripMenuItem_AddVideo });
            this.contextMenuStrip_Start.Name = "contextMenuStrip_Start";
            this.ctlGridDataSet_Exams.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlGridDataSet_Exams.ContextMenuStrip = this.contextMenuStrip_Start;
            this.ctlGridDataSet_Exams.Location = new System.Drawing.Point(3, 10);
            this.ctlGridDataSet_Exams.Name = "ctlGridDataSet_Exams";
            this.ctlGridDataSet_Exams.Size = new System.Drawing.Size(631, 453);
            this.ctlGridDataSet_Exams.TabIndex = 3;
            this.ClientSize = new System.Drawing.Size(637, 498);
            this.Controls.Add(this.ctlGridDataSet_Exams);
            this.Name = "frmStart";
            this.Text = "Exams";
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Exams)).EndInit();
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
                Load_ctlGridDataSet_Exams();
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

        private void ctlGridDataSet_Exams_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            ToolStripMenuItem_Edit_Click(ToolStripMenuItem_Edit, e);
        }

        #region ContextMenu

        // Band 0 holds the groups, 1 the exams, 2 the questions and 3 the answers; every band below
        // the groups carries FK_Group, and questions and answers carry FK_Exam.
        private int Band
        {
            get { return ctlGridDataSet_Exams.ActiveRow == null ? -1 : ctlGridDataSet_Exams.ActiveRow.Band.Index; }
        }

        private int CellID(string _Column)
        {
            return Convert.ToInt32(ctlGridDataSet_Exams.ActiveRow.Cells[_Column].Value);
        }

        private string CellText(string _Column)
        {
            return ctlGridDataSet_Exams.ActiveRow.Cells[_Column].Value.ToString();
        }

        // The key of a help text's parent in the active band: the exam, the question or the answer.
        private string HelpFKAttribute
        {
            get { return Band == 1 ? briraRo.data._Variables.static_attribute_Help_FK_Exam : Band == 2 ? briraRo.data._Variables.static_attribute_Help_FK_Question : briraRo.data._Variables.static_attribute_Help_FK_Answer; }
        }

        private void ToolStripMenuItem_CreateExam_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 0) return;
                frmExam frmExam = new frmExam();
                frmExam.input_ActionType = "ADD";
                frmExam.input_GroupID = Band == 0 ? CellID("ID") : CellID("FK_Group");
                OpenDialog(frmExam, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_CreateQuestion_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                frmQuestion frmQuestion = new frmQuestion();
                frmQuestion.input_ActionType = "ADD";
                frmQuestion.input_ExamID = Band == 1 ? CellID("ID") : CellID("FK_Exam");
                OpenDialog(frmQuestion, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_CreateAnswer_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 2) return;
                frmAnswer frmAnswer = new frmAnswer();
                frmAnswer.input_ActionType = "ADD";
                frmAnswer.input_QuestionID = Band == 2 ? CellID("ID") : CellID("FK_Question");
                OpenDialog(frmAnswer, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_Edit_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band == 1)
                {
                    frmExam frmExam = new frmExam();
                    frmExam.input_ActionType = "UPDATE";
                    frmExam.input_ExamID = CellID("ID");
                    frmExam.input_Exam = CellText("Exam");
                    frmExam.input_GroupID = CellID("FK_Group");
                    OpenDialog(frmExam, frmExam.input_Exam);
                }
                if (Band == 2)
                {
                    frmQuestion frmQuestion = new frmQuestion();
                    frmQuestion.input_ActionType = "UPDATE";
                    frmQuestion.input_QuestionID = CellID("ID");
                    frmQuestion.input_Question = CellText("Question");
                    frmQuestion.input_ExamID = CellID("FK_Exam");
                    OpenDialog(frmQuestion, frmQuestion.input_Question);
                }
                if (Band == 3)
                {
                    frmAnswer frmAnswer = new frmAnswer();
                    frmAnswer.input_ActionType = "UPDATE";
                    frmAnswer.input_AnswerID = CellID("ID");
                    frmAnswer.input_Answer = CellText("Answer");
                    frmAnswer.input_QuestionID = CellID("FK_Question");
                    OpenDialog(frmAnswer, frmAnswer.input_Answer);
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_Delete_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                if (MessageBox.Show(this, private_clsLanguages.GetText("global.Delete", bradavel.foundation._Variables.static_LanguageNamespace, "Delete") + " '" + CellText(Band == 1 ? "Exam" : Band == 2 ? "Question" : "Answer") + "' ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;

                // A question is deleted with its answers and its assignments to every exam.
                if (Band == 1) new clsExams(briraRo.foundation._Variables.static_clsData).DeleteExam(CellID("ID"));
                if (Band == 2) new clsQuestions(briraRo.foundation._Variables.static_clsData).DeleteQuestion(CellID("ID"));
                if (Band == 3) new clsAnswers(briraRo.foundation._Variables.static_clsData).DeleteAnswer(CellID("ID"));
                Load_ctlGridDataSet_Exams();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_QuestionsAdd_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band != 1) return;
                frmQuestionsAdd frmQuestionsAdd = new frmQuestionsAdd();
                frmQuestionsAdd.input_ExamID = CellID("ID");
                frmQuestionsAdd.input_Exam = CellText("Exam");
                OpenDialog(frmQuestionsAdd, null);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_QuestionsRemove_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band != 1) return;
                frmQuestionsRemove frmQuestionsRemove = new frmQuestionsRemove();
                frmQuestionsRemove.input_ExamID = CellID("ID");
                frmQuestionsRemove.input_Exam = CellText("Exam");
                OpenDialog(frmQuestionsRemove, null);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_AddHelp_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                frmHelp frmHelp = new frmHelp();
                frmHelp.input_ActionType = "ADD";
                frmHelp.input_HelpFKAttribute = HelpFKAttribute;
                frmHelp.input_ParentID = CellID("ID");
                OpenDialog(frmHelp, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_AddPicture_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                frmPicture frmPicture = new frmPicture();
                frmPicture.input_ActionType = "ADD";
                frmPicture.input_PictureFKAttribute = Band == 1 ? briraRo.data._Variables.static_attribute_Pictures_FK_Exam : Band == 2 ? briraRo.data._Variables.static_attribute_Pictures_FK_Question : briraRo.data._Variables.static_attribute_Pictures_FK_Answer;
                frmPicture.input_ParentID = CellID("ID");
                OpenDialog(frmPicture, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Lets the user pick one of the help texts of the active exam, question or answer
        /// (clsHelps.GetHelps); returns its ID, 0 when none is picked.
        /// </summary>
        private int PickHelp(object _Title, string _HelpFKAttribute, int _ParentID, out string _Help)
        {
            bradavel.windows.forms.frmListSelector frmListSelector = new bradavel.windows.forms.frmListSelector();
            frmListSelector.input_Parent = this;
            frmListSelector.input_DoCenterForm = true;
            frmListSelector.input_Description = ((ToolStripItem)_Title).Text;
            foreach (DataRow row in new clsHelps(briraRo.foundation._Variables.static_clsData).GetHelps(_HelpFKAttribute, _ParentID).Rows)
            {
                frmListSelector.input_List.Add(new string[] { row[briraRo.data._Variables.static_attribute_Help_ID.Replace("[", "").Replace("]", "")].ToString(), row[briraRo.data._Variables.static_attribute_Help_Help.Replace("[", "").Replace("]", "")].ToString() });
            }
            _Help = "";
            if (frmListSelector.ShowDialog() != DialogResult.OK) return 0;
            _Help = frmListSelector.return_Text;
            return frmListSelector.return_ID;
        }

        private void ToolStripMenuItem_EditHelp_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                frmHelp frmHelp = new frmHelp();
                frmHelp.input_ActionType = "UPDATE";
                frmHelp.input_HelpFKAttribute = HelpFKAttribute;
                frmHelp.input_ParentID = CellID("ID");
                frmHelp.input_HelpID = PickHelp(sender, frmHelp.input_HelpFKAttribute, frmHelp.input_ParentID, out frmHelp.input_Help);
                if (frmHelp.input_HelpID != 0) OpenDialog(frmHelp, sender);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ToolStripMenuItem_DeleteHelp_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                string help;
                int helpID = PickHelp(sender, HelpFKAttribute, CellID("ID"), out help);
                if (helpID == 0) return;
                if (MessageBox.Show(this, private_clsLanguages.GetText("global.Delete", bradavel.foundation._Variables.static_LanguageNamespace, "Delete") + " '" + help + "' ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return;
                new clsHelps(briraRo.foundation._Variables.static_clsData).DeleteHelp(helpID);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Uploads a video file of the default video format, with a thumbnail of its first frame,
        /// for the active exam, question or answer (clsVideos.Create).
        /// </summary>
        private void ToolStripMenuItem_AddVideo_Click(object sender, EventArgs e)
        {
            try
            {
                if (Band < 1) return;
                string fkAttribute = Band == 1 ? briraRo.data._Variables.static_attribute_Videos_FK_Exam : Band == 2 ? briraRo.data._Variables.static_attribute_Videos_FK_Question : briraRo.data._Variables.static_attribute_Videos_FK_Answer;
                int parentID = CellID("ID");
                string format = new bradavel.data.settingstable.clsSettingsTable(briraRo.foundation._Variables.static_clsData, briraRo.data._Variables.static_Database, briraRo.data._Variables.static_schema_sys, briraRo.data._Variables.static_table_Settings, true).GetSetting("DefaultVideoFormat");
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Title = ((ToolStripItem)sender).Text;
                openFileDialog.Filter = private_clsLanguages.GetText("global.Video", bradavel.foundation._Variables.static_LanguageNamespace, "Video") + " (." + format + ")|*." + format;
                openFileDialog.Multiselect = false;
                if (openFileDialog.ShowDialog(this) != DialogResult.OK) return;
                Cursor.Current = Cursors.WaitCursor;
                new clsVideos(briraRo.foundation._Variables.static_clsData).Create(fkAttribute, parentID, openFileDialog.FileName);
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Opens the dialog over this window, titled with the menu item's text (or the given text),
        /// and reloads the grid when it closes with OK.
        /// </summary>
        private void OpenDialog(frmStandard _Form, object _Title)
        {
            if (_Title is ToolStripItem) _Form.Text = ((ToolStripItem)_Title).Text;
            if (_Title is string) _Form.Text = (string)_Title;
            _Form.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            _Form.ShowInTaskbar = false;
            _Form.input_Parent = this;
            _Form.input_DoCenterForm = true;
            if (_Form.ShowDialog() == DialogResult.OK)
            {
                Load_ctlGridDataSet_Exams();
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

        private void Load_ctlGridDataSet_Exams()
        {
            ctlGridDataSet_Exams.input_DataSet = new clsExams(briraRo.foundation._Variables.static_clsData).return_GridDataSet;
            ctlGridDataSet_Exams.input_WithFullRowSelect = true;
            ctlGridDataSet_Exams.input_WithRowSelectors = false;
            ctlGridDataSet_Exams.input_AllowAddNew = false;
            ctlGridDataSet_Exams.input_AllowDelete = false;
            ctlGridDataSet_Exams.input_AllowUpdate = false;
            ctlGridDataSet_Exams.input_WithDataMerge = false;
            ctlGridDataSet_Exams.input_WithAutoSizeColumns = true;
            ctlGridDataSet_Exams.Load();
            ctlGridDataSet_Exams.SetLayout();
        }
    }
}
