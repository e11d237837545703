/*
 * Edits the permission rows of one user in an online data grid. Load applies language texts,
 * starts a wait cursor and indicator, and hides the left button. Shown then subscribes to the
 * static language and login-context events, binds and loads the grid, and stops the wait
 * indicator. FormClosing detaches those same handlers. In rows whose type cell reads "PlugIn", the
 * value cell's button opens a file picker and stores the chosen file's name. input_UserID must be
 * set before the form is shown, because it both filters the rows and fills the foreign key of new
 * rows.
 */
using System;
using System.IO;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using bradavel.users.windows;
using bradavel.foundation;
using bradavel.windows;
using bradavel.windows.messaging;
using bradavel.windows.controls;
using bradavel.windows.controls.grids;
using bradavel.windows.controls.grids.foundation;
using bradavel.windows.forms.foundation;
using bradavel.data;
using bradavel.languages.foundation;
using bradavel.layout.windows;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;

namespace bradavel.users.windows.forms
{
    public partial class frmUserPermissions : bradavel.windows.forms.foundation.frmStandard
    {
        // constructor (standard)
        public frmUserPermissions()
        {
            InitializeComponent();

            ctlButton_Left.Click += new System.EventHandler(ctlButton_Left_Click);
            // The right button closes the form, and SetTexts sets its caption.
            ctlButton_Right.Click += new System.EventHandler(ctlButton_Right_Click);
        }

        #region events

        private void frmUserPermissions_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) SetTexts();
                
