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
    }
}
