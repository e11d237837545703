/*
 * Shows a dialog that adds or updates one help record through an attribute grid. The caller sets
 * the input_ fields before showing it. Load applies captions and starts a wait indicator. Shown
 * subscribes to static language and login events, configures and loads the grid, then stops the
 * wait. The left button validates and saves the grid, closing with OK, and the right button closes
 * with Cancel. FormClosing removes the static subscriptions that Shown added.
 */
using System;
using System.Windows.Forms;

namespace briraRo.windows.forms
{
    public partial class frmHelp : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary>
        /// Supplies the localized captions used for the wait message and for the button texts.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        /// <summary>
        /// Filled in Load with the form's title as it stands after SetTexts has run.
        /// </summary>
        private string private_OriginalFormText = "";
        /// <summary>
        /// Provides the hidden columns, default values, value lists and column texts that configure
        /// the help grid.
        /// </summary>
        private briraRo.windows.help.clsHelps private_windows_clsHelps = new windows.help.clsHelps(foundation._Variables.static_clsData);
        private briraRo.data.help.clsHelps private_data_clsHelps = new data.help.clsHelps(foundation._Variables.static_clsData);

        /// <summary>
        /// Compared exactly against "ADD" and "UPDATE". It picks the left button's caption and
        /// whether that button saves. With any other value the caption reads Update, but clicking
        /// does nothing.
        /// </summary>
        public string input_ActionType = "ADD";
        /// <summary>
        /// Passed together with input_ParentID to GetGridColumnsDefaultValues, which builds the
        /// grid's column defaults that tie the record to its parent.
        /// </summary>
        public string input_HelpFKAttribute = "";
        public int input_ParentID = 0;
        /// <summary>
        /// Becomes the grid's input_ID, which tells it which help record to load. 0 is the default
        /// for a new entry.
        /// </summary>
        public int input_HelpID = 0;
        public string input_Help = "";

        public frmHelp()
        {
            this.InitializeComponent();

            // The designer code wires only the form's Load, Shown and FormClosing events, so the
            // button clicks are hooked up here.
            this.ctlButton_Left.Click += new EventHandler(this.ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(this.ctlButton_Right_Click);
        }

        private void frmHelp_Load(object sender, EventArgs e)
        {
            try
            {
                if (this.input_WithSetTexts) this.SetTexts();

                // Runs after SetTexts, so any caption it changed is already in place when the
                // title is captured.
                this.private_OriginalFormText = this.Text;

                Cursor.Current = Cursors.WaitCursor;
                // The wait started here stays up through Shown, covering the grid load, and is
                // stopped there.
                base.WaitStart(this.private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHelp_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // These static events are unsubscribed in FormClosing, so the static
                    // publishers do not keep a reference to the dialog after it closes. The subscription
                    // happens only at runtime, not in the designer.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }

                // Runs after the form is first displayed, while the wait indicator started in Load
                // is still showing.
                this.Load_ctlGridAttributesOffline_Help();

                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHelp_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Removing with a new delegate instance works because delegates compare equal
                    // when they share the same target and method.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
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
                // The ADD and UPDATE paths are identical here. CheckMandatorys(true) returning
                // false leaves the dialog open without saving.
                if (this.input_ActionType == "ADD")
                {
                    if (!this.ctlGridAttributesOffline_Help.CheckMandatorys(true)) return;

                    this.ctlGridAttributesOffline_Help.Save();
                    // The caller sees OK only after Save has run. If Save throws, the error is
                    // shown and the form stays open.
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }

                if (this.input_ActionType == "UPDATE")
                {
                    if (!this.ctlGridAttributesOffline_Help.CheckMandatorys(true)) return;

                    this.ctlGridAttributesOffline_Help.Save();
                    this.DialogResult = DialogResult.OK;
                    this.Close();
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
                // Closes without saving, so the grid's edits are discarded.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Raised by the static LanguageChanged event while the dialog is open, so the captions
        /// follow a language switch.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts) this.SetTexts();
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

        /// <summary>
        /// Called from Load so both dialog buttons are visible before the form is shown.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                this.ctlButton_Left.Visible = true;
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
                // Any value but "ADD" falls into the else branch, so an unknown action type is
                // labelled Update.
                if (this.input_ActionType == "ADD")
                    this.ctlButton_Left.Text = this.private_clsLanguages.GetText("global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create");
                else
                    this.ctlButton_Left.Text = this.private_clsLanguages.GetText("global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update");

                this.ctlButton_Right.Text = this.private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void Load_ctlGridAttributesOffline_Help()
        {
            try
            {
                // Clears any earlier binding before the inputs below are set, so Load binds fresh
                // data.
                this.ctlGridAttributesOffline_Help.DataSource = null;
                // Every input_ value must be set before Load is called, and SetLayout runs after
                // Load, once the grid has its columns.
                this.ctlGridAttributesOffline_Help.input_clsData = foundation._Variables.static_clsData;
                this.ctlGridAttributesOffline_Help.input_ID = this.input_HelpID;
                this.ctlGridAttributesOffline_Help.input_Attribute_ID = data._Variables.static_attribute_Help_ID;
                // Fixed height of 30 for every grid row.
                this.ctlGridAttributesOffline_Help.input_RowHeight = 30;
                this.ctlGridAttributesOffline_Help.input_Database = data._Variables.static_Database;
                this.ctlGridAttributesOffline_Help.input_Schema = data._Variables.static_schema_exam;
                this.ctlGridAttributesOffline_Help.input_Table = data._Variables.static_table_Help;
                this.ctlGridAttributesOffline_Help.input_ColumnsHidden = this.private_windows_clsHelps.GetGridColumnsHidden();
                // Default values depend on the caller's foreign-key attribute and parent ID. With
                // the defaults "" and 0, the grid receives whatever the helper returns for those
                // values.
                this.ctlGridAttributesOffline_Help.input_ColumnsDefaultValues = this.private_windows_clsHelps.GetGridColumnsDefaultValues(this.input_HelpFKAttribute, this.input_ParentID);
                this.ctlGridAttributesOffline_Help.input_ColumnsValueLists = this.private_windows_clsHelps.GetGridColumnsValueLists();
                this.ctlGridAttributesOffline_Help.input_ColumnsTexts = this.private_windows_clsHelps.GetGridColumnsTexts();
                this.ctlGridAttributesOffline_Help.Load();
                this.ctlGridAttributesOffline_Help.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
    }
}
