using System.Data;
using bradavel.data;
using bradavel.data.enums;
using bradavel.dwh.loadtrail;
using Xunit;

namespace Data.Tests
{
    /// <summary>
    /// Against the SQL Server stand-in (stubs/SqlServer) with the program's schema, built the way
    /// the login builds the connection: type, server, database, user, password.
    /// </summary>
    public class SqlServerTests
    {
        private static readonly int Port = int.Parse(Servers.Setting("DATA_TESTS_SQLSERVER_PORT", "1433"));
        private static readonly string User = Servers.Setting("DATA_TESTS_SQLSERVER_USER", "sa");
        private static readonly string Password = Servers.Setting("DATA_TESTS_SQLSERVER_PASSWORD", "sa");

        private static clsData Connect()
        {
            Servers.WaitFor(Port);
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, Servers.Host + "," + Port, "_BRADAVEL", User, Password);
            data.ConnectionCreate();
            return data;
        }

        [Fact]
        public void QueryAdapterSaveAndIdentityWithThreePartNames()
        {
            clsData data = Connect();
            string table = data.GetDatabase("") + ".[_reporting].[Groups]";
            data.ExecuteQuery("DELETE FROM " + table + " WHERE [Group] LIKE 'data-tests %'");
            data.ExecuteQuery("INSERT INTO " + table + " ([Group]) VALUES ('data-tests first'), ('data-tests second')");

            Rows.SaveAndCheck(data, "SELECT * FROM " + table + " WHERE [Group] LIKE 'data-tests %'", "Group");
            data.ExecuteQuery("DELETE FROM " + table + " WHERE [Group] LIKE 'data-tests %'");
        }

        [Fact]
        public void InsertAndSelectIdentityInOneBatch()
        {
            clsData data = Connect();
            // The load trail table is named by the caller; this one is the test's own.
            string table = "[_BRADAVEL].[_sys].[DataTestsLoadTrail]";
            data.ExecuteQuery("DROP TABLE IF EXISTS " + table);
            data.ExecuteQuery("CREATE TABLE " + table + " ([ID] INT IDENTITY(1,1) PRIMARY KEY, [FK_Process] INT NOT NULL, [Text] NVARCHAR(255) NOT NULL, [Description] NVARCHAR(MAX) NULL, [CreateDate] DATETIME NOT NULL, [CreateBy] NVARCHAR(128) NOT NULL)");
            data.ExecuteQuery("INSERT INTO " + table + " ([FK_Process], [Text], [CreateDate], [CreateBy]) VALUES (1, 'earlier', '2020-01-01', 'tests')");

            int id = new clsLoadTrail().CreateLoadTrail(ref data, "[_BRADAVEL]", "[_sys]", "[DataTestsLoadTrail]", 7, "loaded", "data-tests");

            Assert.Equal(2, id);
            Assert.Equal("loaded", data.GetValue("SELECT [Text] FROM " + table + " WHERE [ID] = " + id, 0, 0).ToString());
            data.ExecuteQuery("DROP TABLE " + table);
        }

        [Fact]
        public void DeletedParentAndChildRowsOfADataSetAreSaved()
        {
            clsData data = Connect();
            string parents = "[_BRADAVEL].[_sys].[DataTestsParents]";
            string children = "[_BRADAVEL].[_sys].[DataTestsChildren]";
            data.ExecuteQuery("DROP TABLE IF EXISTS " + children);
            data.ExecuteQuery("DROP TABLE IF EXISTS " + parents);
            data.ExecuteQuery("CREATE TABLE " + parents + " ([ID] INT PRIMARY KEY)");
            data.ExecuteQuery("CREATE TABLE " + children + " ([ID] INT PRIMARY KEY, [FK_Parent] INT NOT NULL, FOREIGN KEY ([FK_Parent]) REFERENCES " + parents + " ([ID]))");
            data.ExecuteQuery("INSERT INTO " + parents + " ([ID]) VALUES (1), (2)");
            data.ExecuteQuery("INSERT INTO " + children + " ([ID], [FK_Parent]) VALUES (1, 1), (2, 2)");

            // The data set is named after the database; deleting a parent deletes its children with it.
            DataSet set = new DataSet("_BRADAVEL");
            set.Tables.Add(data.GetDataTable("SELECT * FROM " + parents, "DataTestsParents", "_sys", true));
            set.Tables.Add(data.GetDataTable("SELECT * FROM " + children, "DataTestsChildren", "_sys", true));
            set.Relations.Add(set.Tables["DataTestsParents"].Columns["ID"], set.Tables["DataTestsChildren"].Columns["FK_Parent"]);
            set.Tables["DataTestsParents"].Rows[0].Delete();
            data.SaveData(ref set);

            Assert.Equal("2", data.GetValue("SELECT MIN([ID]) FROM " + parents, 0, 0).ToString());
            Assert.Equal("1", data.GetValue("SELECT COUNT(*) FROM " + children, 0, 0).ToString());
            data.ExecuteQuery("DROP TABLE " + children);
            data.ExecuteQuery("DROP TABLE " + parents);
        }
    }
}
