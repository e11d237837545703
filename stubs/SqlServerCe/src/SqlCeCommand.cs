// Stand-in for System.Data.SqlServerCe.SqlCeCommand (Microsoft SQL Server Compact): runs the command
// on SQLite through Mono.Data.Sqlite. The SQL Server Compact functions the project sends itself are
// rewritten for SQLite (@@IDENTITY, ISNULL); any other SQL goes to SQLite as written.
using System.Data;
using System.Data.Common;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeCommand : DbCommand
    {
        private string commandText = "";
        private SqlCeConnection connection;
        private readonly SqlCeParameterCollection parameters;

        internal readonly SqliteCommand Inner;

        public SqlCeCommand() : this(new SqliteCommand()) { }

        public SqlCeCommand(string commandText, SqlCeConnection connection) : this()
        {
            CommandText = commandText;
            Connection = connection;
        }

        // Wraps a command made by Mono.Data.Sqlite, e.g. one built by its command builder.
        internal SqlCeCommand(SqliteCommand inner)
        {
            Inner = inner;
            commandText = inner.CommandText ?? "";
            parameters = new SqlCeParameterCollection(inner.Parameters);
        }

        internal static string ToSqlite(string sql)
        {
            sql = Regex.Replace(sql, @"@@IDENTITY\b", "last_insert_rowid()", RegexOptions.IgnoreCase);
            return Regex.Replace(sql, @"\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase);
        }

        public override string CommandText
        {
            get { return commandText; }
            set
            {
                commandText = value ?? "";
                Inner.CommandText = ToSqlite(commandText);
            }
        }

        public override int CommandTimeout
        {
            get { return Inner.CommandTimeout; }
            set { Inner.CommandTimeout = value; }
        }

        public override CommandType CommandType
        {
            get { return Inner.CommandType; }
            set { Inner.CommandType = value; }
        }

        public new SqlCeConnection Connection
        {
            get { return connection; }
            set
            {
                connection = value;
                Inner.Connection = value == null ? null : value.Inner;
            }
        }

        protected override DbConnection DbConnection
        {
            get { return Connection; }
            set { Connection = (SqlCeConnection)value; }
        }

        public new SqlCeParameterCollection Parameters { get { return parameters; } }

        protected override DbParameterCollection DbParameterCollection { get { return parameters; } }

        protected override DbTransaction DbTransaction
        {
            get { return Inner.Transaction; }
            set { Inner.Transaction = (SqliteTransaction)value; }
        }

        public override bool DesignTimeVisible
        {
            get { return Inner.DesignTimeVisible; }
            set { Inner.DesignTimeVisible = value; }
        }

        public override UpdateRowSource UpdatedRowSource
        {
            get { return Inner.UpdatedRowSource; }
            set { Inner.UpdatedRowSource = value; }
        }

        public override void Cancel() { Inner.Cancel(); }

        public override void Prepare() { Inner.Prepare(); }

        protected override DbParameter CreateDbParameter() { return Inner.CreateParameter(); }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return Inner.ExecuteReader(behavior); }

        public override int ExecuteNonQuery() { return Inner.ExecuteNonQuery(); }

        public override object ExecuteScalar() { return Inner.ExecuteScalar(); }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
