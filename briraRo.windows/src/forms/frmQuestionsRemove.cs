/*
 * Lets the user tick questions in a grid and detach them from one exam or one chapter, whichever
 * id the caller set before showing the form. Load sets the title, starts the wait indicator and
 * applies the layout. Shown subscribes to the static language and login events, fills the grid
 * from GetQuestionsInbound and stops the wait indicator. Typing in the search box hides
 * non-matching rows. The left button removes every ticked row through the data layer and closes
 * with OK, and FormClosing removes the subscriptions that Shown added.
 */
namespace briraRo.windows.forms
{
    #region "Using"

    using System;
    using System.Windows.Forms;
    using System.Collections.Generic;
    using System.Data;
    using bradavel.layout.windows;
    using bradavel.foundation;
    using bradavel.windows;
    using bradavel.windows.controls;
    using bradavel.windows.controls.grids.foundation;
    using bradavel.data.convert;
    using bradavel.users.windows;
    using briraRo.data.question;
    using briraRo.foundation;

    #endregion

    public partial class frmQuestionsRemove
    {

        #region "Variables - Private"

        /// <summary>
        /// Provides the translated button captions and the wait text.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();
        /// <summary>
        /// Holds the exam name that Load puts in the title bar.
        /// </summary>
        private string private_OriginalFormText = "";

        #endregion

        #region "Variables - Public"

        /// <summary>
        /// One of input_ExamID or input_ChapterID must be nonzero before the form is shown; zero
        /// marks the one that is not used. With both at zero, no table is built and loading shows
        /// an error.
        /// </summary>
        public int input_ExamID = 0;
        public string input_Exam = "";
        public int input_ChapterID = 0;
        public string input_Chapter = "";

        #endregion

        #region "Events - Controls"

