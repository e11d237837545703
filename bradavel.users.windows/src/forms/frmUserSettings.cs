/*
 * Shows and edits the settings rows of one user in an editable online grid. The caller sets
 * input_UserID before the form is shown. Load applies the texts, starts the wait indicator and
 * hides the left button. Shown then subscribes to the static language and context events, binds
 * the grid to the settings table filtered by that user, and stops the waiting. FormClosing removes
 * the same static subscriptions. Every handler catches its own exceptions and reports them through
 * clsMessaging with this form as owner.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.users.windows.forms
{
	public partial class frmUserSettings : bradavel.windows.forms.foundation.frmStandard
	{
		private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
		private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
		private clsUsers private_windows_clsUsers = new clsUsers(bradavel.data._Variables.current_clsData);

		#region "Construction"
		public frmUserSettings()
		{
			InitializeComponent();

			// The right button closes the form. The left one is hidden by SetLayout during Load.
			ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
			ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);

		}
		#endregion

		#region "Events"

		#region "Form"
		private void frmUserSettings_Load(object sender, EventArgs e)
		{
			try
			{
				// The same flag decides whether the language change handler reapplies the texts.
				if (this.input_WithSetTexts)
				{
					this.SetTexts();
				}
				Cursor.Current = Cursors.WaitCursor;
				// The wait started here is only stopped at the end of Shown, so it covers the grid
				// load as well.
				WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

				SetLayout();
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		private void frmUserSettings_Shown(object sender, EventArgs e)
		{
			try
			{
				// static_IsRuntime is set to true by clsLogin.Start, so without that call these
				// subscriptions are skipped.
				if (bradavel.windows._Variables.static_IsRuntime)
				{
					// The static events hold a reference to this form until FormClosing removes
					// the same handlers.
					languages.foundation.clsLanguages.LanguageChanged += new languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
					users.windows.login.clsLogin.ContextSwitched += new login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
				}
				if (this.input_Parent != null)
				{
					this.Icon = this.input_Parent.Icon;
				}
				Load_ctlGridOnline_UserSettings();
				WaitStop();
				Cursor.Current = Cursors.Default;
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		private void frmUserSettings_FormClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				if (bradavel.windows._Variables.static_IsRuntime)
				{
					// Removing with a new delegate instance works because delegates compare equal
					// when target and method match. Without it, a closed form would keep receiving
					// both events.
					languages.foundation.clsLanguages.LanguageChanged -= new languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
					users.windows.login.clsLogin.ContextSwitched -= new login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
				}
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		#endregion

		#region "Controls"
		void ctlButton_Left_Click(object sender, EventArgs e)
		{
			try
			{
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		void ctlButton_Right_Click(object sender, EventArgs e)
		{
			try
			{
				// Closing raises FormClosing, which drops the static subscriptions.
				this.Close();
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		#endregion

		#region "Extern"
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

		#endregion

		#region "Methods"

		#region "Main"
		protected void SetLayout()
		{
			try
			{
				ctlButton_Left.Visible = false;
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
				ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		#endregion

		/// <summary>
		/// The grid is configured first, then Load and SetLayout are called, and only after that
		/// are band columns looked up by name to adjust them.
		/// </summary>
		private void Load_ctlGridOnline_UserSettings()
		{
			try
			{
				this.ctlGridOnline_UserSettings.input_clsData = bradavel.data._Variables.current_clsData;
				this.ctlGridOnline_UserSettings.input_Database = bradavel.data._Variables.current_clsData.GetDatabase(users.data._Variables.static_Database);
				this.ctlGridOnline_UserSettings.input_Schema = users.data._Variables.static_Schema;
				this.ctlGridOnline_UserSettings.input_Table = users.data._Variables.static_table_Settings;
				// With input_UserID 5, this yields "WHERE " + the foreign key attribute + " = 5".
				// With the default 0, only rows whose key is 0 are shown.
				this.ctlGridOnline_UserSettings.input_WHERE = "WHERE " + users.data._Variables.static_attribute_UsersFK + " = " + this.input_UserID.ToString();
				this.ctlGridOnline_UserSettings.input_AllowAddNew = true;
				this.ctlGridOnline_UserSettings.input_AllowUpdate = true;
				this.ctlGridOnline_UserSettings.input_AllowDelete = true;
				this.ctlGridOnline_UserSettings.input_IDColumnHidden = true;
				this.ctlGridOnline_UserSettings.input_WithFilterRow = false;
				this.ctlGridOnline_UserSettings.input_WithFullRowSelect = false;
				this.ctlGridOnline_UserSettings.input_AutoCreatePrimaryKey = true;
				this.ctlGridOnline_UserSettings.Load();
				this.ctlGridOnline_UserSettings.SetLayout();
				// The attribute name is used without square brackets as the column key, so "[X]"
				// becomes "X". Its default value gives rows added in the grid the current user,
				// and the column is then hidden.
				this.ctlGridOnline_UserSettings.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].DefaultCellValue = this.input_UserID;
				this.ctlGridOnline_UserSettings.DisplayLayout.Bands[0].Columns[users.data._Variables.static_attribute_UsersFK.Replace("[", "").Replace("]", "")].Hidden = true;
				// Makes the Key column pick its values from the list built by a fresh clsUsers on
				// the current connection.
				this.ctlGridOnline_UserSettings.DisplayLayout.Bands[0].Columns["Key"].ValueList = (Infragistics.Win.IValueList)new clsUsers(bradavel.data._Variables.current_clsData).GetSettingsGridValueListKey();
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
		#endregion

		/// <summary>
		/// This value is read in Shown to filter and default the rows, so it must be set before the
		/// form is shown.
		/// </summary>
		public int input_UserID = 0;
		public string input_User = "";
	}
}
