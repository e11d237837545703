/*
 * Runs the plug-in's user-administration window. It fills a three-band grid of users, their
 * settings and their groups from the shared user data object, and acts on the grid's active row
 * through modal dialogs or direct calls to the user data classes. Load applies texts, starts a
 * wait indicator, sets colours and images and fills the grid. Shown then subscribes to the static
 * language and login-context events at runtime and ends the wait, and FormClosing removes those
 * subscriptions. Most actions that change data reload the grid afterwards. Every handler catches
 * its own exceptions and passes them to clsMessaging.ShowError with this form as owner.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using bradavel.windows;
using bradavel.windows.controls.grids;
using bradavel.users.data;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;   
using bradavel.users.windows.forms;
using bradavel.windows.convert;
using bradavel.windows.controls.buttons;
using bradavel.users.windows.login;
using bradavel.users.windows;
using bradavel.foundation;
using bradavel.users.foundation;
using bradavel.users.foundation.resources;


namespace bradavel.users.forms
{
    public partial class frmStart : frmStandard
    {
        /// <summary>
        /// Used by every GetText call in this form. Each call passes a text key, a language
        /// namespace and an English default.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// Supplies the configurable button colours that SetLayout reads.
        /// </summary>
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

		#region "frmStart Events"

        /// <summary>
        /// The controls only exist once InitializeComponent has run, so the handlers below must be
        /// attached after it. The Load, Shown, FormClosing, grid MouseDown and Groups button
        /// handlers are attached in the designer part instead.
        /// </summary>
        public frmStart()
        {
            InitializeComponent();
            // CONTROL EVENTS
            this.ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            // The right button closes the window, and SetTexts captions it with the localized
            // Close text.
            this.ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            // Create User is attached here rather than in the designer part, and it forwards to
            // the add-user handler with the button as sender.
            this.ctlButton_CreateUser.Click += new EventHandler(ctlButton_CreateUser_Click);
            // A double-click on a row opens the edit dialog, but only for top-level user rows.
            this.ctlGridDataSet_Users.DoubleClickRow += new Infragistics.Win.UltraWinGrid.DoubleClickRowEventHandler(ctlGridDataSet_Users_DoubleClickRow);
        }

		#endregion

        #region "frmStart Form Events"

        //Main Load Event
        private void frmStart_Load(object sender, EventArgs e)
        {
            // SET LAYOUT
            try
            {
                // SET LANGUAGE TEXTS
                if (input_WithSetTexts == true) { SetTexts(); }
                // SET CURSOR
                Cursor.Current = Cursors.WaitCursor;
                // WAIT
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                // LAYOUT
                SetLayout();
                // LOAD DEFAULT DATA
                Load_ctlGridDataSet_Users();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }
        
        //Main Shown Event
        private void frmStart_Shown(object sender, EventArgs e)
        {
            // ACTUALIZE USER INFO
            try
            {
                // DO EVENT HANDLERS (RUNTIME)
                if (bradavel.windows._Variables.static_IsRuntime == true) {
                    // Subscribed only at runtime, not in the designer. The matching removal in
                    // FormClosing matters because these are static events, which would otherwise
                    // keep a reference to this form after it closes.
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    // A switch of login context triggers a reload of the user grid.
                    clsLogin.ContextSwitched += new clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }
                // SET ICON
                Icon = new clsConvert().GetIconFromBitmap(_Variables.static_PlugInImage);              
                // WAIT
                WaitStop();
                // SET CURSOR
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        //Main FormClosing Event
        private void frmStart_FormClosing(object sender, FormClosingEventArgs e)
        {
            // DISSOCIATE EVENTS
            try
            {
                // DISSOCIATE EVENT HANDLERS (RUNTIME)
                if (bradavel.windows._Variables.static_IsRuntime == true) {
                    // Removing through a new delegate instance works because delegate equality
                    // compares target and method, so this detaches exactly the handler added in
                    // Shown.
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    clsLogin.ContextSwitched -= new clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }
        #endregion

        #region "frmStart Control Events"
            
        //Button Left Click
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            // ACTION
            try
            {
                
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        //Button Right Click
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            // CLOSE FORM
            try
            {
                // A fresh clsStart is created only to call its Close before this form itself
                // closes.
                new clsStart().Close();
                this.Close();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Shares the add-user path with ToolStripMenuItem_AddUser_Click. Because this button is
        /// passed as sender, the new dialog's title becomes the button's caption, which SetTexts
        /// localizes.
        /// </summary>
        private void ctlButton_CreateUser_Click(Object sender, EventArgs e)
        {
            try
            {
                ToolStripMenuItem_AddUser_Click(sender, e);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Opens group management modally over this form with a localized title. The user grid is
        /// not reloaded after it closes.
        /// </summary>
        private void ctlButton_Groups_Click(Object sender, EventArgs e)
        {
            try
            {
                // INSTANTIATE OBJECT
                var obj_frmGroups = new bradavel.users.windows.forms.frmGroups();
                // FORM PROPERTIES
                obj_frmGroups.Text = private_clsLanguages.GetText("global.Groups", bradavel.foundation._Variables.static_LanguageNamespace, "Groups");
                // The dialog is centred over this form and shown as a sizable tool window with no
                // taskbar entry, the same setup the other dialogs here use.
                obj_frmGroups.input_Parent = this;
                obj_frmGroups.input_DoCenterForm = true;
                obj_frmGroups.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                obj_frmGroups.ShowInTaskbar = false;
                // FORM OPEN
                obj_frmGroups.ShowDialog();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }



        private void ctlGridDataSet_Users_MouseDown(Object sender, MouseEventArgs e)
		{
			try
            {
				
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Routes double-clicks to the edit handler after checking which band the row belongs to.
		/// </summary>
		private void ctlGridDataSet_Users_DoubleClickRow(Object sender, DoubleClickRowEventArgs e)
		{
			try
            {
                // ActiveRow is null when no row has been activated, and the double-click then does
                // nothing.
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    // Band 0 holds the users. Child rows in band 1 (settings) and band 2 (groups)
                    // are not opened.
                    if (this.ctlGridDataSet_Users.ActiveRow.Band.Index == 0)
                    {
                        // The edit handler does not read its arguments, so null sender and args
                        // are enough.
                        ToolStripMenuItem_EditUser_Click(null, null);
                    }               
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }
        
        #endregion

        #region "frmStart Events Overrides"

		// CONTROL FEEDBACK
		protected new void clsLanguages_LanguageChanged()
		{
			// LANGUAGE CHANGED
			try
            {
                // Texts are re-applied only when input_WithSetTexts is set, matching the check in
                // frmStart_Load. The grid's column captions are not refreshed here; they are set
                // only when the grid is reloaded.
                if (input_WithSetTexts == true) { SetTexts(); }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Reloads the grid through the same path used at start, so it reflects the data after the
		/// login context switches.
		/// </summary>
		private void clsLogin_ContextSwitched()
		{
			try
            {
                //ACTUALIZE USERS
                Load_ctlGridDataSet_Users();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        #endregion

        #region "frmStart ContextMenu"

        /// <summary>
        /// Opens frmUser in ADD mode and reloads the grid on OK. The sender is cast to Control so
        /// its Text can become the dialog title; the Create User button that calls this satisfies
        /// that.
        /// </summary>
        private void ToolStripMenuItem_AddUser_Click(Object sender, EventArgs e)
		{
			try
            {
                // INSTANTIATE OBJECT
                var obj_frmUser = new frmUser();
                // FORM PROPERTIES
                obj_frmUser.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                obj_frmUser.ShowInTaskbar = false;
                // Unlike the other dialogs, which are parented to this form, the add dialog gets
                // this form's MDI parent. MdiParent is null when this form is not an MDI child.
                obj_frmUser.input_Parent = this.MdiParent;
                obj_frmUser.input_DoCenterForm = true;
                //FORM INPUT
                obj_frmUser.input_ActionType = "ADD";
                obj_frmUser.Text = ((Control)sender).Text;
                //FORM OPEN
                if (obj_frmUser.ShowDialog() == DialogResult.OK)
                {
                    //LOAD GRID
                    Load_ctlGridDataSet_Users();
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}
		
		/// <summary>
		/// Opens frmUser in UPDATE mode for the active row, passing the user's ID and name; the
		/// name also becomes the dialog title. The grid reloads on OK.
		/// </summary>
		private void ToolStripMenuItem_EditUser_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {        
                    // INSTANTIATE OBJECT
                    frmUser obj_frmUser = new frmUser();
                    // FORM PROPERTIES
                    obj_frmUser.Text = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // Column keys are the attribute names with square brackets removed, so a name
                    // written as [X] is looked up as X. The cell value goes through ToString and
                    // Convert.ToInt32, so a non-numeric value throws a FormatException that the
                    // catch below reports.
                    obj_frmUser.input_UserID = Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString());   
                    obj_frmUser.input_User = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // FORM PROPERTIES
                    obj_frmUser.input_Parent = this;
                    // This dialog is parented to this form, while the add dialog is parented to
                    // the MDI parent.
                    obj_frmUser.input_DoCenterForm = true;
                    obj_frmUser.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                    obj_frmUser.ShowInTaskbar = false;
                    //FORM INPUT
                    obj_frmUser.input_ActionType = "UPDATE";
                    //FORM OPEN
                    if (obj_frmUser.ShowDialog() == DialogResult.OK)
                    {
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Deletes the active user after a Yes/No confirmation.
		/// </summary>
		private void ToolStripMenuItem_DeleteUser_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    // The question ends with the user's name on a new line, and the caption is the
                    // product name. Button2 (No) is the default, so pressing Enter does not
                    // delete.
                    if (MessageBox.Show(private_clsLanguages.GetText("frmStart.ToolStripMenuItem_DeleteUser_Click.Question", bradavel.users.foundation._Variables.static_LanguageNamespace, "Are you sure you like to delete the selected user ?") + Environment.NewLine + this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString(), bradavel.foundation._Variables.static_Product, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
                    {
                        // Deletes by ID through a new clsUsers built on the shared data
                        // connection, then reloads the grid. An answer of No leaves everything
                        // unchanged.
                        new bradavel.users.data.clsUsers(bradavel.data._Variables.current_clsData).DeleteUser(Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString()));
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Follows the same pattern as editing: frmUserSettings gets the active row's ID and name,
		/// and the grid reloads on OK so the settings band is rebuilt.
		/// </summary>
		private void ToolStripMenuItem_UserSettings_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {        
                    // INSTANTIATE OBJECT
                    frmUserSettings obj_frmUserSettings = new frmUserSettings();
                    // FORM PROPERTIES
                    obj_frmUserSettings.Text = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // The ID is parsed from the cell text, and the name is read from the same User
                    // column that supplies the title.
                    obj_frmUserSettings.input_UserID = Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString());
                    obj_frmUserSettings.input_User = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // FORM PROPERTIES
                    obj_frmUserSettings.input_Parent = this;
                    obj_frmUserSettings.input_DoCenterForm = true;
                    obj_frmUserSettings.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                    obj_frmUserSettings.ShowInTaskbar = false;
                    //FORM OPEN
                    if (obj_frmUserSettings.ShowDialog() == DialogResult.OK)
                    {
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Opens frmUserPermissions with the active row's ID and name, and reloads the grid on OK.
		/// </summary>
		private void ToolStripMenuItem_UserPermissions_Click(Object sender, EventArgs e)
		{
			try
            {
               if (this.ctlGridDataSet_Users.ActiveRow != null)
               {        
                    // INSTANTIATE OBJECT
                    frmUserPermissions obj_frmUserPermissions = new frmUserPermissions();
                    // FORM PROPERTIES
                    obj_frmUserPermissions.Text = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // Uses the same bracket-stripped ID lookup and integer conversion as the edit
                    // handler.
                    obj_frmUserPermissions.input_UserID = Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString());
                    obj_frmUserPermissions.input_User = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // FORM PROPERTIES
                    obj_frmUserPermissions.input_Parent = this;
                    obj_frmUserPermissions.input_DoCenterForm = true;
                    obj_frmUserPermissions.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                    obj_frmUserPermissions.ShowInTaskbar = false;
                    //FORM OPEN
                    if (obj_frmUserPermissions.ShowDialog() == DialogResult.OK)
                    {
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }           
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

        /// <summary>
        /// Edits a single user setting through the generic input dialog instead of a dedicated
        /// form.
        /// </summary>
        private void ToolStripMenuItem_UserAddress_Click(Object sender, EventArgs e)
		{
			try
            {
                // Without an active row there is no user ID, so nothing opens.
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    // The address is kept as the user's setting "Address".
                    bradavel.users.data.clsUser obj_clsUser = new bradavel.users.data.clsUser(ref bradavel.data._Variables.current_clsData, Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString()));
                    // The input dialog is pre-filled with the stored address, and its description
                    // joins the localized label and the user's name with a space.
                    bradavel.windows.forms.frmInput obj_frmInput = new bradavel.windows.forms.frmInput();
                    obj_frmInput.input_Parent = this;
                    obj_frmInput.input_DoCenterForm = true;
                    obj_frmInput.input_Description = private_clsLanguages.GetText("global.UserAddress", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Address") + " " + this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    obj_frmInput.input_Text = obj_clsUser.GetSetting("Address");
                    if (obj_frmInput.ShowDialog() == DialogResult.OK)
                    {
                        // The new text is saved only after OK. The reload then rebuilds the
                        // settings band with the stored value.
                        obj_clsUser.SetSetting("Address", obj_frmInput.return_Text);
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Sets a password through the generic input dialog with masked entry. The user object is
		/// created only after OK, and the grid is not reloaded; its password column is hidden in
		/// any case.
		/// </summary>
		private void ToolStripMenuItem_SetUserPassword_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    bradavel.windows.forms.frmInput obj_frmInput = new bradavel.windows.forms.frmInput();
                    obj_frmInput.input_Parent = this;
                    obj_frmInput.input_DoCenterForm = true;
                    // Each typed character is displayed as an asterisk.
                    obj_frmInput.input_PasswordChar = "*";
                    obj_frmInput.input_Description = private_clsLanguages.GetText("global.SetUserPassword", bradavel.users.foundation._Variables.static_LanguageNamespace, "Set User password") + " " + this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    if (obj_frmInput.ShowDialog() == DialogResult.OK)
                    {
                        // The text from the dialog is passed to SetUserPassword as returned, for
                        // the user whose ID is in the active row.
                        new bradavel.users.data.clsUser(ref bradavel.data._Variables.current_clsData, Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString())).SetUserPassword(obj_frmInput.return_Text);
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Opens frmUserDetails with the active row's ID and name, and reloads the grid on OK.
		/// </summary>
		private void ToolStripMenuItem_UserDetails_Click(Object sender, EventArgs e)
		{
            try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {   
                    // INSTANTIATE OBJECT
                    frmUserDetails obj_frmUserDetails = new frmUserDetails();
                    // FORM PROPERTIES
                    obj_frmUserDetails.Text = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // Uses the same ID parsing as the other per-user dialogs, so a non-numeric ID
                    // cell ends in the catch below.
                    obj_frmUserDetails.input_UserID = Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString());
                    obj_frmUserDetails.input_User = this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // FORM PROPERTIES
                    obj_frmUserDetails.input_Parent = this;
                    obj_frmUserDetails.input_DoCenterForm = true;
                    obj_frmUserDetails.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                    obj_frmUserDetails.ShowInTaskbar = false;
                    //FORM OPEN
                    if (obj_frmUserDetails.ShowDialog() == DialogResult.OK)
                    {
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
             }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Lets the user pick one group to join from a list selector and adds the user to it.
		/// </summary>
		private void ToolStripMenuItem_UserGroupsAdd_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    // A single clsUser on the shared data connection serves the group list, each
                    // ID lookup and the final AddUserGroup call.
                    bradavel.users.data.clsUser obj_clsUser = new bradavel.users.data.clsUser(ref bradavel.data._Variables.current_clsData, Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString()));
                    // Only the groups the user is not in are offered.
                    bradavel.windows.forms.frmListSelector obj_frmListSelector = new bradavel.windows.forms.frmListSelector();
                    obj_frmListSelector.input_Parent = this;
                    obj_frmListSelector.input_DoCenterForm = true;
                    obj_frmListSelector.input_Description = private_clsLanguages.GetText("global.AddUserGroup", bradavel.users.foundation._Variables.static_LanguageNamespace, "Add user group") + " " + this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    // Each group name becomes a {ID, name} string pair for the selector.
                    // GetGroupID is called once per listed group.
                    foreach (string lGroup in obj_clsUser.GetUserGroups(true))
                    {
                        obj_frmListSelector.input_List.Add(new string[] { obj_clsUser.GetGroupID(lGroup).ToString(), lGroup });
                    }
                    // A return_ID of 0 counts as no selection, so OK without a choice adds
                    // nothing.
                    if (obj_frmListSelector.ShowDialog() == DialogResult.OK && obj_frmListSelector.return_ID != 0)
                    {
                        obj_clsUser.AddUserGroup(obj_frmListSelector.return_ID);
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		/// <summary>
		/// Lets the user pick one of the groups they belong to and removes them from it.
		/// </summary>
		private void ToolStripMenuItem_UserGroupsRemove_Click(Object sender, EventArgs e)
		{
			try
            {
                if (this.ctlGridDataSet_Users.ActiveRow != null)
                {
                    // Built the same way as in the add handler, from the active row's ID parsed to
                    // an integer.
                    bradavel.users.data.clsUser obj_clsUser = new bradavel.users.data.clsUser(ref bradavel.data._Variables.current_clsData, Convert.ToInt32(this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_ID.Replace("[", "").Replace("]", "")].Value.ToString()));
                    // Only the groups the user is in are offered.
                    bradavel.windows.forms.frmListSelector obj_frmListSelector = new bradavel.windows.forms.frmListSelector();
                    obj_frmListSelector.input_Parent = this;
                    obj_frmListSelector.input_DoCenterForm = true;
                    obj_frmListSelector.input_Description = private_clsLanguages.GetText("global.RemoveUserGroup", bradavel.users.foundation._Variables.static_LanguageNamespace, "Remove user group") + " " + this.ctlGridDataSet_Users.ActiveRow.Cells[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Value.ToString();
                    foreach (string lGroup in obj_clsUser.GetUserGroups(false))
                    {
                        obj_frmListSelector.input_List.Add(new string[] { obj_clsUser.GetGroupID(lGroup).ToString(), lGroup });
                    }
                    // As with adding, OK with a return_ID of 0 changes nothing.
                    if (obj_frmListSelector.ShowDialog() == DialogResult.OK && obj_frmListSelector.return_ID != 0)
                    {
                        // Removes the group by the selected ID, then reloads the grid so its
                        // groups band is rebuilt.
                        obj_clsUser.RemoveUserGroup(obj_frmListSelector.return_ID);
                        //LOAD GRID
                        Load_ctlGridDataSet_Users();
                    }
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

		private void ToolStripMenuItem_Groups_Click(Object sender, EventArgs e)
		{
			try
            {
               
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
		}

        #endregion

        #region "frmStart methods"

        // LAYOUT
        protected void SetLayout()
        {
            // SETS INITIAL LAYOUT SETTINGS
            try
            {
                // HIDE CONTROL BUTTON
                this.ctlButton_Left.Visible = false;

                // SIZES
                this.ctlButton_CreateUser.Size = new System.Drawing.Size(80, 80);
                // Both buttons are given 80 by 80 again before their own SetLayout calls run.
                this.ctlButton_Groups.Size = new System.Drawing.Size(80, 80);                

                //ctlButton_CreateUser CONTROLS
                this.ctlButton_CreateUser.SetLayout();
                // Alignment, colours and image are set after the button's own SetLayout, so these
                // are the values that remain.
                this.ctlButton_CreateUser.TextAlign = ContentAlignment.TopCenter;
                // GetLayout receives a key, the button's current colour and the layout namespace,
                // and its result is cast to Color. A result of any other type makes the cast
                // throw, and the catch below reports it.
                this.ctlButton_CreateUser.FlatAppearance.MouseOverBackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateUser.FlatAppearance.MouseOverBackColor", this.ctlButton_CreateUser.FlatAppearance.MouseOverBackColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateUser.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateUser.BackColor", this.ctlButton_CreateUser.BackColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateUser.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateUser.ForeColor", this.ctlButton_CreateUser.ForeColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                // Text sits at the top centre and the image at the bottom left of the square
                // button.
                this.ctlButton_CreateUser.Image = Resources.users_create_small;
                this.ctlButton_CreateUser.ImageAlign = ContentAlignment.BottomLeft;

                //ctlButton_Groups CONTROLS
                this.ctlButton_Groups.SetLayout();
                this.ctlButton_Groups.TextAlign = ContentAlignment.TopCenter;
                // Uses the same key pattern as Create User, with this button's name inside the
                // key.
                this.ctlButton_Groups.FlatAppearance.MouseOverBackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_Groups.FlatAppearance.MouseOverBackColor", this.ctlButton_Groups.FlatAppearance.MouseOverBackColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                this.ctlButton_Groups.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_Groups.BackColor", this.ctlButton_Groups.BackColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                this.ctlButton_Groups.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStart.ctlButton_Groups.ForeColor", this.ctlButton_Groups.ForeColor, bradavel.users.windows._Variables.static_LayoutNamespace);
                this.ctlButton_Groups.Image = Resources.users_groups_small;
                this.ctlButton_Groups.ImageAlign = ContentAlignment.BottomLeft;                

                // IMAGES
                this.ToolStripMenuItem_DeleteUser.Image = Resources.users_remove;
                // The settings, address and details items all share the plain users image.
                this.ToolStripMenuItem_EditUser.Image = Resources.users_edit;
                this.ToolStripMenuItem_UserSettings.Image = Resources.users;
                this.ToolStripMenuItem_UserPermissions.Image = Resources.users_permissions;
                this.ToolStripMenuItem_UserAddress.Image = Resources.users;
                this.ToolStripMenuItem_SetUserPassword.Image = Resources.users_password;
                this.ToolStripMenuItem_UserDetails.Image = Resources.users;
                this.ToolStripMenuItem_UserGroupsAdd.Image = Resources.users_groups_add;
                this.ToolStripMenuItem_UserGroupsRemove.Image = Resources.users_groups_remove;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        // LANGUAGE SUPPORT
        public void SetTexts()
        {
            // SETS LANGUAGE TEXTS
            try
            {
                // With an MDI container set, the title gets a number as well: GetUpperBound(0) of
                // the MdiChildren array plus one, which is its length. With 3 children the bound
                // is 2, so the title ends in (#3).
                if (_Variables.static_MDIContainer != null)
                {
                    Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion + 
                        " (#" + Convert.ToString(Convert.ToInt32(_Variables.static_MDIContainer.MdiChildren.GetUpperBound(0).ToString()) + 1) + ")";
                }
                else { Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version")+ " " + _Variables.static_PlugInVersion; }

                // CONTROLS           
                this.ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");               
                // Create User is looked up in the users language namespace, while Close and Groups
                // come from the global foundation namespace.
                this.ctlButton_CreateUser.Text = private_clsLanguages.GetText("global.CreateUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Create User");
                this.ctlButton_Groups.Text = private_clsLanguages.GetText("global.Groups", bradavel.foundation._Variables.static_LanguageNamespace, "Groups");

                // CONTEXTMENU MENUITEMS
                this.ToolStripMenuItem_DeleteUser.Text = private_clsLanguages.GetText("global.DeleteUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Delete User");
                // Menu texts override the designer's English captions and use the users language
                // namespace.
                this.ToolStripMenuItem_EditUser.Text = private_clsLanguages.GetText("global.EditUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Edit User");
                this.ToolStripMenuItem_UserSettings.Text = private_clsLanguages.GetText("global.UserSettings", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Settings");
                this.ToolStripMenuItem_UserPermissions.Text = private_clsLanguages.GetText("global.UserPermissions", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Permissions");
                this.ToolStripMenuItem_UserAddress.Text = private_clsLanguages.GetText("global.UserAddress", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Address");
                this.ToolStripMenuItem_SetUserPassword.Text = private_clsLanguages.GetText("global.SetUserPassword", bradavel.users.foundation._Variables.static_LanguageNamespace, "Set User password");
                this.ToolStripMenuItem_UserDetails.Text = private_clsLanguages.GetText("global.UserDetails", bradavel.users.foundation._Variables.static_LanguageNamespace, "User Details");
                // These keys match the descriptions shown in the group selector dialogs, so menu
                // item and dialog read alike.
                this.ToolStripMenuItem_UserGroupsAdd.Text = private_clsLanguages.GetText("global.AddUserGroup", bradavel.users.foundation._Variables.static_LanguageNamespace, "Add user group");
                this.ToolStripMenuItem_UserGroupsRemove.Text = private_clsLanguages.GetText("global.RemoveUserGroup", bradavel.users.foundation._Variables.static_LanguageNamespace, "Remove user group");
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }
        
        #endregion

        #region "ctlGridDataSet_Users Events"

        // LOAD STARTUP GRIDS
        private void Load_ctlGridDataSet_Users()
        {
            try
            {
                // The shared user object reloads its data first, and the grid then binds to its
                // return_DataSet_ALLUsers.
                bradavel.users.data._Variables.current_clsUser.LoadData(true);
                this.ctlGridDataSet_Users.input_DataSet = bradavel.users.data._Variables.current_clsUser.return_DataSet_ALLUsers;
                // The grid is read-only: adding, deleting and in-place updating are all turned
                // off, so every change goes through the dialogs and menu items.
                this.ctlGridDataSet_Users.input_IDColumnHidden = true;
				// A filter row is shown on the user band, and the designer's group-by box stays
				// hidden.
				this.ctlGridDataSet_Users.input_WithFilterRow = true;
				this.ctlGridDataSet_Users.input_WithGroupByBox = false;
				this.ctlGridDataSet_Users.input_WithFullRowSelect = true;
				this.ctlGridDataSet_Users.input_WithRowSelectors = false;
				this.ctlGridDataSet_Users.input_AllowAddNew = false;
				this.ctlGridDataSet_Users.input_AllowDelete = false;
				this.ctlGridDataSet_Users.input_AllowUpdate = false;
                this.ctlGridDataSet_Users.input_WithDataMerge = false;
                this.ctlGridDataSet_Users.input_WithAutoSizeColumns = true;
                // Load binds the data set and SetLayout applies the grid's own layout. The band
                // settings below come after both because they look up bands and columns by key.
                this.ctlGridDataSet_Users.Load();
                this.ctlGridDataSet_Users.SetLayout();

                //LAYOUT BAND-0 (Users)
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_GUID.Replace("[", "").Replace("]", "")].Hidden = true;
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_ParentFK.Replace("[", "").Replace("]", "")].Hidden = true;
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_Password.Replace("[", "").Replace("]", "")].Hidden = true;

                // Captions come from the users language namespace with English defaults.
                // Description is the exception and uses the global namespace.
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.User", bradavel.users.foundation._Variables.static_LanguageNamespace, "User");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_IsAdmin.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.IsAdmin", bradavel.users.foundation._Variables.static_LanguageNamespace, "Administrator");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_IsLocked.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.IsLocked", bradavel.users.foundation._Variables.static_LanguageNamespace, "Locked");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_IsOnline.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.IsOnline", bradavel.users.foundation._Variables.static_LanguageNamespace, "Online");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_Expiry.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.Expiry", bradavel.users.foundation._Variables.static_LanguageNamespace, "Expiry");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_LastLogin.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.LastLogin", bradavel.users.foundation._Variables.static_LanguageNamespace, "Last Login");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_LastLogoff.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.LastLogoff", bradavel.users.foundation._Variables.static_LanguageNamespace, "Last Logoff");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_Executable.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Users.column.Executable", bradavel.users.foundation._Variables.static_LanguageNamespace, "Executable");
                this.ctlGridDataSet_Users.DisplayLayout.Bands[0].Columns[bradavel.users.data._Variables.static_attribute_Description.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description");

                //LAYOUT BAND-1 (UsersSettings)
                this.ctlGridDataSet_Users.DisplayLayout.Bands[1].ColHeadersVisible = false;
                this.ctlGridDataSet_Users.DisplayLayout.Bands[1].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
                // The foreign key back to the user is hidden in the settings band.
                this.ctlGridDataSet_Users.DisplayLayout.Bands[1].Columns[bradavel.users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].Hidden = true;

                //LAYOUT BAND-2 (UsersGroups)
                this.ctlGridDataSet_Users.DisplayLayout.Bands[2].ColHeadersVisible = false;
                this.ctlGridDataSet_Users.DisplayLayout.Bands[2].Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
                // The groups band hides the same foreign key column.
                this.ctlGridDataSet_Users.DisplayLayout.Bands[2].Columns[bradavel.users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }
        #endregion
    }
}
