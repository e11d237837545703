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
    }
}
