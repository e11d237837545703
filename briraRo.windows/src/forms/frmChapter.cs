/*
 * Shows the record whose ID is input_ChapterID in an attribute grid inside a dialog with two
 * buttons. Load sets button texts and layout and starts a wait indicator. Shown subscribes to
 * static language and context events, then configures and loads the grid, then stops the wait
 * indicator. The left button checks mandatory fields, saves through the grid and closes with OK,
 * and the right button closes with Cancel. Callers must set the input fields before the form
 * loads, because Load reads input_ActionType and Shown reads input_ChapterID.
 */
using System;
using System.Windows.Forms;

namespace briraRo.windows.forms
{
    public partial class frmChapter : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary>
        /// Used by SetTexts for the button captions and by Load for the wait message.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages    private_clsLanguages    = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout             private_clsLayout       = new bradavel.layout.windows.clsLayout();

        private string                                         private_OriginalFormText = "";

        /// <summary>
        /// Both helpers are built on the shared static_clsData; the windows helper supplies the
        /// grid's hidden columns and column captions.
        /// </summary>
        private briraRo.windows.chapter.clsChapters              private_windows_clsChapters = new briraRo.windows.chapter.clsChapters(foundation._Variables.static_clsData);
        private briraRo.data.chapter.clsChapters                 private_data_clsChapters    = new briraRo.data.chapter.clsChapters(foundation._Variables.static_clsData);

        #region input

        /// <summary>
        /// SetTexts shows Create for "ADD" and Update for any other value, but the left button only
        /// saves and closes when the value is exactly "ADD" or "UPDATE"; for any other value a
        /// click does nothing.
        /// </summary>
        public string input_ActionType  = "ADD";
        /// <summary>
        /// Passed to the grid as input_ID in Load_ctlGridAttributesOffline_Answer, so it selects
        /// which record the grid loads.
        /// </summary>
        public int    input_ChapterID   = 0; 
        public string input_Chapter     = ""; 

        #endregion

        #region frmChapter()

        public frmChapter()
        {
            InitializeComponent();
            // Click handlers are attached once per instance, right after InitializeComponent
            // creates the form's controls.
            ctlButton_Left.Click  += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        #endregion

        #region frmChapter_Load()

        /// <summary>
        /// Load runs before the form is first shown, so the wait indicator started here stays up
        /// until Shown finishes loading the grid and calls WaitStop.
        /// </summary>
        private void frmChapter_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) { SetTexts(); }

                // Captures the form title as it is at load time.
                private_OriginalFormText = this.Text;

                Cursor.Current = Cursors.WaitCursor;

                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                // Layout
                SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region frmChapter_Shown()

        private void frmChapter_Shown(object sender, EventArgs e)
        {
            try
            {
                // Subscriptions happen only when static_IsRuntime is true.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // A static event keeps a reference to this form until the handler is removed,
                    // which FormClosing does.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged  += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler (clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched       += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler      (clsLogin_ContextSwitched); 
                }

                // load
                Load_ctlGridAttributesOffline_Answer();

                // Load_ctlGridAttributesOffline_Answer catches and shows its own exceptions, so a
                // failing grid load still reaches WaitStop and the cursor reset.
                WaitStop();

                // cursor default
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region frmChapter_FormClosing()

        private void frmChapter_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Removal with a newly built delegate works because delegates compare equal when
                // target and method match.
                bradavel.languages.foundation.clsLanguages.LanguageChanged  -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler (clsLanguages_LanguageChanged);
                bradavel.users.windows.login.clsLogin.ContextSwitched       -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler      (clsLogin_ContextSwitched);
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        
        #endregion

        #region ctlButton_Left_Click()

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                // If CheckMandatorys(true) returns false, the dialog stays open and nothing is
                // saved.
                if (input_ActionType == "ADD")
                {
                    if (ctlGridAttributesOffline_Chapter.CheckMandatorys(true) == false) { return; }

                    ctlGridAttributesOffline_Chapter.Save();

                    // If Save throws, the catch shows the error and the form stays open, so the
                    // caller only gets OK after a save that completed without an exception.
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    this.Close();
                }

                // This branch runs the same check, save and close steps as the "ADD" branch.
                if (input_ActionType == "UPDATE") // Edit
                {
                    if (ctlGridAttributesOffline_Chapter.CheckMandatorys(true) == false) { return; }

                    ctlGridAttributesOffline_Chapter.Save();

                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region ctlButton_Right_Click()

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                // Closes without calling Save, so grid edits are not written and the caller gets
                // Cancel.
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion


        #region clsLanguages_LanguageChanged()

        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                // Re-applies the button captions in the new language, gated by input_WithSetTexts
                // like the call in Load.
                if (input_WithSetTexts) { SetTexts(); }
            }
            catch (Exception exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(exception, this);
            }
        }
        
