using System;
using System.Data;
using System.IO;
using System.Linq;
using bradavel.data;
using bradavel.data.enums;
using Xunit;

namespace Data.Tests
{
    /// <summary>
    /// The connection types Webservice and ProxyData against the data services stand-in
    /// (stubs/DataServices), which runs their calls on the SQL Server stand-in and on MariaDB.
    /// </summary>
    public class RemoteTests
    {
        private static readonly int Port = int.Parse(Servers.Setting("DATA_TESTS_DATASERVICES_PORT", "8126"));
        private static readonly string SqlServer = Servers.Host + "," + Servers.Setting("DATA_TESTS_SQLSERVER_PORT", "1433");
        private static readonly string SqlUser = Servers.Setting("DATA_TESTS_SQLSERVER_USER", "sa");
        private static readonly string SqlPassword = Servers.Setting("DATA_TESTS_SQLSERVER_PASSWORD", "sa");
        private const string Groups = "[_BRADAVEL].[_reporting].[Groups]";

        private static string Service(string path)
        {
            Servers.WaitFor(Port);
            return "http://" + Servers.Host + ":" + Port + "/" + path;
        }

        [Fact]
        public void FlagFormKeepsTheDatabaseAndOnlyTheKeyedPieceOfAConnectionStringIsReplaced()
        {
            clsData data = new clsData(clsEnums.ConnectionTypes.ProxyData, Service("data.svc"), "_BRADAVEL", true, false);
            Assert.Equal("_BRADAVEL", data.GetDatabase("[_reporting]"));
            Assert.Equal("Data Source=Catalogs;Catalog=b;", data.ReplaceFromConnectionString("Data Source=Catalogs;Catalog=a;", "Catalog", "b"));
        }

        [Fact]
        public void WebservicesOfBothTypesReadAndExecute()
        {
            bradavel.data.webservices.bradavel._data.SQLServer.SQLServer.static_URL = Service("SQLServer.asmx");
            bradavel.data.webservices.bradavel._data.MySQL.MySQL.static_URL = Service("MySQL.asmx");
            string select = "SELECT [Group] FROM " + Groups + " WHERE [Group] = 'remote-tests webservice'";

            clsData sqlServer = new clsData(clsEnums.ConnectionTypes.Webservice, "SQLServer", SqlServer, "_BRADAVEL", SqlUser, SqlPassword);
            sqlServer.ExecuteQuery("DELETE FROM " + Groups + " WHERE [Group] = 'remote-tests webservice'");
            sqlServer.ExecuteQuery("INSERT INTO " + Groups + " ([Group]) VALUES ('remote-tests webservice')");
            Assert.Equal("remote-tests webservice", sqlServer.GetDataTable(select).Rows[0]["Group"]);

            // The MySQL service reaches the same table on MariaDB, in MySQL's own SQL.
            clsData mySql = new clsData(clsEnums.ConnectionTypes.Webservice, "MySQL", Servers.Host + ";port=" + Servers.Setting("DATA_TESTS_MYSQL_PORT", "3306"), "_reporting",
                Servers.Setting("DATA_TESTS_MYSQL_USER", "briraro"), Servers.Setting("DATA_TESTS_MYSQL_PASSWORD", "briraro"));
            string mySelect = "SELECT `Group` FROM Groups WHERE `Group` = 'remote-tests webservice'";
            DataSet set = mySql.GetDataSet(mySelect, "MySQL", "Reporting", "Groups", false);
            Assert.Single(set.Tables["Groups"].Rows);
            // The forms without a service type use the service the instance was built with.
            Assert.Single(mySql.GetDataTable(mySelect).Rows);
            mySql.ExecuteQuery("DELETE FROM Groups WHERE `Group` = 'remote-tests webservice'");

            Assert.Empty(sqlServer.GetDataTable(select).Rows);
        }

        [Fact]
        public void ProxyDataReadsExecutesAndSaves()
        {
            // The ProxyData type takes the database server and its login from the program's settings file.
            string settings = bradavel.foundation._Variables.static_ExecutableConfigPathFile;
            File.WriteAllText(settings, "<settings><appSettings key=\"DatabaseServer\" value=\"" + SqlServer + "\" /><appSettings key=\"DatabaseServerUser\" value=\"" + SqlUser
                + "\" /><appSettings key=\"DatabaseServerPassword\" value=\"" + SqlPassword + "\" /></settings>");
            try
            {
                clsData data = new clsData(clsEnums.ConnectionTypes.ProxyData, Service("data.svc"), "_BRADAVEL");
                string select = "SELECT [ID], [Group] FROM " + Groups + " WHERE [Group] LIKE 'remote-tests proxydata%' ORDER BY [Group]";
                data.ExecuteQuery("DELETE FROM " + Groups + " WHERE [Group] LIKE 'remote-tests proxydata%'");
                data.ExecuteQuery("INSERT INTO " + Groups + " ([Group]) VALUES ('remote-tests proxydata')");
                Assert.Equal("remote-tests proxydata", data.GetValue(select, 0, 1));
                Assert.Single(data.GetDataSet(select).Tables[0].Rows);

                // The changes travel to the service, which saves them on the database.
                DataTable table = data.GetDataTable(select, "Groups", true);
                table.Rows[0]["Group"] = "remote-tests proxydata changed";
                table.Rows.Add(null, "remote-tests proxydata added");
                data.SaveData((object)table, select);
                Func<object[]> groups = () => data.GetDataTable(select).AsEnumerable().Select(r => r["Group"]).ToArray();
                Assert.Equal(new object[] { "remote-tests proxydata added", "remote-tests proxydata changed" }, groups());

                // WriteDataTableToSQL updates by [ID] and inserts, and hands back the new row's identity.
                table = data.GetDataTable(select);
                table.Rows[0]["Group"] = "remote-tests proxydata written";
                table.Rows.Add(null, "remote-tests proxydata written new");
                table = data.WriteDataTableToSQL(table, "_BRADAVEL", "_reporting", "Groups", false, false, false, null);
                Assert.Equal(new object[] { "remote-tests proxydata changed", "remote-tests proxydata written", "remote-tests proxydata written new" }, groups());
                Assert.Equal(data.GetDataTable(select).Rows[2]["ID"], table.Rows[2]["ID"]);
                data.ExecuteQuery("DELETE FROM " + Groups + " WHERE [Group] LIKE 'remote-tests proxydata%'");
                Assert.Empty(data.GetDataTable(select).Rows);
            }
            finally
            {
                File.Delete(settings);
            }
        }
    }
}