        public frmQuestionsRemove()
        {
            InitializeComponent();

            // Left removes the ticked questions; right closes without changes.
            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        private void frmQuestionsRemove_Load(object sender, EventArgs e)
        {
            try
            {
                // SetTexts runs only when input_WithSetTexts is on.
                if (input_WithSetTexts)
                {
                    SetTexts();
                }
                // The exam name becomes the title, even for a chapter.
                Text = input_Exam;
                private_OriginalFormText = this.Text;
                Cursor.Current = Cursors.WaitCursor;
                // This indicator stays up until the Shown handler has loaded the grid.
                base.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmQuestionsRemove_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Static events hold the form through these handlers until FormClosing
                    // detaches them.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // Loading happens after the form is visible, behind the wait indicator started in
                // Load.
                Load_DataGridView_Questions();

                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmQuestionsRemove_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // The delegate is rebuilt here; delegates with the same target and method are
                    // equal, so the handler added in Shown is detached.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                DataRow dr;

                if (input_ExamID != 0)
                {
                    // The loop walks the bound DataTable, so a ticked row hidden by the search is
                    // removed too.
                    foreach (DataRow _dr in ((DataTable)DataGridView_Questions.DataSource).Rows)
                    {
                        dr = _dr;
                        // Only text equal to "True" marks a row for removal; unticked or empty
                        // cells are left alone.
                        if (dr["Select"].ToString() == "True")
                        {
                            // The Key column holds the question id that is passed to the removal.
                            new clsQuestions(briraRo.foundation._Variables.static_clsData).RemoveFromExam(Convert.ToInt32(dr["Key"].ToString()), input_ExamID);
                        }
                    }

                    // OK is returned even when no row was ticked.
                    DialogResult = DialogResult.OK;
                    Close();
                }

                // Not an else branch, so a chapter id is handled even after the exam branch has
                // run.
                if (input_ChapterID != 0)
                {
                    foreach (DataRow _dr in ((DataTable)DataGridView_Questions.DataSource).Rows)
                    {
                        dr = _dr;
                        if (dr["Select"].ToString() == "True")
                        {
                            new briraRo.data.chapter.clsChapters(briraRo.foundation._Variables.static_clsData).RemoveQuestionFromChapter(Convert.ToInt32(dr["Key"].ToString()), input_ChapterID);
                        }
                    }

                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                // Closes with Cancel and removes nothing.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                // A language switch redraws the captions only under the same flag as Load.
                if (input_WithSetTexts)
                {
                    SetTexts();
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Events - Subscribed"

        private void ctlTextBox_Search_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // An empty grid has no rows to hide and no row to make current.
                if (DataGridView_Questions.Rows.Count == 0)
                {
                    return;
                }

                DataGridViewRow dr;

                if (ctlTextBox_Search.Text != "")
                {
                    // The row at the binding position of the grid cannot be hidden, so the first
                    // matching row is made the current one before the others are hidden. With no
                    // match the current row stays visible.
                    foreach (DataGridViewRow loopDr in DataGridView_Questions.Rows)
                    {
                        // The match is case-sensitive; for example, "Be" finds "Beta" but not
                        // "alphabet".
                        if (loopDr.Cells["Value"].Value.ToString().Contains(ctlTextBox_Search.Text))
                        {
                            loopDr.Visible = true;
                            DataGridView_Questions.CurrentCell = loopDr.Cells["Value"];
                            break;
                        }
                    }
                    foreach (DataGridViewRow loopDr in DataGridView_Questions.Rows)
                    {
                        dr = loopDr;
                        // Every non-matching row is hidden except the current one.
                        if (!dr.Cells["Value"].Value.ToString().Contains(ctlTextBox_Search.Text) && dr != DataGridView_Questions.CurrentRow)
                        {
                            dr.Visible = false;
                        }
                        else
                        {
                            dr.Visible = true;
                        }
                    }
                }
                else
                {
                    // Clearing the search shows every row again.
                    foreach (DataGridViewRow loopDr in DataGridView_Questions.Rows)
                    {
                        dr = loopDr;
                        dr.Visible = true;
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Methods"

        #region "Methods - Protected"

        protected void SetLayout()
        {
            try
            {
                ctlButton_Left.Visible = true;
                ctlButton_Right.Visible = true;

                // Lets the search box apply its own layout.
                ctlTextBox_Search.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Methods - Public"

        public void SetTexts()
        {
            try
            {
                // The "Remove" and "Cancel" fallbacks are used when the language keys give no
                // other text.
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Remove", bradavel.foundation._Variables.static_LanguageNamespace, "Remove");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Methods - Other"

        private void Load_DataGridView_Questions()
        {
            try
            {
                DataTable loopDatatable = null;

                if (input_ExamID != 0)
                {
                    loopDatatable = new clsConvert().GetDataTable<KeyValuePair<int, string>>(new clsQuestions(briraRo.foundation._Variables.static_clsData).GetQuestionsInbound("EXAM", input_ExamID));
                }

                if (input_ChapterID != 0)
                {
                    // The rows offered for removal come from GetQuestionsInbound; the last nonzero
                    // id decides which list is loaded.
                    loopDatatable = new clsConvert().GetDataTable<KeyValuePair<int, string>>(new clsQuestions(briraRo.foundation._Variables.static_clsData).GetQuestionsInbound("CHAPTER", input_ChapterID));
                }

                // This bool column is the tick box that the left button reads.
                loopDatatable.Columns.Add("Select", typeof(bool));
                loopDatatable.Columns["Select"].DefaultValue = (int)0;

                // Columns are created by the binding, so the column settings must come after it.
                DataGridView_Questions.DataSource = loopDatatable;
                DataGridView_Questions.SetLayout();

                // Key holds the id and stays hidden, so the user sees only the text and the tick
                // box.
                DataGridView_Questions.Columns["Key"].Visible = false;
                DataGridView_Questions.Columns["Value"].Width = 10;

                foreach (DataGridViewColumn loopColumn in DataGridView_Questions.Columns)
                {
                    if (loopColumn.Name == "Value")
                    {
                        // Fill gives the question text all the width the tick box does not take.
                        loopColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    }
                }

                DataGridView_Questions.RowHeadersVisible = false;
                DataGridView_Questions.ColumnHeadersVisible = false;

                // The grid lets users tick rows only, not add or delete them.
                DataGridView_Questions.AllowUserToAddRows = false;
                DataGridView_Questions.AllowUserToDeleteRows = false;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #endregion

    }

}
