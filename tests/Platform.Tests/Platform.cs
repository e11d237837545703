using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using Xunit;

// The tests share the program's static state (connection, culture, layout), so they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Platform.Tests
{
    /// <summary>What the platform tests share: the login's connection, and a user who answers the dialogs.</summary>
    static class Platform
    {
        /// <summary>The connection frmMain hands the plug-ins after the login of 'admin' (SQL Server stand-in of stubs/SqlServer).</summary>
        public static clsData Connect()
        {
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, Environment.GetEnvironmentVariable("PLATFORM_TESTS_SQLSERVER") ?? "127.0.0.1,1433", "_BRADAVEL", "admin", "admin");
            data.ConnectionCreate();
            bradavel.data._Variables.current_clsData = data;
            bradavel.users.data._Variables.current_clsUser = new bradavel.users.data.clsUser(ref data, "admin");
            return data;
        }

        public static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).Single();
        }

        /// <summary>Calls a form's event handler as its control would.</summary>
        public static void Click(object form, string handler, object sender = null)
        {
            form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).Invoke(form, new object[] { sender, EventArgs.Empty });
        }

        /// <summary>
        /// Runs action and answers the modal dialogs it opens in turn with answers; a dialog more is
        /// cancelled and fails the test (the names of all dialogs seen are returned).
        /// </summary>
        public static List<string> Answer(Action action, params Action<Form>[] answers)
        {
            Queue<Action<Form>> queue = new Queue<Action<Form>>(answers);
            List<string> seen = new List<string>();
            HashSet<Form> done = new HashSet<Form>();
            Exception error = null;
            DateTime end = DateTime.Now.AddSeconds(30);
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                List<Form> modal = Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToList();
                // A dialog left open too long is closed, so a failing step does not hang the run.
                if (DateTime.Now > end) { seen.Add("timeout"); modal.ForEach(f => f.Close()); return; }
                Form top = modal.LastOrDefault(f => !done.Contains(f));
                if (top == null) return;
                done.Add(top);
                FieldInfo message = top.GetType().GetField("input_Message");
                seen.Add(top.GetType().Name + (message == null ? "" : " (" + message.GetValue(top) + ")"));
                Action<Form> answer = queue.Count > 0 ? queue.Dequeue() : f => f.Close();
                top.BeginInvoke((MethodInvoker)delegate
                {
                    try { answer(top); }
                    catch (Exception ex) { error = error ?? ex; top.Close(); }
                });
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
            if (error != null) throw new Exception("answering " + string.Join(", ", seen), error);
            Assert.True(queue.Count == 0 && seen.Count == answers.Length, "dialogs: " + string.Join(", ", seen));
            return seen;
        }

        /// <summary>Types into a frmInput and saves.</summary>
        public static Action<Form> Input(string text)
        {
            return f =>
            {
                Find<Control>(f, "ctlTextBox_Input").Text = text;
                Click(f, "ctlButton_Left_Click");
            };
        }

        /// <summary>Answers a message box with result.</summary>
        public static Action<Form> Reply(DialogResult result)
        {
            return f => { f.DialogResult = result; };
        }

        /// <summary>Processes window messages until done() holds, for at most 20 s.</summary>
        public static void WaitFor(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            while (!done() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
            Assert.True(done());
        }
    }
}
