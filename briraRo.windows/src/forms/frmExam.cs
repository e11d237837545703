/*
 * A dialog for creating or editing one exam record through an attribute grid, which also links the
 * saved exam to a group. The caller sets the input_ fields before showing the form. Load sets
 * button captions, starts a wait cursor and indicator, and shows both footer buttons. Shown
 * subscribes to the static language and login events at runtime, configures and loads the grid,
 * and then ends the wait. The left button validates, checks for a duplicate name, saves, links the
 * exam to the group and closes with OK; the right button closes with Cancel, and FormClosing
 * detaches the static handlers.
 */
using System;
using System.Data;
using System.Windows.Forms;

namespace briraRo.windows.forms
{
    public partial class frmExam : bradavel.windows.forms.foundation.frmStandard
    {
        private bradavel.windows.controls.grids.ctlGridAttributesOffline ctlGridAttributesOffline_Exam;

        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout            private_clsLayout    = new bradavel.layout.windows.clsLayout();

        /// <summary>
        /// Holds the form caption as it stands at the end of Load's SetTexts step.
        /// </summary>
        private string private_OriginalFormText = "";

        /// <summary>
        /// Supplies the grid's column configuration (hidden columns, defaults, templates, value
        /// lists, texts) from the shared data object.
        /// </summary>
        private briraRo.windows.exam.clsExams private_windows_clsExams = new briraRo.windows.exam.clsExams(briraRo.foundation._Variables.static_clsData);
        /// <summary>
        /// Handles the exam-name existence checks and the group linking in the button handler, on
        /// the same shared data object as the grid.
        /// </summary>
        private briraRo.data.exam.clsExams    private_data_clsExams    = new briraRo.data.exam.clsExams(briraRo.foundation._Variables.static_clsData);

        /// <summary>
        /// The click handler acts only for exactly "ADD" or "UPDATE" (case-sensitive), so any other
        /// value makes the left button do nothing.
        /// </summary>
        public string input_ActionType = "ADD";
        /// <summary>
        /// Passed to the grid as the record ID to load, and used in UPDATE to link the exam to the
        /// group; it stays 0 unless the caller sets it.
        /// </summary>
        public int    input_ExamID     = 0;
        /// <summary>
        /// The exam's name before editing; UPDATE compares the grid value to it to decide whether a
        /// duplicate check is needed.
        /// </summary>
        public string input_Exam       = "";
        public int    input_GroupID    = 0;