                // The wait cursor and indicator are stopped only at the end of the Shown handler,
                // after the grid has loaded, so they span both events.
                Cursor.Current = Cursors.WaitCursor;
                base.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                SetLayout();
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void frmUserPermissions_Shown(object sender, EventArgs e)
        {
            try
            {
                // Both events are static, so each subscription keeps this form reachable until
                // FormClosing removes it; the runtime check keeps design-time hosts from
                // subscribing.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // The icon is copied only when a parent form was supplied.
                if (input_Parent != null) this.Icon = input_Parent.Icon;

                Load_ctlGridOnline_UserPermissions();
                
                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void frmUserPermissions_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Removing with a new delegate works because delegates compare equal by target
                    // and method, which matches the instance added in Shown.
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        #endregion

        #region events (buttons)

        private void ctlButton_Left_Click(object sender, System.EventArgs e)
        {
            try
            {
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void ctlButton_Right_Click(object sender, System.EventArgs e)
        {
            try
            {
                base.Close();
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        #endregion

        #region user events

        /// <summary>
        /// Captions are refreshed on a language change only if the form was opened with
        /// input_WithSetTexts.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (input_WithSetTexts) SetTexts();
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void ctlGridOnline_UserPermissions_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            try
            {
                // Grid column keys carry no square brackets, so the stored attribute name is
                // stripped first; for example, a name written as [Type] becomes Type. Rows of any
                // other type ignore the button click. A null type value makes ToString throw, and
                // that error is caught and shown.
                if (e.Cell.Row.Cells[users.data._Variables.static_attribute_Type.Replace("[", "").Replace("]", "")].Value.ToString() == "PlugIn")
                {
                    OpenFileDialog dialogOpenFile = new OpenFileDialog();

                    dialogOpenFile.InitialDirectory = bradavel.foundation._Variables.static_PlugInDirectory;
                    // The filter uses the "description|pattern" format, with the same search
                    // pattern in both halves.
                    dialogOpenFile.Filter = "PlugIn (" + bradavel.foundation._Variables.static_PlugInFileSearch + ")|" + bradavel.foundation._Variables.static_PlugInFileSearch;
                    dialogOpenFile.Title = "PlugIn";
                    dialogOpenFile.FilterIndex = 1;
                    // RestoreDirectory puts the process's current directory back after the dialog
                    // closes, so browsing does not change later relative paths.
                    dialogOpenFile.RestoreDirectory = true;

                    if (dialogOpenFile.ShowDialog() == DialogResult.OK)
                    {
                        FileInfo info = new FileInfo(dialogOpenFile.FileName);
                        // Only the file name, without its folder, is written to the cell; a picked
                        // path ending in a.dll stores just a.dll.
                        e.Cell.Value = info.Name;
                    }
                }
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        #endregion                       

        #region user methods

        protected void SetLayout()
        {
            try
            {
                // The left button is hidden, so only the right close button is offered.
                this.ctlButton_Left.Visible = false;
            }
            catch (Exception error) 
            {
                clsMessaging.ShowError(error, this);
            }
        }

        public void SetTexts()
        {
            try
            {
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        private void Load_ctlGridOnline_UserPermissions()
        {
            try
            {
                // The grid's connection, table and options must all be set before Load, which
                // reads them to fetch and bind the rows.
                ctlGridOnline_UserPermissions.input_clsData = bradavel.data._Variables.current_clsData;
                ctlGridOnline_UserPermissions.input_Database = bradavel.data._Variables.current_clsData.GetDatabase(users.data._Variables.static_Database);
                ctlGridOnline_UserPermissions.input_Schema = users.data._Variables.static_Schema;
                ctlGridOnline_UserPermissions.input_Table = users.data._Variables.static_table_Permissions;
                // The filter is built by text concatenation of the numeric user ID, so only this
                // user's permission rows are loaded and edited.
                ctlGridOnline_UserPermissions.input_WHERE = "WHERE " + users.data._Variables.static_attribute_UsersFK + " = " + input_UserID.ToString();
                ctlGridOnline_UserPermissions.input_AllowAddNew = true;
                ctlGridOnline_UserPermissions.input_AllowUpdate = true;
                ctlGridOnline_UserPermissions.input_AllowDelete = true;
                ctlGridOnline_UserPermissions.input_IDColumnHidden = true;
                ctlGridOnline_UserPermissions.input_WithFilterRow = false;
                ctlGridOnline_UserPermissions.input_WithFullRowSelect = false;
                ctlGridOnline_UserPermissions.input_AutoCreatePrimaryKey = true;
                // The grid's own click-cell-button handling is turned off; the form attaches its
                // own handler below.
                ctlGridOnline_UserPermissions.input_WithClickCellButtonEvent = false;
                ctlGridOnline_UserPermissions.Load();
                ctlGridOnline_UserPermissions.SetLayout();
                
                // Removing before adding leaves exactly one subscription if this method runs
                // again, because removing a handler that is not attached does nothing.
                ctlGridOnline_UserPermissions.ClickCellButton -= new CellEventHandler(ctlGridOnline_UserPermissions_ClickCellButton);
                ctlGridOnline_UserPermissions.ClickCellButton += new CellEventHandler(ctlGridOnline_UserPermissions_ClickCellButton);
                
                // Column settings are applied after Load and SetLayout so the band's columns
                // exist. New rows default their user foreign key to this user, and the key column
                // is hidden because it is always that value.
                ctlGridOnline_UserPermissions.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].DefaultCellValue = input_UserID;
                ctlGridOnline_UserPermissions.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].Hidden = true;
                // The group foreign key is hidden as well, since this grid edits permissions only
                // per user.
                ctlGridOnline_UserPermissions.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_GroupsFK.Replace("[", "").Replace("]", "")].Hidden = true;
                // EditButton style draws a button in each value cell; clicking it raises
                // ClickCellButton, which opens the plug-in picker above.
                ctlGridOnline_UserPermissions.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_Value.Replace("[", "").Replace("]", "")].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;
                // The type column gets a drop-down list of permission types built by clsUsers over
                // the current data connection.
                ctlGridOnline_UserPermissions.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_Type.Replace("[", "").Replace("]", "")].ValueList = new clsUsers(bradavel.data._Variables.current_clsData).GetPermissionsGridValueListTypes();
            }
            catch (Exception error)
            {
                clsMessaging.ShowError(error, this);
            }
        }

        #endregion

    }
}
