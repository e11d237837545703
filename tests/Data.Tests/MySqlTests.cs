using System.Data;
using bradavel.data;
using bradavel.data.enums;
using Xunit;

namespace Data.Tests
{
    public class MySqlTests
    {
        private static readonly int Port = int.Parse(Servers.Setting("DATA_TESTS_MYSQL_PORT", "3306"));
        private static readonly string User = Servers.Setting("DATA_TESTS_MYSQL_USER", "briraro");
        private static readonly string Password = Servers.Setting("DATA_TESTS_MYSQL_PASSWORD", "briraro");

        private static clsData Connect(string database)
        {
            Servers.WaitFor(Port);
            // The server field carries the port the way a user would type it.
            return new clsData(clsEnums.ConnectionTypes.MySQL, Servers.Host + ";port=" + Port, database, User, Password);
        }

        [Fact]
        public void QueryAdapterSaveAndIdentityAgainstMariaDB()
        {
            clsData setup = Connect("mysql");
            setup.ExecuteQuery("DROP DATABASE IF EXISTS datatests");
            setup.ExecuteQuery("CREATE DATABASE datatests");

            // T-SQL names: the MySQL class turns [datatests].[dbo].[Items] into datatests.dbo_Items.
            clsData data = Connect("datatests");
            data.ExecuteQuery("CREATE TABLE [datatests].[dbo].[Items] ([ID] INT AUTO_INCREMENT PRIMARY KEY, [Name] VARCHAR(50) NOT NULL)");
            data.ExecuteQuery("INSERT INTO [datatests].[dbo].[Items] ([Name]) VALUES ('first'), ('second')");

            Rows.SaveAndCheck(data, "SELECT * FROM [datatests].[dbo].[Items]");
            setup.ExecuteQuery("DROP DATABASE datatests");
        }

        [Fact]
        public void BackgroundQueriesOnOneInstanceEachRunOnce()
        {
            clsData setup = Connect("mysql");
            setup.ExecuteQuery("DROP DATABASE IF EXISTS datateststhreads");
            setup.ExecuteQuery("CREATE DATABASE datateststhreads");
            clsData data = Connect("datateststhreads");
            data.ExecuteQuery("CREATE TABLE [datateststhreads].[dbo].[Items] ([Name] VARCHAR(50) NOT NULL)");

            bradavel.data.mysql.clsMySQL mySql = (bradavel.data.mysql.clsMySQL)data.return_ConnectionClass;
            mySql.ExecuteQueryMultiThread("INSERT INTO [datateststhreads].[dbo].[Items] ([Name]) VALUES ('first')");
            mySql.ExecuteQueryMultiThread("INSERT INTO [datateststhreads].[dbo].[Items] ([Name]) VALUES ('second')");
            string select = "SELECT GROUP_CONCAT([Name] ORDER BY [Name]) FROM [datateststhreads].[dbo].[Items]";
            for (int i = 0; i < 100 && data.GetValue(select, 0, 0).ToString() != "first,second"; i++) System.Threading.Thread.Sleep(100);

            Assert.Equal("first,second", data.GetValue(select, 0, 0).ToString());
            setup.ExecuteQuery("DROP DATABASE datateststhreads");
        }

        [Fact]
        public void DeletedParentAndChildRowsOfADataSetAreSaved()
        {
            clsData setup = Connect("mysql");
            setup.ExecuteQuery("DROP DATABASE IF EXISTS datatestsset");
            setup.ExecuteQuery("CREATE DATABASE datatestsset");

            clsData data = Connect("datatestsset");
            data.ExecuteQuery("CREATE TABLE [datatestsset].[dbo].[Parents] ([ID] INT PRIMARY KEY)");
            data.ExecuteQuery("CREATE TABLE [datatestsset].[dbo].[Children] ([ID] INT PRIMARY KEY, [FK_Parent] INT NOT NULL, FOREIGN KEY ([FK_Parent]) REFERENCES [datatestsset].[dbo].[Parents] ([ID]))");
            data.ExecuteQuery("INSERT INTO [datatestsset].[dbo].[Parents] ([ID]) VALUES (1), (2)");
            data.ExecuteQuery("INSERT INTO [datatestsset].[dbo].[Children] ([ID], [FK_Parent]) VALUES (1, 1), (2, 2)");

            // The data set is named after the database; deleting a parent deletes its children with it.
            DataSet set = new DataSet("datatestsset");
            set.Tables.Add(data.GetDataTable("SELECT * FROM [datatestsset].[dbo].[Parents]", "Parents", true));
            set.Tables.Add(data.GetDataTable("SELECT * FROM [datatestsset].[dbo].[Children]", "Children", true));
            set.Relations.Add(set.Tables["Parents"].Columns["ID"], set.Tables["Children"].Columns["FK_Parent"]);
            set.Tables["Parents"].Rows[0].Delete();
            data.SaveData(ref set);

            Assert.Equal("2", data.GetValue("SELECT MIN([ID]) FROM [datatestsset].[dbo].[Parents]", 0, 0).ToString());
            Assert.Equal("1", data.GetValue("SELECT COUNT(*) FROM [datatestsset].[dbo].[Children]", 0, 0).ToString());
            setup.ExecuteQuery("DROP DATABASE datatestsset");
        }
    }
}