        public frmExam()
        {
            InitializeComponent();

            // Attached once per instance in the constructor, after InitializeComponent.
            this.ctlButton_Left.Click  += new EventHandler(this.ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(this.ctlButton_Right_Click);
        }

        private void frmExam_Load(object sender, EventArgs e)
        {
            try
            {
                if (this.input_WithSetTexts)
                {
                    this.SetTexts();
                }

                // Runs after the optional SetTexts.
                this.private_OriginalFormText = this.Text;

                // The wait cursor and WaitStart begin here but end only in Shown, after the grid
                // has loaded, so the indicator covers the time between the two events.
                Cursor.Current = Cursors.WaitCursor;

                this.WaitStart(this.private_clsLanguages.GetText("global.Wait", briraRo.foundation._Variables.static_LanguageNamespace, "waiting"));

                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmExam_Shown(object sender, EventArgs e)
        {
            try
            {
                // Handlers are attached only at runtime.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // These are static events, so the handlers are detached again in
                    // FormClosing.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched      += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }

                // Load_ctlGridAttributesOffline_Exam catches and shows its own exceptions, so
                // WaitStop and the cursor reset still run if loading the grid fails.
                this.Load_ctlGridAttributesOffline_Exam();

                this.WaitStop();

                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmExam_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Detaching with a new delegate works because delegates compare equal by target
                // and method; it runs whether or not Shown attached the handlers.
                bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                bradavel.users.windows.login.clsLogin.ContextSwitched      -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        //Buttons

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.input_ActionType == "ADD")
                {
                    // CheckMandatorys(true) returning false leaves the dialog open with nothing
                    // saved.
                    if (!this.ctlGridAttributesOffline_Exam.CheckMandatorys(true))
                    {
                        return;
                    }
                    else
                    {
                        // A new exam whose name is already stored shows the message and leaves the
                        // form open, so nothing is written.
                        if (private_data_clsExams.Exists(this.ctlGridAttributesOffline_Exam.GetValue(briraRo.data._Variables.static_attribute_Exams_Exam).ToString()))
                        {
                            MessageBox.Show(private_clsLanguages.GetText("frmExam.Exam.Exists", briraRo.foundation._Variables.static_LanguageNamespace, "Exam already exists"), bradavel.foundation._Variables.static_Name);

                            return;
                        }
                        else
                        {
                            // Save runs before AddToGroup. In ADD the exam is linked by the name
                            // read from the grid, not by input_ExamID.
                            this.ctlGridAttributesOffline_Exam.Save();

                            this.private_data_clsExams.AddToGroup(this.ctlGridAttributesOffline_Exam.GetValue(briraRo.data._Variables.static_attribute_Exams_Exam).ToString(), this.input_GroupID);

                            // DialogResult is set before Close so a ShowDialog caller receives OK.
                            this.DialogResult = DialogResult.OK;
                            this.Close();
                        }
                    }
                }

                // This is a separate if rather than an else; the ADD branch always returns or
                // closes before it is reached.
                if (this.input_ActionType == "UPDATE")
                {
                    if (!this.ctlGridAttributesOffline_Exam.CheckMandatorys(true))
                    {
                        return;
                    }
                    else
                    {
                        // The duplicate check is skipped when the name is unchanged, because the
                        // record would match itself. For example, with input_Exam "Math" and grid
                        // value "Math" it saves at once; with grid value "Algebra" it calls
                        // Exists("Algebra") and stops if that name is taken.
                        if (this.input_Exam != this.ctlGridAttributesOffline_Exam.GetValue(briraRo.data._Variables.static_attribute_Exams_Exam).ToString())
                        {
                            if (private_data_clsExams.Exists(this.ctlGridAttributesOffline_Exam.GetValue(briraRo.data._Variables.static_attribute_Exams_Exam).ToString()))
                            {
                                MessageBox.Show(private_clsLanguages.GetText("frmExam.Exam.Exists", briraRo.foundation._Variables.static_LanguageNamespace, "Exam already exists"), bradavel.foundation._Variables.static_Name);

                                return;
                            }
                        }

                        this.ctlGridAttributesOffline_Exam.Save();

                        // In UPDATE the link uses the known input_ExamID rather than the name.
                        this.private_data_clsExams.AddToGroup(this.input_ExamID, this.input_GroupID);

                        this.DialogResult = DialogResult.OK;
                        this.Close();
                    }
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
                // Closing with Cancel saves nothing.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        //Language
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts)
                {
                    this.SetTexts();
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        
        //context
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

        //Load & Set
        protected void SetLayout()
        {
            try
            {
                // Both footer buttons are made visible, the left one for Create/Update and the
                // right one for Cancel.
                this.ctlButton_Left.Visible  = true;    
                this.ctlButton_Right.Visible = true;

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        
        public void SetTexts()
        {
            try
            {
                // Any action type other than exactly "ADD" gets the Update caption.
                if (this.input_ActionType == "ADD")
                {
                    this.ctlButton_Left.Text = private_clsLanguages.GetText("global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create");
                }
                else
                {
                    this.ctlButton_Left.Text = private_clsLanguages.GetText("global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update");
                }

                this.ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }


        private void Load_ctlGridAttributesOffline_Exam()
        {
            try
            {
                // Clearing DataSource first means a repeated call rebuilds the grid from the
                // inputs below instead of keeping the old rows.
                this.ctlGridAttributesOffline_Exam.DataSource = null;

                this.ctlGridAttributesOffline_Exam.input_clsData                    = briraRo.foundation._Variables.static_clsData;
                // In ADD this is 0 unless the caller sets an ID.
                this.ctlGridAttributesOffline_Exam.input_ID                         = this.input_ExamID;
                this.ctlGridAttributesOffline_Exam.input_Attribute_ID               = briraRo.data._Variables.static_attribute_Exams_ID;
                // Sets the grid's row height to 30.
                this.ctlGridAttributesOffline_Exam.input_RowHeight                  = 30;
                this.ctlGridAttributesOffline_Exam.input_Database                   = briraRo.data._Variables.static_Database;
                this.ctlGridAttributesOffline_Exam.input_Schema                     = briraRo.data._Variables.static_schema_exam;
                this.ctlGridAttributesOffline_Exam.input_Table                      = briraRo.data._Variables.static_table_Exams;
                // The column settings come from the windows-side clsExams.
                this.ctlGridAttributesOffline_Exam.input_ColumnsHidden              = this.private_windows_clsExams.GetGridColumnsHidden();
                this.ctlGridAttributesOffline_Exam.input_ColumnsDefaultValues       = this.private_windows_clsExams.GetGridColumnsDefaultValues();
                this.ctlGridAttributesOffline_Exam.input_ColumnsTemplates           = this.private_windows_clsExams.GetGridColumnsTemplates();
                this.ctlGridAttributesOffline_Exam.input_ColumnsValueLists          = this.private_windows_clsExams.GetGridColumnsValueLists();
                this.ctlGridAttributesOffline_Exam.input_ColumnsTexts               = this.private_windows_clsExams.GetGridColumnsTexts();
                // Every input_ value is assigned before Load, and SetLayout runs on the loaded
                // grid afterwards.
                this.ctlGridAttributesOffline_Exam.Load();
                this.ctlGridAttributesOffline_Exam.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
    }
}
