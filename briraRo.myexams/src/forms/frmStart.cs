using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using bradavel.users.data;
using briraRo.data.exam;
using briraRo.windows.forms;

namespace briraRo.myexams.forms
{
    /// <summary>
    /// The user's past exam sessions (an administrator sees every user's) with their questions and
    /// answers, from clsExams.GetMyExams; the chosen session opens in frmExamAnalyse.
    /// </summary>
    public class frmStart : frmStandard
    {
        private clsLanguages private_clsLanguages = new clsLanguages();

        private bradavel.windows.controls.grids.ctlGridDataSet ctlGridDataSet_MyExams;

        public frmStart()
        {
            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            ctlGridDataSet_MyExams.DoubleClickRow += new DoubleClickRowEventHandler(ctlGridDataSet_MyExams_DoubleClickRow);
        }

        private void InitializeComponent()
        {
            this.ctlGridDataSet_MyExams = new bradavel.windows.controls.grids.ctlGridDataSet();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_MyExams)).BeginInit();
            this.SuspendLayout();
            this.ctlGridDataSet_MyExams.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlGridDataSet_MyExams.Location = new System.Drawing.Point(3, 10);
            this.ctlGridDataSet_MyExams.Name = "ctlGridDataSet_MyExams";
            this.ctlGridDataSet_MyExams.Size = new System.Drawing.Size(631, 303);
            this.ctlGridDataSet_MyExams.TabIndex = 3;
            this.ClientSize = new System.Drawing.Size(637, 348);
            this.Controls.Add(this.ctlGridDataSet_MyExams);
            this.Name = "frmStart";
            this.Text = "My Exams";
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_MyExams)).EndInit();
            this.ResumeLayout(false);
        }

        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) { SetTexts(); }
                Cursor.Current = Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                Load_ctlGridDataSet_MyExams();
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

        // Analyse
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                // Only a session row (band 0) opens; its questions and answers belong to it.
                if (ctlGridDataSet_MyExams.ActiveRow != null && ctlGridDataSet_MyExams.ActiveRow.Band.Index == 0)
                {
                    clsExam exam = new clsExam(briraRo.foundation._Variables.static_clsData, Convert.ToInt32(ctlGridDataSet_MyExams.ActiveRow.Cells["ExamID"].Value));
                    exam.SessionID = ctlGridDataSet_MyExams.ActiveRow.Cells["SessionID"].Value.ToString();

                    frmExamAnalyse frmExamAnalyse = new frmExamAnalyse();
                    frmExamAnalyse.ShowInTaskbar = false;
                    frmExamAnalyse.input_Parent = MdiParent;
                    frmExamAnalyse.MdiParent = MdiParent;
                    frmExamAnalyse.input_clsExam = exam;
                    frmExamAnalyse.Text = exam.Exam;
                    frmExamAnalyse.Show();
                }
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

        private void ctlGridDataSet_MyExams_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            ctlButton_Left_Click(sender, e);
        }

        public void SetTexts()
        {
            try
            {
                Text = private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Analyse", _Variables.static_LanguageNamespace, "Analyse");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void Load_ctlGridDataSet_MyExams()
        {
            clsUser user = bradavel.users.data._Variables.current_clsUser;

            ctlGridDataSet_MyExams.input_DataSet = new clsExams(briraRo.foundation._Variables.static_clsData).GetMyExams(user.UserID, user.User, user.IsAdmin);
            ctlGridDataSet_MyExams.input_IDColumnHidden = false;
            ctlGridDataSet_MyExams.input_WithFullRowSelect = true;
            ctlGridDataSet_MyExams.input_WithRowSelectors = false;
            ctlGridDataSet_MyExams.input_AllowAddNew = false;
            ctlGridDataSet_MyExams.input_AllowDelete = false;
            ctlGridDataSet_MyExams.input_AllowUpdate = false;
            ctlGridDataSet_MyExams.input_WithDataMerge = false;
            ctlGridDataSet_MyExams.input_WithAutoSizeColumns = true;
            ctlGridDataSet_MyExams.Load();
            ctlGridDataSet_MyExams.SetLayout();
        }
    }
}
