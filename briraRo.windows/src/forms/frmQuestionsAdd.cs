/*
 * Lets the user tick questions in a grid and attach them to one exam or one chapter, whichever id
 * the caller set before showing the form. Load sets the title, starts the wait indicator and
 * applies the layout. Shown subscribes to the library's static language and login events, fills
 * the grid and stops the wait indicator. The search box hides non-matching grid rows. The left
 * button sends every ticked row to the data layer and closes with OK. FormClosing removes the
 * static event subscriptions that Shown added.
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

    public partial class frmQuestionsAdd
    {

        #region "Variables - Private"

        /// <summary>
        /// Source of the translated button captions and the wait message.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();
        /// <summary>
        /// Set in Load to the exam name used as the window title.
        /// </summary>
        private string private_OriginalFormText = "";

        #endregion

        #region "Variables - Public"

        /// <summary>
        /// Caller sets exactly one of input_ExamID or input_ChapterID to a nonzero value before
        /// showing the form; zero means not in use. If both stay zero, the grid table is never
        /// built and loading reports an error instead of filling the grid.
        /// </summary>
        public int input_ExamID = 0;
        public string input_Exam = "";
        public int input_ChapterID = 0;
        public string input_Chapter = "";

        #endregion

        #region "Events - Controls"

        public frmQuestionsAdd()
        {
            InitializeComponent();

            // The left button commits the ticked questions and the right button cancels.
            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        private void frmQuestionsAdd_Load(object sender, EventArgs e)
        {
            try
            {
                // Captions are translated only when input_WithSetTexts is on; otherwise the
                // buttons keep their existing text.
                if (input_WithSetTexts)
                {
                    SetTexts();
                }
                // The title is the exam name even when a chapter id is supplied.
                Text = input_Exam;
                private_OriginalFormText = this.Text;
                Cursor.Current = Cursors.WaitCursor;
                // The wait indicator started here is stopped in the Shown handler after the grid
                // has been filled, so it stays up while the questions load.
                base.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmQuestionsAdd_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // These are static events, so they would keep the form reachable after it
                    // closes; FormClosing removes the same two handlers.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // The grid is filled in Shown rather than Load, so the window is already on screen
                // while the data is fetched.
                Load_DataGridView_Questions();

                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmQuestionsAdd_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // A new delegate for the same method and instance compares equal to the one
                    // added in Shown, so this removes that subscription.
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
                    // The loop reads the bound DataTable, not the grid rows, so a ticked row that
                    // the search box has hidden is still assigned.
                    foreach (DataRow _dr in ((DataTable)DataGridView_Questions.DataSource).Rows)
                    {
                        dr = _dr;
                        // Only a cell whose text is "True" counts; a cleared tick or an empty cell
                        // is skipped.
                        if (dr["Select"].ToString() == "True")
                        {
                            // Each ticked question is assigned to the exam by its Key, the id
                            // hidden in the grid.
                            new clsQuestions(briraRo.foundation._Variables.static_clsData).AssignToExam(Convert.ToInt32(dr["Key"].ToString()), input_ExamID);
                        }
                    }

                    // The form closes with OK even when nothing was ticked.
                    base.DialogResult = DialogResult.OK;
                    base.Close();
                }

                // Checked independently of the exam branch, so if both ids were set, both would be
                // processed.
                if (input_ChapterID != 0)
                {
                    foreach (DataRow _dr in ((DataTable)DataGridView_Questions.DataSource).Rows)
                    {
                        dr = _dr;
                        if (dr["Select"].ToString() == "True")
                        {
                            new briraRo.data.chapter.clsChapters(briraRo.foundation._Variables.static_clsData).AddQuestionToChapter(Convert.ToInt32(dr["Key"].ToString()), input_ChapterID);
                        }
                    }

                    base.DialogResult = DialogResult.OK;
                    base.Close();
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
                // Closes with Cancel and writes nothing.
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
                if (input_WithSetTexts)
                {
                    // Captions are refreshed when the application language changes, under the same
                    // input_WithSetTexts switch as in Load.
                    this.SetTexts();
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
                // With an empty grid there is nothing to filter and no row to make current.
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
                        // Contains is case-sensitive; for example, searching "Be" matches "Beta"
                        // but not "alphabet".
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
                        // Every row that does not contain the text is hidden, except the current
                        // row.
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
                    // An empty search shows every row again.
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
                // Both buttons inherited from the base form are made visible.
                ctlButton_Left.Visible = true;
                ctlButton_Right.Visible = true;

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
                // Captions come from language keys, with "Add" and "Cancel" as fallback text.
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Add", bradavel.foundation._Variables.static_LanguageNamespace, "Add");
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
                    // The Key and Value column names used below come from the properties of
                    // KeyValuePair; for the add form the list comes from GetQuestionsOutbound.
                    loopDatatable = new clsConvert().GetDataTable<KeyValuePair<int, string>>(new clsQuestions(briraRo.foundation._Variables.static_clsData).GetQuestionsOutbound("EXAM", input_ExamID));
                }

                if (input_ChapterID != 0)
                {
                    loopDatatable = new clsConvert().GetDataTable<KeyValuePair<int, string>>(new clsQuestions(briraRo.foundation._Variables.static_clsData).GetQuestionsOutbound("CHAPTER", input_ChapterID));
                }

                // The bool column supplies the tick box that ctlButton_Left_Click reads row by
                // row.
                loopDatatable.Columns.Add("Select", typeof(bool));
                loopDatatable.Columns["Select"].DefaultValue = (int)0;

                // Columns exist only after binding, so every column setting below must follow this
                // line.
                DataGridView_Questions.DataSource = loopDatatable;
                DataGridView_Questions.SetLayout();

                // Key holds the question id; it is hidden, leaving only the question text and the
                // tick box.
                DataGridView_Questions.Columns["Key"].Visible = false;
                DataGridView_Questions.Columns["Value"].Width = 10;

                foreach (DataGridViewColumn loopColumn in DataGridView_Questions.Columns)
                {
                    if (loopColumn.Name == "Value")
                    {
                        // Fill makes the question text take the width left over by the tick box.
                        loopColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    }
                }

                DataGridView_Questions.RowHeadersVisible = false;
                DataGridView_Questions.ColumnHeadersVisible = false;

                // Users can only tick rows; they cannot add or delete them.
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
