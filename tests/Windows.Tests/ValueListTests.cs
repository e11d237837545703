using System;
using System.Data;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using bradavel.windows.controls.grids;
using bradavel.windows.valuelists;
using Infragistics.Win;
using Xunit;

namespace Windows.Tests
{
    public class ValueListTests
    {
        /// <summary>
        /// Against the SQL Server stand-in (stubs/SqlServer, started by test.sh) with the program's
        /// schema. WINDOWS_TESTS_SQLSERVER points elsewhere.
        /// </summary>
        internal static clsData Connect()
        {
            string server = Environment.GetEnvironmentVariable("WINDOWS_TESTS_SQLSERVER") ?? "127.0.0.1,1433";
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, server, "_BRADAVEL", "sa", "briraRo");
            data.ConnectionCreate();
            return data;
        }

        [Fact]
        public void DataTypeColumnShowsTheNamesThatTheDataTypesQueryReturns()
        {
            clsData data = Connect();
            data.ExecuteQuery("DELETE FROM [_BRADAVEL].[_sys].[DataTypes] WHERE [DataType] = 'windows-tests'");
            data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_sys].[DataTypes] ([DataType]) VALUES ('windows-tests')");
            int id = Convert.ToInt32(data.GetValue("SELECT [ID] FROM [_BRADAVEL].[_sys].[DataTypes] WHERE [DataType] = 'windows-tests'", 0, 0));
            bradavel.data._Variables.current_clsData = data;

            ValueList list = new clsValueLists().GetDataTypes();

            DataTable table = new DataTable("Parameters");
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("FK_DataType", typeof(int));
            table.Rows.Add(1, id);
            using (Form form = new Form())
            {
                ctlGridDataTable grid = new ctlGridDataTable { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.input_DataTable = table;
                grid.Load();
                grid.DisplayLayout.Bands[0].Columns["FK_DataType"].ValueList = list;

                Assert.Equal("windows-tests", grid.Rows[0].Cells["FK_DataType"].Text);
            }
            data.ExecuteQuery("DELETE FROM [_BRADAVEL].[_sys].[DataTypes] WHERE [DataType] = 'windows-tests'");
        }
    }
}
