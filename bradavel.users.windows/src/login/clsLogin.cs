/*
 * Runs the sign-in flow of the Windows client. Start prepares the culture and opens the login
 * form, centring it over the main form's saved bounds, and hands the form this instance. The login
 * form then calls Login, which builds the shared clsData connection, checks the user and records
 * the login. On the first login the main form is shown and given ChangeUserContext. Calling that
 * later reopens the login form in switch mode. There, Login logs off the previous user and raises
 * the static ContextSwitched event instead. Loggedin is raised after both successful paths.
 */
using System;
using System.Windows.Forms;

namespace bradavel.users.windows.login
{
	public class clsLogin
	{
		private frmLogin private_frmLogin;
		/// <summary>
		/// This is the main form passed to Start. Login shows it, or notifies it after a switch.
		/// </summary>
		public bradavel.windows.forms.foundation.frmMain private_Target;

		public delegate void clsLogin_ContextSwitched_EventHandler();
		/// <summary>
		/// The event is static, so subscribers receive it from any instance and must unsubscribe
		/// themselves, as frmUserSettings does on closing.
		/// </summary>
		public static event clsLogin_ContextSwitched_EventHandler ContextSwitched;

		public delegate void clsLogin_Loggedin_EventHandler();
		public static event clsLogin_Loggedin_EventHandler Loggedin;

		private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
		private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
		/// <summary>
		/// Once ChangeUserContext sets this flag, it stays true, so every later Login through this
		/// instance takes the switch path.
		/// </summary>
		private bool private_IsContextSwitch = false;

		public clsLogin()
		{
		}

		/// <summary>
		/// Signs in with the values of the login form: connects (clsData raises Connected), checks
		/// and records the user, then shows the main form, which closes the login form. After a
		/// context switch the main form stays and rescans its plug-ins for the new user instead.
		/// False, after a message, keeps the login form open for another try.
		/// </summary>
		public bool Login()
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType = new bradavel.data.convert.clsConvert().GetConnectionType(private_frmLogin.Connection);

				//Connect
				private_frmLogin.SetStatus(private_clsLanguages.GetText("clsLogin.Login.Connect", bradavel.users.foundation._Variables.static_LanguageNamespace, "Connect to") + " " + private_frmLogin.Server, false, "");
				// current_clsData is set before ConnectionCreate, because the Connected handlers
				// read it. Without a database the user tables keep their default database.
				if (private_frmLogin.Database == "")
				{
					bradavel.data._Variables.current_clsData = new bradavel.data.clsData(_ConnectionType, private_frmLogin.Server, private_frmLogin.Username, private_frmLogin.Password);
				}
				else
				{
					bradavel.data._Variables.current_clsData = new bradavel.data.clsData(_ConnectionType, private_frmLogin.Server, private_frmLogin.Database, private_frmLogin.Username, private_frmLogin.Password);
				}
				// The connection type is stored globally next to current_clsData.
				bradavel.data._Variables.current_ConnectionType = _ConnectionType;
				bradavel.data._Variables.current_clsData.ConnectionCreate();
				private_frmLogin.SetStatus("OK", true, "");

				//Check user
				private_frmLogin.SetStatus(private_clsLanguages.GetText("clsLogin.Login.CheckUser", bradavel.users.foundation._Variables.static_LanguageNamespace, "Check User") + " " + private_frmLogin.Username, false, "");
				bradavel.data.clsData _clsData = bradavel.data._Variables.current_clsData;
				// The password is part of the user query, so a wrong one finds no user.
				bradavel.users.data.clsUser _clsUser = new bradavel.users.data.clsUser(ref _clsData, private_frmLogin.Username, private_frmLogin.Password);
				string _Message = "";
				// CheckPlugIns runs only if CheckLogin passed, so _Message holds the text of
				// whichever check failed.
				if (!_clsUser.CheckLogin(out _Message) || !_clsUser.CheckPlugIns(out _Message))
				{
					Cursor.Current = Cursors.Default;
					MessageBox.Show(_Message, bradavel.foundation._Variables.static_Product);
					return false;
				}
				private_frmLogin.SetStatus("OK", true, "");

				//Login
				if (private_IsContextSwitch)
				{
					// The previous user is logged off before current_clsUser is replaced by the
					// new one.
					bradavel.users.data._Variables.current_clsUser.SetLogoff("");
				}
				bradavel.users.data._Variables.current_clsUser = _clsUser;
				_clsUser.SetLogin();

				if (private_IsContextSwitch)
				{
					// The order is: mark the switch, close the login form, let the main form
					// react, then notify the static subscribers.
					_clsUser.SetContextSwitch();
					private_frmLogin.Close();
					private_Target.clsLogin_ContextSwitched();
					if (ContextSwitched != null) { ContextSwitched(); }
				}
				else
				{
					// The main form receives the login form and the context change delegate before
					// it is shown.
					private_Target.input_frmLogin = private_frmLogin;
					private_Target.input_ChangeUserContext = new bradavel.windows.forms.foundation.frmMain.input_DelegateChangeUserContext(ChangeUserContext);
					private_Target.Show();
				}

				if (Loggedin != null) { Loggedin(); }
				return true;
			}
			catch (Exception ex)
			{
				// The cursor set to wait at the start is reset on every failure path.
				Cursor.Current = Cursors.Default;
				bradavel.windows.messaging.clsMessaging.ShowError(ex, private_frmLogin);
				return false;
			}
		}

		/// <summary>
		/// frmMain's "Change User Context": shows the login form again over the main form.
		/// </summary>
		private void ChangeUserContext(bradavel.windows.forms.foundation.frmMain _Target)
		{
			private_IsContextSwitch = true;
			Start(_Target);
		}

		public void Start(bradavel.windows.forms.foundation.frmMain _Target)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				// Forms check this flag before subscribing to the static language and login
				// events.
				bradavel.windows._Variables.static_IsRuntime = true;
				this.private_Target = _Target;
				bradavel.foundation.settings.clsSettings my_clsSettings = new bradavel.foundation.settings.clsSettings();

				// An empty stored culture falls back to "Default".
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

				// All four saved bounds of the main form must be present. Otherwise the login form
				// is centred on the screen.
				if (private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Top", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Left", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Height", bradavel.foundation._Variables.static_RegKeyForms).ToString() != ""
					&& private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Width", bradavel.foundation._Variables.static_RegKeyForms).ToString() != "")
				{
					int int_Top = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Top", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Left = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Left", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Height = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Height", bradavel.foundation._Variables.static_RegKeyForms));
					int int_Width = Convert.ToInt32(private_frmLogin.return_clsSettings.GetSetting("string", _Target.RegistryFormName + ".Width", bradavel.foundation._Variables.static_RegKeyForms));

					// With Top 100, Left 200, Height 600, Width 800 and a login form of 300 by
					// 200, X = 200 + (400 − 150) = 450 and Y = 100 + (300 − 100) = 300, using
					// integer division.
					private_frmLogin.Location = new System.Drawing.Point(int_Left + (int_Width / 2 - (private_frmLogin.return_FormWidth / 2)), int_Top + (int_Height / 2 - (private_frmLogin.return_FormHeight / 2)));
				}
				else
				{
					this.private_frmLogin.StartPosition = FormStartPosition.CenterScreen;
				}
				this.private_frmLogin.Show();
			}
			catch (Exception ex)
			{
				// The error shows with no owner form, since the login form may not exist yet.
				bradavel.windows.messaging.clsMessaging.ShowError(ex, null);
			}
		}
	}
}
