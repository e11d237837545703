/*
 * Starts the Windows Forms application. It sets up rendering and a shared ApplicationContext, then
 * finds an XML config file named after the executable in the executable's folder. From that file
 * it reads Name, Product and Company, falling back to defaults when a value is empty. Version
 * strings and registry key paths are derived next; the keys depend on Product, so Product must be
 * set first. Handlers for database connection and login events are attached before the main form
 * is created and the login is started, and the message loop then runs on the shared context.
 */
using System;
using bradavel.foundation;
using System.Windows.Forms;
using bradavel.windows;
using System.IO;
using System.Reflection;
using bradavel.windows.forms.foundation;
using bradavel.windows.forms;
using bradavel.foundation.settings;

namespace briraRo
{
	public class clsBase
    {
        /// <summary>
        /// Shared settings reader used for every lookup from the XML config file.
        /// </summary>
        private static bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        private static bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        
        /// <summary>
        /// Windows Forms needs a single-threaded COM apartment on the UI thread.
        /// </summary>
        [STAThread]
		static void Main()
		{
			try
			{
				// Both rendering calls must run before any window is created;
				// SetCompatibleTextRenderingDefault throws once one exists.
				Application.EnableVisualStyles();
				Application.SetCompatibleTextRenderingDefault(false);
				// The shared context drives Application.Run below, so the loop ends only when this
				// context is exited, not when a particular form closes.
				bradavel.windows._Variables.static_ApplicationContext = new ApplicationContext();
				bradavel.windows._Variables.static_IsRuntime = true;

				// Example: a CodeBase ending in "/briraRo.exe" yields "briraRo.xml"; only the
				// ".exe" and ".EXE" spellings are replaced.
				briraRo.foundation._Variables.static_ConfigFile = Path.GetFileName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(".exe", ".xml").Replace(".EXE", ".xml");
                // CodeBase is a URI; its LocalPath is the plain local path of the executable.
                briraRo.foundation._Variables.static_ConfigPathFile = Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath) + "\\" + briraRo.foundation._Variables.static_ConfigFile;
                // Keeps the trailing backslash so file names can be appended directly.
                briraRo.foundation._Variables.static_ConfigPath = Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath) + "\\";

                // Each setting is read once for the test and again for the value; an empty result
                // selects the default in the else branch.
                if (private_clsSettings.GetSetting("string", "Name", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString() != "")
                {
                    bradavel.foundation._Variables.static_Name = private_clsSettings.GetSetting("string", "Name", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString();
                }
                else
                {
                    bradavel.foundation._Variables.static_Name = "briraRo";
                }

                if (private_clsSettings.GetSetting("string", "Product", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString() != "")
                {
                    bradavel.foundation._Variables.static_Product = private_clsSettings.GetSetting("string", "Product", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString();
                }
                else
                {
                    bradavel.foundation._Variables.static_Product = "briraRo";
                }
                
                if (private_clsSettings.GetSetting("string", "Company", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString() != "")
                {
                    bradavel.foundation._Variables.static_Company = private_clsSettings.GetSetting("string", "Company", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString();
                }
                else
                {
                    bradavel.foundation._Variables.static_Company = "Example Software GmbH";
                }

                bradavel.foundation._Variables.static_Version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                bradavel.foundation._Variables.static_VersionShort = Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() + "." + Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString();
                // With the default Product this gives "briraRo\settings", and the two keys below
                // become "briraRo\settings\lists" and "briraRo\settings\forms".
                bradavel.foundation._Variables.static_RegKeySettings = bradavel.foundation._Variables.static_Product + "\\settings";
                bradavel.foundation._Variables.static_RegKeySettingsLists = bradavel.foundation._Variables.static_Product + "\\settings\\lists";
                bradavel.foundation._Variables.static_RegKeyForms = bradavel.foundation._Variables.static_Product + "\\settings\\forms";

                // LogoColor has no fallback and is stored as read, even when empty.
                briraRo.foundation._Variables.static_LogoColor = private_clsSettings.GetSetting("string", "LogoColor", false, briraRo.foundation._Variables.static_ConfigPathFile, briraRo.foundation._Variables.static_SettingsTable).ToString();

                // Each subscription uses a fresh clsBase instance; the handlers rely on no
                // instance fields, only on static state.
                bradavel.data.clsData.Connected += new bradavel.data.clsData.clsData_Connected_EventHandler(new clsBase().clsData_Connected);
                
                bradavel.users.windows.login.clsLogin.Loggedin += new bradavel.users.windows.login.clsLogin.clsLogin_Loggedin_EventHandler(new clsBase().clsLogin_Loggedin);

                _Variables.static_frmMain = new bradavel.windows.forms.foundation.frmMain();

                // The main form is passed to the login rather than shown here.
                new bradavel.users.windows.login.clsLogin().Start(_Variables.static_frmMain);

				Application.Run(bradavel.windows._Variables.static_ApplicationContext);
			}
			catch (Exception ex)
			{
				// Any startup failure is shown with its stack trace, titled with the assembly
				// name, and Main then returns, ending the process.
				MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, Assembly.GetExecutingAssembly().GetName().Name);
			}
		}

        /// <summary>
        /// After every connection, opens a second clsData on the same server with the same
        /// credentials and options, but against the database named in
        /// briraRo.data._Variables.static_Database.
        /// </summary>
        private void clsData_Connected(string _Server)
        {
            try
            {
                // If any getter or the constructor throws, the assignment does not happen,
                // static_clsData keeps its earlier value and the error is only shown in a message
                // box.
                briraRo.foundation._Variables.static_clsData = new bradavel.data.clsData(bradavel.data._Variables.current_clsData.return_ConnectionType, bradavel.data._Variables.current_clsData.GetServer, bradavel.data._Variables.current_clsData.GetDatabase(briraRo.data._Variables.static_Database), bradavel.data._Variables.current_clsData.GetUsername, bradavel.data._Variables.current_clsData.GetPassword, bradavel.data._Variables.current_clsData.GetWithMultipleActiveResultSets, bradavel.data._Variables.current_clsData.GetAsynchronousProcessing);
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, Assembly.GetExecutingAssembly().GetName().Name);
            }

        }

        private void clsLogin_Loggedin()
        {
            try
            {

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, Assembly.GetExecutingAssembly().GetName().Name);
            }
        }

	}
}
