using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using bradavel.windows.controls.grids;
using bradavel.windows.controls.grids.foundation;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

// Mono's WinForms is not safe for forms made on two threads at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Windows.Tests
{
    public class GridTests
    {
        [Fact]
        public void GridDataTableShowsTheTableWritesEditsBackAndExportsTheSelectedRows()
        {
            DataTable table = new DataTable("Exams");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Name", typeof(string));
            table.Rows.Add(1, "Algebra");
            table.Rows.Add(2, "Geometry");

            using (Form form = new Form())
            {
                ctlGridDataTable grid = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.input_DataTable = table;
                grid.input_AllowUpdate = true;
                grid.Load();

                Assert.Equal(2, grid.Rows.Count);
                Assert.True(grid.DisplayLayout.Bands[0].Columns["ID"].Hidden);
                Assert.Equal("Geometry", grid.Rows[1].Cells["Name"].Value);

                grid.Rows[1].Cells["Name"].Value = "Trigonometry";
                grid.Rows[1].Update();
                Assert.Equal("Trigonometry", table.Rows[1]["Name"]);

                string path = Path.Combine(Path.GetTempPath(), "Windows.Tests.grid.csv");
                grid.Rows[1].Selected = true;
                grid.ExportData(path, "csv");
                Assert.Equal(new[] { "ID;Name", "2;Trigonometry" }, File.ReadAllLines(path));
                File.Delete(path);
            }
        }

        [Fact]
        public void ContextMenuExportsCsvAndExcelAndCopiesPastesAndDeletesRows()
        {
            DataTable table = Exams();
            using (Form form = new Form())
            {
                ctlGridDataTable grid = Show(form, table);
                grid.Rows[1].Selected = true;
                string csv = Path.Combine(Path.GetTempPath(), "Windows.Tests.menu.csv"), xls = Path.ChangeExtension(csv, "xls");
                string pdf = Path.ChangeExtension(csv, "pdf"), xps = Path.ChangeExtension(csv, "xps");
                Export(grid, "ToCSV", csv);
                Export(grid, "ToExcel", xls);
                Export(grid, "ToPDF", pdf);
                Export(grid, "ToXPS", xps);
                Assert.True(File.Exists(pdf) && File.Exists(xps));
                Assert.Equal(new[] { "ID;Name", "2;Geometry" }, File.ReadAllLines(csv));
                using (FileStream s = File.OpenRead(xls))
                {
                    ISheet sheet = new HSSFWorkbook(s).GetSheetAt(0);
                    Assert.Equal(new[] { "Name", "Algebra", "Geometry" }, Enumerable.Range(0, 3).Select(r => sheet.GetRow(r).GetCell(0).StringCellValue));
                }
                foreach (string file in new[] { csv, xls, pdf, xps }) File.Delete(file);

                // The copy buffer is the grid's own: copied rows are pasted as new rows of this grid.
                grid.ToolStripMenuItem_CopySelectedRows.PerformClick();
                grid.ToolStripMenuItem_PasteRows.PerformClick();
                Assert.Equal(new object[] { "Algebra", "Geometry", "Geometry" }, table.Rows.Cast<DataRow>().Select(r => r["Name"]));

                grid.Rows[0].Selected = true;
                Answer(() => grid.ToolStripMenuItem_DeleteRows.PerformClick(), f => f.DialogResult = DialogResult.Yes);
                grid.ToolStripMenuItem_PasteRows.PerformClick();
                Assert.Equal(new object[] { "Geometry", "Geometry", "Algebra" }, table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).Select(r => r["Name"]));
            }
        }

        [Fact]
        public void ExportToAFolderThatCannotBeWrittenFailsWithTheFileSystemError()
        {
            using (Form form = new Form())
            {
                ctlGridDataTable grid = Show(form, Exams());
                grid.Rows[0].Selected = true;
                // Nobody may create files in /sys, not even root.
                Assert.Throws<UnauthorizedAccessException>(() => grid.ExportData("/sys/Windows.Tests.csv", "CSV"));
                Assert.Throws<UnauthorizedAccessException>(() => Export(grid, "ToExcel", "/sys/Windows.Tests.xls"));
            }
        }

        private static DataTable Exams()
        {
            DataTable table = new DataTable("Exams");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Name", typeof(string));
            table.Rows.Add(1, "Algebra");
            table.Rows.Add(2, "Geometry");
            table.AcceptChanges();
            return table;
        }

        private static ctlGridDataTable Show(Form form, DataTable table)
        {
            ctlGridDataTable grid = new ctlGridDataTable { Name = "grid", Dock = DockStyle.Fill };
            form.Controls.Add(grid);
            form.Show();
            grid.input_DataTable = table;
            grid.input_AllowAddNew = grid.input_AllowDelete = grid.input_AllowUpdate = true;
            grid.Load();
            return grid;
        }

        /// <summary>Clicks Exports / to ... of the grid's context menu and saves as path in the file dialog.</summary>
        private static void Export(ctlGrid grid, string item, string path)
        {
            ToolStripMenuItem exports = (ToolStripMenuItem)grid.ContextMenuStrip_ctlGrid.Items["ToolStripMenuItem_Exports"];
            Answer(() => exports.DropDownItems["ToolStripMenuItem_Exports_" + item].PerformClick(), f =>
            {
                f.Controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
                f.Controls.OfType<Button>().First(b => b.Text == "Save").PerformClick();
            });
        }

        /// <summary>Runs action and answers the modal dialog it opens; one left open for 20 s is closed.</summary>
        internal static void Answer(Action action, Action<Form> answer)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            bool answered = false;
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate
            {
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
                if (dialog == null || answered && DateTime.Now < end) return;
                if (answered) { dialog.Close(); return; }
                answered = true;
                answer(dialog);
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
            Assert.True(answered, "no dialog opened");
        }

        [Fact]
        public void GridDataTableLoadsAgainWithAllRowsAfterTheFilterIsCleared()
        {
            DataTable table = new DataTable("Exams");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Name", typeof(string));
            table.Rows.Add(1, "Algebra");
            table.Rows.Add(2, "Geometry");
            table.AcceptChanges();
            using (Form form = new Form())
            {
                ctlGridDataTable grid = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.input_DataTable = table;
                grid.input_WHERE = "Name = 'Geometry'";
                grid.Load();
                Assert.Equal(1, grid.Rows.Count);

                grid.input_WHERE = "";
                grid.Load();
                Assert.Equal(2, grid.Rows.Count);
            }
        }

        [Fact]
        public void GridsLoadedFirstWithoutAFilterShowOnlyTheFilteredRowsWhenLoadedWithOne()
        {
            DataSet set = new DataSet();
            set.Tables.Add(Exams());
            using (Form form = new Form())
            {
                ctlGridDataSet grid = new ctlGridDataSet { Dock = DockStyle.Fill };
                ctlGridDataTable gridTable = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Controls.Add(gridTable);
                form.Show();
                grid.input_DataSet = set;
                gridTable.input_DataTable = Exams();
                foreach (string where in new[] { "", "Name = 'Geometry'", "" })
                {
                    grid.input_WHERE = gridTable.input_WHERE = where;
                    grid.Load();
                    gridTable.Load();
                    Assert.Equal(where == "" ? 2 : 1, grid.Rows.Count);
                    Assert.Equal(where == "" ? 2 : 1, gridTable.Rows.Count);
                }
            }
        }

        [Fact]
        public void AMergingLoadMatchesRowsByTheIDColumnSetForTheGrid()
        {
            Func<string, DataSet> ranked = name =>
            {
                DataTable table = new DataTable("Exams");
                table.Columns.Add("Category", typeof(string));
                table.Columns.Add("ID", typeof(int));
                table.Columns.Add("Name", typeof(string));
                table.Rows.Add("Math", 1, "Algebra");
                table.Rows.Add("Math", 2, name);
                DataSet set = new DataSet();
                set.Tables.Add(table);
                return set;
            };
            using (Form form = new Form())
            {
                ctlGridDataSet grid = new ctlGridDataSet { Dock = DockStyle.Fill, input_IDColumn = 1 };
                ctlGridDataTable gridTable = new ctlGridDataTable { Dock = DockStyle.Fill, input_IDColumn = 1 };
                form.Controls.Add(grid);
                form.Controls.Add(gridTable);
                form.Show();
                foreach (string name in new[] { "Geometry", "Geometry II" })
                {
                    grid.input_DataSet = ranked(name);
                    gridTable.input_DataTable = ranked(name).Tables[0];
                    grid.Load();
                    gridTable.Load();
                }
                Assert.Equal(new object[] { "Algebra", "Geometry II" }, grid.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>().Select(r => r.Cells["Name"].Value).ToArray());
                Assert.Equal(new object[] { "Algebra", "Geometry II" }, gridTable.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>().Select(r => r.Cells["Name"].Value).ToArray());
            }
        }

        [Fact]
        public void CsvExportQuotesACellThatHoldsTheSeparator()
        {
            DataTable table = new DataTable("Exams");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Name", typeof(string));
            table.Rows.Add(1, "Algebra; Geometry");
            using (Form form = new Form())
            {
                ctlGridDataTable grid = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.input_DataTable = table;
                grid.Load();

                string path = Path.Combine(Path.GetTempPath(), "Windows.Tests.quoted.csv");
                grid.Rows[0].Selected = true;
                grid.ExportData(path, "csv");
                Assert.Equal(new[] { "ID;Name", "1;\"Algebra; Geometry\"" }, File.ReadAllLines(path));
                File.Delete(path);
            }
        }
    }
}
