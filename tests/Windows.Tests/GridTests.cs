using System.Data;
using System.IO;
using System.Windows.Forms;
using bradavel.windows.controls.grids;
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
    }
}
