using System.Data;
using System.IO;
using bradavel.data;
using bradavel.data.enums;
using Xunit;

namespace Data.Tests
{
    public class SqlCeTests
    {
        [Fact]
        public void QueryAdapterSaveAndIdentityOnADatabaseFile()
        {
            string file = Path.Combine(Path.GetTempPath(), "data-tests.sdf");
            File.Delete(file);
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLCE, file, "Tests", "", "");
            // The stand-in hands the SQL to SQLite as written, so the identity is spelled the SQLite way.
            data.ExecuteQuery("CREATE TABLE [Tests].[dbo].[Items] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [Name] NVARCHAR(50) NOT NULL)");
            data.ExecuteQuery("INSERT INTO [Tests].[dbo].[Items] ([Name]) VALUES ('first')");
            data.ExecuteQuery("INSERT INTO [Tests].[dbo].[Items] ([Name]) VALUES ('second')");

            // SaveData(ref DataTable) leaves the insert to the command builder attached to its adapter.
            Rows.SaveAndCheck(data, "SELECT * FROM [Tests].[dbo].[Items]", byRef: true);

            // The single-value save stores text as it is, leading zeros included.
            data.SaveData(1, "007", "Name", "Tests", "dbo", "Items");
            Assert.Equal("007", data.GetDataTable("SELECT [Name] FROM [Tests].[dbo].[Items] WHERE [ID] = 1").Rows[0][0]);
            // SQLCE runs nothing within a transaction, and says so.
            Assert.Throws<System.NotImplementedException>(() => data.ExecuteQuery("DELETE FROM [Tests].[dbo].[Items]", (object)null));
        }
    }

    /// <summary>
    /// The grid's round trip, the same for every engine: load with the schema, change one row,
    /// delete one, add one, save through the adapter, read the identity and load again.
    /// </summary>
    static class Rows
    {
        public static void SaveAndCheck(clsData data, string query, string column = "Name", bool byRef = false)
        {
            DataTable table = data.GetDataTable(query, "Items", true);
            Assert.Equal(2, table.Rows.Count);

            table.Rows[0][column] = "data-tests changed";
            table.Rows[1].Delete();
            DataRow added = table.NewRow();
            added[column] = "data-tests added";
            table.Rows.Add(added);
            if (byRef) data.SaveData(ref table, query);
            else data.SaveData((object)table, query);

            int identity = data.GetLastInsertedIdentity;
            DataTable saved = data.GetDataTable(query);
            Assert.Equal(2, saved.Rows.Count);
            Assert.Equal("data-tests changed", saved.Select("[ID] = " + table.Rows[0]["ID"])[0][column]);
            Assert.Equal("data-tests added", saved.Select("[ID] = " + identity)[0][column]);
        }
    }
}
