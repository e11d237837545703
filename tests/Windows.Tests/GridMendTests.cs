using System.Data;
using System.IO;
using System.Windows.Forms;
using bradavel.windows.controls.grids;
using Xunit;

namespace Windows.Tests
{
    public class GridMendTests
    {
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
