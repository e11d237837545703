using System;
using System.Windows.Forms;

namespace bradavel.users.windows.login
{
	public class clsLogin
	{
		private frmLogin private_frmLogin;
		public bradavel.windows.forms.foundation.frmMain private_Target;

		public delegate void clsLogin_ContextSwitched_EventHandler();
		public static event clsLogin_ContextSwitched_EventHandler ContextSwitched;

		public delegate void clsLogin_Loggedin_EventHandler();
		public static event clsLogin_Loggedin_EventHandler Loggedin;

		private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();

		public clsLogin()
		{
		}

		public void Start(bradavel.windows.forms.foundation.frmMain _Target)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				// Set before anything else so forms opened after login subscribe to the static
				// language and context events.
				bradavel.windows._Variables.static_IsRuntime = true;
				this.private_Target = _Target;
				bradavel.foundation.settings.clsSettings my_clsSettings = new bradavel.foundation.settings.clsSettings();

				// An empty saved culture means none was stored, and "Default" is used instead.
				if (my_clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
				{
					languages.foundation._Variables.static_currentCulture = my_clsSettings.GetSetting("string", "currentCulture", bradavel.foundation._Variables.static_RegKeySettings).ToString();
				}
				else
				{
					languages.foundation._Variables.static_currentCulture = "Default";
				}

				this.private_frmLogin = new frmLogin();
				private_frmLogin.input_CallingInstance = this;

				// All four saved bounds must be present; if any is missing the window falls back
				// to screen centring.
				if (private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Top", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Left", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Height", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Width", bradavel.foundation._Variables.static_RegKeyForms).ToString() != "")
				{
					// Each value is read again after the emptiness check; a non-empty value that
					// is not a whole number makes Convert.ToInt32 throw, and the login window is
					// then not shown.
					int int_Top = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Top", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Left = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Left", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Height = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Height", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Width = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Width", bradavel.foundation._Variables.static_RegKeyForms));

					// Centres the login window over the saved main-window rectangle: left 100,
					// width 800 and a 300-wide login gives 100 + (400 - 150) = 350.
					private_frmLogin.Location = new System.Drawing.Point(int_Left + (int_Width / 2 - (private_frmLogin.return_FormWidth / 2)), int_Top + (int_Height / 2 - (private_frmLogin.return_FormHeight / 2)));
				}
				else
				{
					this.private_frmLogin.StartPosition = FormStartPosition.CenterScreen;
				}
				// Show is non-modal, so Start returns while the login window stays open.
				this.private_frmLogin.Show();
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, null);
			}
		}
	}
}
