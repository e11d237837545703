using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.detailtables;
using bradavel.foundation.settings;
using bradavel.languages.foundation;
using bradavel.windows.controls.grids;
using bradavel.windows.controls.grids.misc;
using bradavel.windows.forms;
using Infragistics.Win.UltraWinGrid;
using Xunit;

namespace Windows.Tests
{
    public class DetailTests
    {
        [Fact]
        public void SqlCellEditorRunsTheQueryOnF5AndWritesItIntoTheCell()
        {
            bradavel.data._Variables.current_clsData = ValueListTests.Connect();
            DataTable table = new DataTable("Details");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Value", typeof(string));
            table.Rows.Add(1, "");
            const string sql = "SELECT [User] FROM [_BRADAVEL].[_user].[Users] WHERE [ID] = 1";
            object result = null;
            using (Form form = new Form())
            {
                ctlGridDataTable grid = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.input_DataTable = table;
                grid.Load();

                GridTests.Answer(() => new clsMisc().ClickCellButton(grid.Rows[0].Cells["Value"], "{sql}", new clsLanguages(), new clsSettings(), "Windows.Tests", form, grid), f =>
                {
                    Control code = Find(f, "ctlHighlightEditor_Code");
                    code.Text = sql;
                    typeof(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(code, new object[] { new KeyEventArgs(Keys.F5) });
                    result = ((UltraGrid)Find(f, "ctlGridOnline_Result")).Rows[0].Cells["User"].Value;
                    ((IButtonControl)Find(f, "ctlButton_Left")).PerformClick();
                });
                Assert.Equal("admin", result);
                Assert.Equal(sql, grid.Rows[0].Cells["Value"].Value);
            }
        }

        [Fact]
        public void DetailTablesDialogSavesAKeyWithValuesThatTheDetailTablesReadBack()
        {
            clsData data = ValueListTests.Connect();
            bradavel.data._Variables.current_clsData = data;
            Clean(data);
            try
            {
                NoDialog(() =>
                {
                    using (frmDetailTables form = Open(data))
                    {
                        UltraGridRow key = ((UltraGrid)Find(form, "ctlGridOnline_DetailKeys")).DisplayLayout.Bands[0].AddNew();
                        key.Cells["Key"].Value = "windows-tests";
                        foreach (string flag in new[] { "IsMandatory", "IsMultiple", "IsMultiline", "IsShown", "IsLocked" }) key.Cells[flag].Value = 0;
                        key.Update();
                    }

                    // Opened again, the saved key is chosen and gets a plain value and a stored query.
                    using (frmDetailTables form = Open(data))
                    {
                        UltraGrid keys = (UltraGrid)Find(form, "ctlGridOnline_DetailKeys");
                        keys.ActiveRow = keys.Rows.Cast<UltraGridRow>().Single(r => r.Cells["Key"].Value.ToString() == "windows-tests");
                        UltraGrid values = (UltraGrid)Find(form, "ctlGridOnline_DetailKeyValues");
                        foreach (string value in new[] { "Berlin", "{SELECT [User] FROM {database}.[_user].[Users] WHERE [ID] = 1}" })
                        {
                            UltraGridRow row = values.DisplayLayout.Bands[0].AddNew();
                            row.Cells["CultureInfo"].Value = "en-US";
                            row.Cells["Value"].Value = value;
                            row.Update();
                        }
                    }
                });

                clsDetailTables tables = new clsDetailTables(data, "en-US");
                Configure(tables, data);
                tables.Initialize(true);
                Assert.Equal(new[] { "Berlin", "admin" }, tables.GetDetailKeyValues("windows-tests"));
            }
            finally
            {
                Clean(data);
            }
        }

        private static frmDetailTables Open(clsData data)
        {
            frmDetailTables form = new frmDetailTables();
            Configure(form.input_clsDetailTables, data);
            form.Show();
            Application.DoEvents();
            return form;
        }

        private static void Configure(clsDetailTables tables, clsData data)
        {
            tables.input_clsData = data;
            tables.input_Database = "[_BRADAVEL]";
            tables.input_Schema = tables.input_Parent_Schema = "[_user]";
            tables.input_DataTypes_Schema = "[_sys]";
            tables.input_Parent_Table = "[Users]";
            tables.input_Parent_Column_Text = "[User]";
        }

        private static void Clean(clsData data)
        {
            const string key = "(SELECT [ID] FROM [_BRADAVEL].[_user].[DetailKeys] WHERE [Key] = 'windows-tests')";
            data.ExecuteQuery("DELETE FROM [_BRADAVEL].[_user].[DetailKeyValues] WHERE [FK_DetailKey] IN " + key);
            data.ExecuteQuery("DELETE FROM [_BRADAVEL].[_user].[DetailKeys] WHERE [Key] = 'windows-tests'");
        }

        /// <summary>Runs action; an error or other dialog it opens is closed and fails the test.</summary>
        private static void NoDialog(System.Action action)
        {
            string seen = null;
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate
            {
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
                if (dialog != null) { seen = seen ?? dialog.Text; dialog.Close(); }
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
            Assert.Null(seen);
        }

        private static Control Find(Control parent, string name)
        {
            return parent.Controls.Find(name, true).Single();
        }
    }
}