        #endregion

        #region clsLogin_ContextSwitched()

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(exception, this);
            }
        }
        
        #endregion

        #region SetLayout()

        /// <summary>
        /// Makes both dialog buttons visible.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                // Left
                ctlButton_Left.Visible = true;
             
                // Right
                ctlButton_Right.Visible = true;
            }
            catch (Exception exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(exception, this);
            }
        }

        #endregion

        #region SetText()

        public void SetTexts()
        {
            try
            {
                // Left
                if (input_ActionType == "ADD")
                {
                    // For example, input_ActionType "UPDATE" takes the else branch and the left
                    // button reads the "global.Update" text.
                    ctlButton_Left.Text  = private_clsLanguages.GetText("global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create");
                }
                else
                {
                    ctlButton_Left.Text  = private_clsLanguages.GetText("global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update");
                }
                // Right
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            }
            catch (Exception exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(exception, this);
            }
        }

        #endregion

        /// <summary>
        /// Configures the grid in a fixed order: clear the data source, set the data context and
        /// record ID, the style, then database, schema, table and column settings, and only then
        /// call Load and SetLayout, which run against these inputs.
        /// </summary>
        private void Load_ctlGridAttributesOffline_Answer()
        {
            try
            {
                ctlGridAttributesOffline_Chapter.DataSource                 = null;

                ctlGridAttributesOffline_Chapter.input_clsData              = foundation._Variables.static_clsData;

                // Record
                ctlGridAttributesOffline_Chapter.input_ID                   = input_ChapterID;

                // Style
                 ctlGridAttributesOffline_Chapter.input_Attribute_ID         = data._Variables.static_attribute_Chapters_ID;
                // Sets the grid row height to 30.
                ctlGridAttributesOffline_Chapter.input_RowHeight            = 30;

                // Data
                ctlGridAttributesOffline_Chapter.input_Database             = data._Variables.static_Database;
                ctlGridAttributesOffline_Chapter.input_Schema               = data._Variables.static_schema_exam;
                ctlGridAttributesOffline_Chapter.input_Table                = data._Variables.static_table_Chapters;
                ctlGridAttributesOffline_Chapter.input_ColumnsHidden        = private_windows_clsChapters.GetGridColumnsHidden();
                // Default values, templates and value lists are passed as null.
                ctlGridAttributesOffline_Chapter.input_ColumnsDefaultValues = null;
                ctlGridAttributesOffline_Chapter.input_ColumnsTemplates     = null;
                ctlGridAttributesOffline_Chapter.input_ColumnsValueLists    = null;
                ctlGridAttributesOffline_Chapter.input_ColumnsTexts         = private_windows_clsChapters.GetGridColumnsTexts();

                // Load must come after all the input assignments above, and SetLayout after Load.
                ctlGridAttributesOffline_Chapter.Load();

                ctlGridAttributesOffline_Chapter.SetLayout();
            }
            catch (Exception exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(exception, this);
            }
        }
    }
}
