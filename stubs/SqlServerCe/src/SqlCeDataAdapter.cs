// Stand-in for System.Data.SqlServerCe.SqlCeDataAdapter (Microsoft SQL Server Compact): Fill,
// FillSchema and Update are the framework's DbDataAdapter working on the SQLite-backed commands; an
// attached SqlCeCommandBuilder supplies the command a row lacks when the adapter updates.
using System.Data;
using System.Data.Common;

namespace System.Data.SqlServerCe
{
    public delegate void SqlCeRowUpdatedEventHandler(object sender, SqlCeRowUpdatedEventArgs e);

    public sealed class SqlCeRowUpdatedEventArgs : RowUpdatedEventArgs
    {
        public SqlCeRowUpdatedEventArgs(DataRow dataRow, IDbCommand command, StatementType statementType, DataTableMapping tableMapping)
            : base(dataRow, command, statementType, tableMapping) { }

        public new SqlCeCommand Command { get { return (SqlCeCommand)base.Command; } }
    }

    public sealed class SqlCeDataAdapter : DbDataAdapter
    {
        public SqlCeDataAdapter(string selectCommandText, SqlCeConnection selectConnection)
        {
            SelectCommand = new SqlCeCommand(selectCommandText, selectConnection);
        }

        public event SqlCeRowUpdatedEventHandler RowUpdated;

        internal SqlCeCommandBuilder CommandBuilder;

        public new SqlCeCommand SelectCommand
        {
            get { return (SqlCeCommand)base.SelectCommand; }
            set { base.SelectCommand = value; }
        }

        public new SqlCeCommand InsertCommand
        {
            get { return (SqlCeCommand)base.InsertCommand; }
            set { base.InsertCommand = value; }
        }

        public new SqlCeCommand UpdateCommand
        {
            get { return (SqlCeCommand)base.UpdateCommand; }
            set { base.UpdateCommand = value; }
        }

        public new SqlCeCommand DeleteCommand
        {
            get { return (SqlCeCommand)base.DeleteCommand; }
            set { base.DeleteCommand = value; }
        }

        protected override RowUpdatedEventArgs CreateRowUpdatedEvent(DataRow dataRow, IDbCommand command, StatementType statementType, DataTableMapping tableMapping)
        {
            return new SqlCeRowUpdatedEventArgs(dataRow, command, statementType, tableMapping);
        }

        // The adapter leaves a command supplied here unbound, so the builder gives it the row's values.
        protected override void OnRowUpdating(RowUpdatingEventArgs value)
        {
            if (value.Command != null || CommandBuilder == null) return;
            SqlCeCommand command = value.StatementType == StatementType.Insert ? CommandBuilder.GetInsertCommand()
                : value.StatementType == StatementType.Update ? CommandBuilder.GetUpdateCommand() : CommandBuilder.GetDeleteCommand();
            foreach (DbParameter parameter in command.Parameters)
            {
                object cell = value.Row[parameter.SourceColumn, parameter.SourceVersion];
                parameter.Value = parameter.SourceColumnNullMapping ? (object)(cell == DBNull.Value ? 1 : 0) : cell;
            }
            value.Command = command;
        }

        protected override void OnRowUpdated(RowUpdatedEventArgs value)
        {
            SqlCeRowUpdatedEventHandler handler = RowUpdated;
            if (handler != null) handler(this, (SqlCeRowUpdatedEventArgs)value);
        }
    }
}
