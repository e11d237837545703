// Stand-in for System.Data.SqlServerCe.SqlCeConnection (Microsoft SQL Server Compact), which has no
// build for Linux. The database is an SQLite file reached through Mono.Data.Sqlite.
// Not done: encryption (Password and Encrypt Database are accepted, the file is stored unencrypted)
// and Max Buffer Size; a missing file is created on Open, where SQL Server Compact would refuse.
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeConnection : DbConnection
    {
        private string connectionString = "";

        internal readonly SqliteConnection Inner = new SqliteConnection();

        public SqlCeConnection() { }

        public override string ConnectionString
        {
            get { return connectionString; }
            set
            {
                connectionString = value ?? "";
                Inner.ConnectionString = ToSqlite(connectionString);
            }
        }

        // Keeps the file name and the read-only file mode; the other SQL Server Compact keys have
        // no SQLite counterpart.
        private static string ToSqlite(string sqlCe)
        {
            DbConnectionStringBuilder source = new DbConnectionStringBuilder { ConnectionString = sqlCe };
            SqliteConnectionStringBuilder target = new SqliteConnectionStringBuilder();
            object value;
            if (source.TryGetValue("Data Source", out value))
                target.DataSource = Convert.ToString(value);
            if (source.TryGetValue("File Mode", out value) && string.Equals(Convert.ToString(value), "Read Only", StringComparison.OrdinalIgnoreCase))
                target.ReadOnly = true;
            return target.ConnectionString;
        }

        public override string Database { get { return Inner.Database; } }

        public override string DataSource { get { return Inner.DataSource; } }

        public override string ServerVersion { get { return Inner.ServerVersion; } }

        public override ConnectionState State { get { return Inner.State; } }

        public override void Open() { Inner.Open(); }

        public override void Close() { Inner.Close(); }

        public override void ChangeDatabase(string databaseName) { Inner.ChangeDatabase(databaseName); }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            return Inner.BeginTransaction(isolationLevel);
        }

        protected override DbCommand CreateDbCommand()
        {
            return new SqlCeCommand { Connection = this };
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
