using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using bradavel.users.windows.login;
using bradavel.windows.forms.foundation;
using Xunit;
using Xunit.Abstractions;
using Xunit.Sdk;

// Mono's WinForms is not safe for forms made on two threads at once; the jobs run in their order.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
[assembly: TestCaseOrderer("Start.Tests.ByName", "Start.Tests")]

namespace Start.Tests
{
    public class ByName : ITestCaseOrderer
    {
        public IEnumerable<TTestCase> OrderTestCases<TTestCase>(IEnumerable<TTestCase> testCases) where TTestCase : ITestCase
        {
            return testCases.OrderBy(t => t.TestMethod.Method.Name, StringComparer.Ordinal);
        }
    }

    /// <summary>
    /// briraRo.exe's Main on its own UI thread, against the SQL Server stand-in (stubs/SqlServer,
    /// started by test.sh; START_TESTS_SQLSERVER points elsewhere) and the plug-ins in bin/plugins/.
    /// </summary>
    public class Program : IDisposable
    {
        public static readonly string Server = Environment.GetEnvironmentVariable("START_TESTS_SQLSERVER") ?? "127.0.0.1";
        public readonly Thread Thread;

        public Program()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "briraRo.sln"))) { root = Path.GetDirectoryName(root.TrimEnd('/')); }
            bradavel.foundation._Variables.static_PlugInDirectory = Path.Combine(root, "bin", "plugins") + "/";
            // Libraries that only the plug-ins use come from bin/, as beside the real exe.
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
            {
                string file = Path.Combine(root, "bin", new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            };
            bradavel.windows._Variables.static_ShowError = false;
            // The language files lie beside the exe, and Application.StartupPath here is the test host's.
            new bradavel.languages.foundation.clsLanguages().LoadLanguageFiles(AppDomain.CurrentDomain.BaseDirectory, false);

            // The seed sets the administrator's password only when bin/ was built before it ran.
            bradavel.data.clsData data = new bradavel.data.clsData(bradavel.data.enums.clsEnums.ConnectionTypes.SQLServer, Server, "sa", "sa");
            data.ConnectionCreate();
            bradavel.users.data.clsUser admin = new bradavel.users.data.clsUser(ref data, "admin");
            if (admin.Password == "") { admin.SetUserPassword("admin"); }
            data.ExecuteQuery("UPDATE [_BRADAVEL].[_user].[Users] SET [IsLocked] = 0 WHERE [User] = 'admin'");

            Thread = new Thread(() => typeof(briraRo.clsBase).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null));
            Thread.SetApartmentState(ApartmentState.STA);
            Thread.Start();
        }

        public static T Wait<T>(Func<T> _Find) where T : class
        {
            for (int i = 0; i < 150; i++)
            {
                T found = _Find();
                if (found != null) { return found; }
                Thread.Sleep(200);
            }
            throw new TimeoutException(typeof(T).Name);
        }

        public static T Open<T>(Func<T, bool> _Where = null) where T : Form
        {
            return Wait(() => Application.OpenForms.OfType<T>().FirstOrDefault(f => _Where == null || _Where(f)));
        }

        public static T Ui<T>(Control _Control, Func<T> _Call)
        {
            return (T)_Control.Invoke(_Call);
        }

        /// <summary>
        /// Fills the login form and clicks its Login button; the text of a message box it shows is
        /// returned after closing it, null when none showed.
        /// </summary>
        public static string Login(frmLogin _Form, string _Server, string _Password)
        {
            Ui(_Form, () => { _Form.Connection = "SQLServer"; _Form.Server = _Server; _Form.Database = ""; _Form.Username = "admin"; _Form.Password = _Password; return 0; });
            Button ok = (Button)Ui(_Form, () => _Form.Controls.Find("ctlButton_Left", true)[0]);
            IAsyncResult click = ok.BeginInvoke((MethodInvoker)ok.PerformClick);
            for (int i = 0; i < 300 && !click.IsCompleted; i++)
            {
                Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
                if (box != null)
                {
                    // Mono's message box keeps its text in this field.
                    string text = (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
                    box.Invoke((MethodInvoker)box.Close);
                    ok.EndInvoke(click);
                    Wait(() => Application.OpenForms.Cast<Form>().Any(f => f.GetType().Name == "MessageBoxForm") ? null : "closed");
                    return text;
                }
                Thread.Sleep(200);
            }
            ok.EndInvoke(click);
            return null;
        }

        public void Dispose()
        {
            frmMain main = Application.OpenForms.OfType<frmMain>().FirstOrDefault();
            if (main != null && Thread.IsAlive) { main.BeginInvoke((MethodInvoker)main.Close); }
            Thread.Join(30000);
        }
    }

    public class StartTests : IClassFixture<Program>
    {
        private readonly Program private_Program;

        public StartTests(Program _Program)
        {
            private_Program = _Program;
        }

        private static frmMain Main { get { return Program.Open<frmMain>(f => f.Visible); } }

        /// <summary>
        /// A query on the program's one connection, run on the UI thread that uses it (from this thread it could cross
        /// a query of the chat window's timer), or here once the program has ended.
        /// </summary>
        private static T Data<T>(Func<T> _Query)
        {
            frmMain main = Application.OpenForms.OfType<frmMain>().FirstOrDefault();
            return main == null ? _Query() : Program.Ui(main, _Query);
        }

        private static object Value(string _Query)
        {
            return Data(() => bradavel.data._Variables.current_clsData.GetValue(_Query, 0, 0));
        }

        private static void Click(frmMain _Main, string _Item, string _SubItem = null)
        {
            Program.Ui(_Main, () =>
            {
                ToolStripMenuItem item = (ToolStripMenuItem)_Main.contextMenuStrip_Main.Items[_Item];
                (_SubItem == null ? item : (ToolStripMenuItem)item.DropDownItems[_SubItem]).PerformClick();
                return 0;
            });
        }

        [Fact]
        public void Step1_MainReadsTheSettingsBesideTheExeAndShowsTheLogin()
        {
            // Shown sets the accept button, after Load filled the form.
            frmLogin login = Program.Open<frmLogin>(f => f.AcceptButton != null);
            Assert.True(File.Exists(briraRo.foundation._Variables.static_ConfigPathFile), briraRo.foundation._Variables.static_ConfigPathFile);
            Assert.Equal("briraRo", Program.Ui(login, () => login.Controls.Find("ctlLabel_Product", true)[0].Text));
        }

        [Fact]
        public void Step2_AnEmptyServerOrAWrongPasswordKeepsTheLoginTheRightOneShowsTheMainWindow()
        {
            bool loggedIn = false;
            clsLogin.Loggedin += () => loggedIn = true;
            frmLogin login = Program.Open<frmLogin>(f => f.AcceptButton != null);

            Assert.Equal("Please enter Server", Program.Login(login, "", "admin"));
            Assert.Equal("Unable to find User 'admin' or duplicate user !", Program.Login(login, Program.Server, "wrong"));
            Assert.Null(bradavel.users.data._Variables.current_clsUser);

            Assert.Null(Program.Login(login, Program.Server, "admin"));
            Assert.True(loggedIn);
            Assert.Equal("admin", bradavel.users.data._Variables.current_clsUser.User);
            // clsBase's Connected handler opened the briraRo connection.
            Assert.NotNull(briraRo.foundation._Variables.static_clsData);
            Assert.Equal("1", Value("SELECT [IsOnline] FROM [_BRADAVEL].[_user].[Users] WHERE [User] = 'admin'").ToString());
            Assert.NotNull(Main);
            Program.Wait(() => Application.OpenForms.OfType<frmLogin>().Any() ? null : "closed");
        }

        /// <summary>The exam plug-in, once the main window's scan of the plug-in folder loaded it.</summary>
        private static bradavel.windows.collections.PlugInInterfaceStandardItem Exam
        {
            get { return Program.Wait(() => bradavel.windows._Variables.static_PlugInInterfaceStandardCollection.Cast<bradavel.windows.collections.PlugInInterfaceStandardItem>().FirstOrDefault(p => p.FileName == "briraRo.exam.dll")); }
        }

        [Fact]
        public void Step3_ThePlugInsAreListedAndOneOpensAsAWindowOfTheMainWindow()
        {
            frmMain main = Main;
            bradavel.windows.collections.PlugInInterfaceStandardItem exam = Exam;
            // What a click on its navigation item runs.
            Program.Ui(main, () => { exam.PlugIn.Load(); return 0; });
            Form window = Program.Ui(main, () => main.MdiChildren).First(f => (string)f.Tag == exam.PlugIn.input_PlugInKey);
            // The exam data is read from the database the host handed the plug-in.
            Assert.Equal(bradavel.users.data._Variables.static_Database, briraRo.data._Variables.static_Database);
            ComboBox exams = (ComboBox)Program.Ui(main, () => window.Controls.Find("ctlComboEditor_Exams", true)[0]);
            Assert.Contains("Demo - First steps - Demo exam", Program.Ui(main, () => exams.Items.Cast<object>().Select(exams.GetItemText).ToArray()));
        }

        [Fact]
        public void Step4_AlignVerticalPutsTheWindowsSideBySide()
        {
            frmMain main = Main;
            bradavel.windows.collections.PlugInInterfaceStandardItem exam = Exam;
            Program.Ui(main, () => { exam.PlugIn.Load(); return 0; });
            Click(main, "ToolStripMenuItem_AlignVertical");
            Form[] windows = Program.Ui(main, () => main.MdiChildren);
            Assert.True(windows.Length >= 2);
            Assert.Equal(windows.Length, windows.Select(f => Program.Ui(f, () => f.Left)).Distinct().Count());
            Assert.Single(windows.Select(f => Program.Ui(f, () => f.Top)).Distinct());
        }

        [Fact]
        public void Step5_SetLanguageToLoadsTheTextsOfThatCulture()
        {
            frmMain main = Main;
            bradavel.languages.foundation.clsLanguages languages = new bradavel.languages.foundation.clsLanguages();
            Click(main, "ToolStripMenuItem_SetLanguageTo", "de-DE");
            languages.LoadLanguageFiles(AppDomain.CurrentDomain.BaseDirectory, true);
            Assert.Equal("Passwort", languages.GetText("global.Password", bradavel.foundation._Variables.static_LanguageNamespace, "Password"));
            Click(main, "ToolStripMenuItem_SetLanguageTo", "default");
            languages.LoadLanguageFiles(AppDomain.CurrentDomain.BaseDirectory, true);
            Assert.Equal("Password", languages.GetText("global.Password", bradavel.foundation._Variables.static_LanguageNamespace, "Password"));
        }

        [Fact]
        public void Step6_ChangeUserContextLogsInAgainAndTellsTheOpenWindows()
        {
            frmMain main = Main;
            bool switched = false;
            clsLogin.ContextSwitched += () => switched = true;
            string count = "SELECT COUNT(*) FROM [_BRADAVEL].[_user].[Log] l INNER JOIN [_BRADAVEL].[_user].[Types] t ON t.[ID] = l.[FK_Type] WHERE t.[Type] = 'ContextSwitch'";
            int before = Convert.ToInt32(Value(count));
            Click(main, "ToolStripMenuItem_ChangeUserContext");
            Assert.Null(Program.Login(Program.Open<frmLogin>(f => f.AcceptButton != null), Program.Server, "admin"));
            Assert.True(switched);
            Assert.Equal(before + 1, Convert.ToInt32(Value(count)));
        }

        [Fact]
        public void Step7_ChatOpensTheChatWindowAndAMessageWaitsUnread()
        {
            frmMain main = Main;
            Click(main, "ToolStripMenuItem_Chat");
            Program.Wait(() => Program.Ui(main, () => main.MdiChildren.FirstOrDefault(f => f.GetType().Name == "frmUserChat")));
            int admin = bradavel.users.data._Variables.current_clsUser.UserID;
            string read = "UPDATE [_BRADAVEL].[_user].[Chat] SET [Read] = 1 WHERE [FK_UserTO] = " + admin;
            Assert.Equal(admin, Data(() =>
            {
                bradavel.data._Variables.current_clsData.ExecuteQuery(read);
                bradavel.users.data.clsChat chat = new bradavel.users.data.clsChat(bradavel.data._Variables.current_clsData);
                chat.WriteMessage(admin, admin, "Start.Tests", 0);
                return chat.UnreadMessage(admin);
            }));
            Data(() => { bradavel.data._Variables.current_clsData.ExecuteQuery(read); return 0; });
        }

        [Fact]
        public void Step8_ALockedUserFailsTheSessionCheckAndClosingLogsOff()
        {
            frmMain main = Main;
            bradavel.users.data.clsUser user = bradavel.users.data._Variables.current_clsUser;
            Assert.True(Data(() =>
            {
                bradavel.data._Variables.current_clsData.ExecuteQuery("UPDATE [_BRADAVEL].[_user].[Users] SET [IsLocked] = 1 WHERE [ID] = " + user.UserID);
                bool locked = user.CheckOnlineIsLocked();
                bradavel.data._Variables.current_clsData.ExecuteQuery("UPDATE [_BRADAVEL].[_user].[Users] SET [IsLocked] = 0 WHERE [ID] = " + user.UserID);
                return locked;
            }));

            main.BeginInvoke((MethodInvoker)main.Close);
            Assert.True(private_Program.Thread.Join(30000));
            Assert.Equal("0", Value("SELECT [IsOnline] FROM [_BRADAVEL].[_user].[Users] WHERE [ID] = " + user.UserID).ToString());
        }
    }
}
