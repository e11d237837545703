using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;

namespace bradavel.data.sqlserver
{
    /// <summary>
    /// Runs T-SQL against SQL Server over one shared connection through System.Data.SqlClient and
    /// loads results as tables, views, data sets or lists. Every public method opens the connection
    /// when it is closed, so an instance built with the parameterless constructor only needs its
    /// input_ fields set before the first query.
    /// </summary>
    public class clsSQLServer :
          IDisposable
    {
        #region "Declarations"

        #region "Input"
        /// <summary>
        /// Server name, e.g. "127.0.0.1" or "127.0.0.1,1433". A value that holds '=' is taken as a
        /// complete connection string.
        /// </summary>
        public string input_Server = "";
        /// <summary>
        /// Empty means the login's default database. Brackets are removed when the connection
        /// string is built.
        /// </summary>
        public string input_Database = "";
        /// <summary>
        /// Empty means Windows (integrated) authentication.
        /// </summary>
        public string input_Username = "";
        public string input_Password = "";
        public bool input_ContextConnection = false;
        /// <summary>
        /// Like the other input_ fields, a change takes effect the next time the connection is
        /// opened.
        /// </summary>
        public bool input_WithMultipleActiveResultSets = false;
        /// <summary>
        /// Kept for the callers only. SqlClient ignores the keyword since .NET 4.5 and Mono rejects
        /// it, so it is never written into the connection string.
        /// </summary>
        public bool input_AsynchronousProcessing = false;

        /// <summary>
        /// Used as CommandTimeout for every query. 0 means wait without limit.
        /// </summary>
        public int input_QueryTimeout = 0;
        public bool input_WithDataTableLoadSchema = false;
        #endregion

        #region "Return"
        /// <summary>
        /// One connection shared by all calls on this instance.
        /// </summary>
        public SqlConnection return_SqlConnection = null;
        /// <summary>
        /// Set after every row an adapter save inserts, from @@IDENTITY on the same connection.
        /// </summary>
        public int return_LastInsertedIdentity = 0;
        #endregion

        #region "Private"
        private bool private_Disposed = false;
        private bool private_SqlConnectionDisposed = false;
        /// <summary>
        /// The key column every table of the program has.
        /// </summary>
        private const string private_IdentityColumn = "ID";
        #endregion

        #endregion
        #region "Constructors"

        public clsSQLServer()
        {
        }

        /// <summary>
        /// The constructors with arguments open the connection at once, so they throw if the server
        /// cannot be reached or the login fails.
        /// </summary>
        public clsSQLServer(string _Server)
            : this(_Server, "", "", "", false, false)
        {
        }

        public clsSQLServer(string _Server, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
            : this(_Server, "", "", "", _WithMultipleActiveResultSets, _AsynchronousProcessing)
        {
        }

        public clsSQLServer(string _Server, string _Database, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
            : this(_Server, _Database, "", "", _WithMultipleActiveResultSets, _AsynchronousProcessing)
        {
        }

        public clsSQLServer(string _Server, string _Username, string _Password)
            : this(_Server, "", _Username, _Password, false, false)
        {
        }

        public clsSQLServer(string _Server, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
            : this(_Server, "", _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing)
        {
        }

        public clsSQLServer(string _Server, string _Database, string _Username, string _Password)
            : this(_Server, _Database, _Username, _Password, false, false)
        {
        }

        public clsSQLServer(string _Server, string _Database, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
        {
            input_Server = _Server;
            input_Database = _Database;
            input_Username = _Username;
            input_Password = _Password;
            input_WithMultipleActiveResultSets = _WithMultipleActiveResultSets;
            input_AsynchronousProcessing = _AsynchronousProcessing;
            ConnectionCreate();
        }

        /// <summary>
        /// The context connection exists only for code that SQL Server itself runs; anywhere else
        /// opening it throws.
        /// </summary>
        public clsSQLServer(bool _ContextConnection)
        {
            input_ContextConnection = _ContextConnection;
            ConnectionCreate();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!private_Disposed)
            {
                if (disposing)
                {
                    ConnectionClose();
                }
                private_Disposed = true;
            }
        }

        #endregion
        #region "Connection"

        protected virtual string GetConnectionString()
        {
            if (input_ContextConnection)
            {
                return "context connection=true";
            }
            if (input_Server.Contains("="))
            {
                return input_Server;
            }

            string _ConnectionString = "Data Source=" + input_Server + ";";
            string _Database = input_Database.Replace("[", "").Replace("]", "");
            if (_Database != "")
            {
                _ConnectionString += "Initial Catalog=" + _Database + ";";
            }
            if (input_Username != "")
            {
                // Persist Security Info keeps the password in ConnectionString after the open, so
                // a connection string derived from this one (the entity connection) can log in.
                _ConnectionString += "User ID=" + input_Username + ";Password=" + input_Password + ";Persist Security Info=True;";
            }
            else
            {
                _ConnectionString += "Integrated Security=True;";
            }
            if (input_WithMultipleActiveResultSets)
            {
                _ConnectionString += "MultipleActiveResultSets=True;";
            }
            return _ConnectionString;
        }

        /// <summary>
        /// Opens the shared connection only when it is Closed or Broken; an open connection is reused
        /// as it is.
        /// </summary>
        public void ConnectionCreate()
        {
            lock (this)
            {
                if (return_SqlConnection == null || private_SqlConnectionDisposed)
                {
                    return_SqlConnection = new SqlConnection();
                    private_SqlConnectionDisposed = false;
                }

                if (return_SqlConnection.State == ConnectionState.Broken || return_SqlConnection.State == ConnectionState.Closed)
                {
                    return_SqlConnection.ConnectionString = GetConnectionString();
                    return_SqlConnection.Open();
                }
            }
        }

        public void ConnectionClose()
        {
            lock (this)
            {
                if (return_SqlConnection != null && !private_SqlConnectionDisposed)
                {
                    return_SqlConnection.Close();
                    return_SqlConnection.Dispose();
                    private_SqlConnectionDisposed = true;
                }
            }
        }

        private SqlCommand GetCommand(string _Query, SqlTransaction _SqlTransaction)
        {
            ConnectionCreate();

            SqlCommand _SqlCommand = new SqlCommand(_Query, return_SqlConnection, _SqlTransaction);
            _SqlCommand.CommandTimeout = input_QueryTimeout;
            return _SqlCommand;
        }

        #endregion
        #region "Datenabfrage"

        private DataTable FillDataTable(SqlCommand _SqlCommand, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            // A null or empty name is replaced by a new GUID, so tables from different calls never
            // share a name. The schema becomes the table's Namespace, which SaveData(ref DataSet)
            // reads back.
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }
            DataTable _DataTable = (_DataTableSchema != "" && _DataTableSchema != null) ? new DataTable(_DataTableName, _DataTableSchema) : new DataTable(_DataTableName);

            // The program shares one instance between its UI and its chat and check threads, and one
            // connection runs one command at a time, so each command holds the instance while it runs.
            lock (this)
            using (SqlDataAdapter _SqlDataAdapter = new SqlDataAdapter(_SqlCommand))
            {
                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    // The source key and column rules come first, so the table suits the adapter
                    // saves and Fill merges rows with equal keys.
                    _SqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _SqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();
            }
            return _DataTable;
        }

        private DataTable FillDataTable(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema, SqlTransaction _SqlTransaction)
        {
            return FillDataTable(GetCommand(_Query, _SqlTransaction), _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
        }

        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex)
        {
            return GetValue(_Query, _RowIndex, _ColumnIndex, null);
        }

        /// <summary>
        /// Runs the query and returns one cell. An empty result throws.
        /// </summary>
        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex, SqlTransaction _SqlTransaction)
        {
            DataTable _DataTable = GetDataTable(_Query, _SqlTransaction);
            if (_DataTable.Rows.Count == 0 || _DataTable.Columns.Count == 0)
            {
                throw new Exception("No rows or columns");
            }
            return _DataTable.Rows[_RowIndex][_ColumnIndex];
        }

        public DataTable GetDataTable(string _Query) { return FillDataTable(_Query, null, null, input_WithDataTableLoadSchema, null); }
        public DataTable GetDataTable(string _Query, SqlTransaction _SqlTransaction) { return FillDataTable(_Query, null, null, input_WithDataTableLoadSchema, _SqlTransaction); }
        public DataTable GetDataTable(string _Query, string _DataTableName) { return FillDataTable(_Query, _DataTableName, null, input_WithDataTableLoadSchema, null); }
        public DataTable GetDataTable(string _Query, string _DataTableName, bool _WithDataTableLoadSchema) { return FillDataTable(_Query, _DataTableName, null, _WithDataTableLoadSchema, null); }
        public DataTable GetDataTable(string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return FillDataTable(_Query, _DataTableName, null, input_WithDataTableLoadSchema, _SqlTransaction); }
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema) { return FillDataTable(_Query, _DataTableName, _DataTableSchema, input_WithDataTableLoadSchema, null); }
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return FillDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema, null); }
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return FillDataTable(_Query, _DataTableName, _DataTableSchema, input_WithDataTableLoadSchema, _SqlTransaction); }

        // Copy detaches the view from the loaded table; GetDataView views the loaded table itself.
        public DataView GetDataViewCopy(string _Query) { return new DataView(GetDataTable(_Query).Copy()); }
        public DataView GetDataViewCopy(string _Query, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _SqlTransaction).Copy()); }
        public DataView GetDataViewCopy(string _Query, string _DataTableName) { return new DataView(GetDataTable(_Query, _DataTableName).Copy()); }
        public DataView GetDataViewCopy(string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _DataTableName, _SqlTransaction).Copy()); }
        public DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema) { return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema).Copy()); }
        public DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction).Copy()); }

        public DataView GetDataView(string _Query) { return new DataView(GetDataTable(_Query)); }
        public DataView GetDataView(string _Query, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _SqlTransaction)); }
        public DataView GetDataView(string _Query, string _DataTableName) { return new DataView(GetDataTable(_Query, _DataTableName)); }
        public DataView GetDataView(string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _DataTableName, _SqlTransaction)); }
        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema) { return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema)); }
        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema)); }
        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction)); }

        private DataSet FillDataSet(string _Query, string _DataSetName, string _DataSetTableName, SqlTransaction _SqlTransaction)
        {
            if (_DataSetTableName == "" || _DataSetTableName == null)
            {
                _DataSetTableName = bradavel.foundation._Generic.GetGUID();
            }
            DataSet _DataSet = (_DataSetName == null) ? new DataSet() : new DataSet(_DataSetName);

            lock (this)
            using (SqlDataAdapter _SqlDataAdapter = new SqlDataAdapter(GetCommand(_Query, _SqlTransaction)))
            {
                // A query with several result sets adds further tables named after the first with
                // a number appended. Constraints are checked once all rows are in.
                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _SqlDataAdapter.Fill(_DataSet, _DataSetTableName);
                _DataSet.EndInit();
                _DataSet.EnforceConstraints = true;
            }
            return _DataSet;
        }

        public DataSet GetDataSet(string _Query) { return FillDataSet(_Query, null, null, null); }
        public DataSet GetDataSet(string _Query, SqlTransaction _SqlTransaction) { return FillDataSet(_Query, null, null, _SqlTransaction); }
        public DataSet GetDataSet(string _Query, string _DataSetName) { return FillDataSet(_Query, _DataSetName, null, null); }
        public DataSet GetDataSet(string _Query, string _DataSetName, SqlTransaction _SqlTransaction) { return FillDataSet(_Query, _DataSetName, null, _SqlTransaction); }
        public DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName) { return FillDataSet(_Query, _DataSetName, _DataSetTableName, null); }
        public DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName, SqlTransaction _SqlTransaction) { return FillDataSet(_Query, _DataSetName, _DataSetTableName, _SqlTransaction); }

        /// <summary>
        /// One entry per row of the zero-based column, in load order; with _Distinct repeated
        /// values are dropped and each keeps its first position.
        /// </summary>
        private List<string> ToList(DataTable _DataTable, int _ColumnIndex, bool _Distinct)
        {
            string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
            return new DataView(_DataTable).ToTable(_Distinct, _Column).Rows.Cast<DataRow>().Select(dr => dr[0].ToString()).ToList();
        }

        private List<int> ToListInt32(DataTable _DataTable, int _ColumnIndex, bool _Distinct)
        {
            return ToList(_DataTable, _ColumnIndex, _Distinct).Select(s => Convert.ToInt32(s)).ToList();
        }

        /// <summary>
        /// Each array follows the order of _ColumnIndexes; with _Distinct rows count as repeated
        /// only when all chosen columns are equal.
        /// </summary>
        private List<string[]> ToList(DataTable _DataTable, int[] _ColumnIndexes, bool _Distinct)
        {
            string[] _Columns = _ColumnIndexes.Select(i => _DataTable.Columns[i].ColumnName).ToArray();
            return new DataView(_DataTable).ToTable(_Distinct, _Columns).Rows.Cast<DataRow>().Select(dr => dr.ItemArray.Select(i => i.ToString()).ToArray()).ToList();
        }

        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query) { return ToList(GetDataTable(_Query), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _SqlTransaction), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName) { return ToList(GetDataTable(_Query, _DataTableName), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema) { return ToList(GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _DataTableName, _SqlTransaction), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema), _ColumnIndex, _Distinct); }
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction), _ColumnIndex, _Distinct); }

        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query) { return ToListInt32(GetDataTable(_Query), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, SqlTransaction _SqlTransaction) { return ToListInt32(GetDataTable(_Query, _SqlTransaction), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName) { return ToListInt32(GetDataTable(_Query, _DataTableName), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema) { return ToListInt32(GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return ToListInt32(GetDataTable(_Query, _DataTableName, _SqlTransaction), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema) { return ToListInt32(GetDataTable(_Query, _DataTableName, _DataTableSchema), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return ToListInt32(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema), _ColumnIndex, _Distinct); }
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return ToListInt32(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction), _ColumnIndex, _Distinct); }

        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query) { return ToList(GetDataTable(_Query), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _SqlTransaction), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName) { return ToList(GetDataTable(_Query, _DataTableName), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema) { return ToList(GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _DataTableName, _SqlTransaction), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema), _ColumnIndexes, _Distinct); }
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return ToList(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction), _ColumnIndexes, _Distinct); }

        // The rows still belong to the loaded table.
        public List<DataRow> GetList(string _Query) { return new List<DataRow>(GetDataTable(_Query).Select()); }
        public List<DataRow> GetList(string _Query, SqlTransaction _SqlTransaction) { return new List<DataRow>(GetDataTable(_Query, _SqlTransaction).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName) { return new List<DataRow>(GetDataTable(_Query, _DataTableName).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName, bool _WithDataTableLoadSchema) { return new List<DataRow>(GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName, SqlTransaction _SqlTransaction) { return new List<DataRow>(GetDataTable(_Query, _DataTableName, _SqlTransaction).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema) { return new List<DataRow>(GetDataTable(_Query, _DataTableName, _DataTableSchema).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) { return new List<DataRow>(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema).Select()); }
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, SqlTransaction _SqlTransaction) { return new List<DataRow>(GetDataTable(_Query, _DataTableName, _DataTableSchema, _SqlTransaction).Select()); }

        #endregion
        #region "Katalog"

        /// <summary>
        /// "[db].[schema].[table]"; an empty database gives "[schema].[table]" in the current one.
        /// </summary>
        private static string GetObjectName(string _Database, string _Schema, string _Object)
        {
            string _Name = "[" + _Schema.Replace("[", "").Replace("]", "") + "].[" + _Object.Replace("[", "").Replace("]", "") + "]";
            string _DatabaseName = (_Database ?? "").Replace("[", "").Replace("]", "");
            return _DatabaseName == "" ? _Name : "[" + _DatabaseName + "]." + _Name;
        }

        public DataTable GetSQLDatabases()
        {
            return GetDataTable("SELECT [name] FROM [sys].[databases] ORDER BY [name]");
        }

        public DataTable GetSQLSchemas(string _Database)
        {
            return GetDataTable("SELECT [SCHEMA_NAME] FROM " + GetObjectName(_Database, "INFORMATION_SCHEMA", "SCHEMATA") + " ORDER BY [SCHEMA_NAME]");
        }

        public DataTable GetSQLTables(string _Database)
        {
            return GetSQLTables(_Database, null);
        }

        /// <summary>
        /// Base tables with their schema; a null schema lists every schema.
        /// </summary>
        public DataTable GetSQLTables(string _Database, string _Schema)
        {
            SqlCommand _SqlCommand = GetCommand("SELECT [TABLE_SCHEMA], [TABLE_NAME] FROM " + GetObjectName(_Database, "INFORMATION_SCHEMA", "TABLES") + " WHERE [TABLE_TYPE] = 'BASE TABLE' AND (@Schema IS NULL OR [TABLE_SCHEMA] = @Schema) ORDER BY [TABLE_SCHEMA], [TABLE_NAME]", null);
            _SqlCommand.Parameters.Add("@Schema", SqlDbType.NVarChar, 128).Value = _Schema == null ? (object)DBNull.Value : _Schema.Replace("[", "").Replace("]", "");
            return FillDataTable(_SqlCommand, null, null, false);
        }

        /// <summary>
        /// A query whose first cell changes whenever the table is written: the last user update
        /// SQL Server keeps for the table's indexes.
        /// </summary>
        public string GetTableChangedQuery(string _Database, string _Schema, string _Table)
        {
            string _DatabaseName = _Database.Replace("[", "").Replace("]", "").Replace("'", "''");
            return "SELECT MAX([last_user_update]) AS [LastUpdate] FROM [sys].[dm_db_index_usage_stats] WHERE [database_id] = DB_ID(N'" + _DatabaseName + "') AND [object_id] = OBJECT_ID(N'" + GetObjectName(_Database, _Schema, _Table).Replace("'", "''") + "')";
        }

        public string GetTableLastUpdate(string _Database, string _Schema, string _Table)
        {
            return GetValue(GetTableChangedQuery(_Database, _Schema, _Table), 0, 0).ToString();
        }

        #endregion
        #region "Datenzugriff"

        /// <summary>
        /// Runs after every row the adapter sends, on the adapter's connection and transaction, so
        /// the field holds the identity of the last row it inserted.
        /// </summary>
        private void SqlDataAdapter_RowUpdated(object sender, SqlRowUpdatedEventArgs e)
        {
            if (e.StatementType == StatementType.Insert && e.Status == UpdateStatus.Continue)
            {
                using (SqlCommand _SqlCommand = new SqlCommand("SELECT @@IDENTITY", e.Command.Connection, e.Command.Transaction))
                {
                    object _Identity = _SqlCommand.ExecuteScalar();
                    return_LastInsertedIdentity = (_Identity == null || _Identity == DBNull.Value) ? 0 : Convert.ToInt32(_Identity);
                }
            }
        }

        public void SaveData(ref DataTable _DataTable, ref SqlDataAdapter _SqlDataAdapter)
        {
            // OverwriteChanges makes UPDATE and DELETE match rows by primary key only, so the
            // SELECT must return the key column.
            SqlCommandBuilder _SqlCommandBuilder = new SqlCommandBuilder(_SqlDataAdapter);
            _SqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            _SqlDataAdapter.InsertCommand = _SqlCommandBuilder.GetInsertCommand();
            _SqlDataAdapter.UpdateCommand = _SqlCommandBuilder.GetUpdateCommand();
            _SqlDataAdapter.DeleteCommand = _SqlCommandBuilder.GetDeleteCommand();

            _SqlDataAdapter.RowUpdated += SqlDataAdapter_RowUpdated;
            try
            {
                _SqlDataAdapter.Update(_DataTable);
            }
            finally
            {
                _SqlDataAdapter.RowUpdated -= SqlDataAdapter_RowUpdated;
            }
            _DataTable.AcceptChanges();
        }

        public void SaveData(ref DataTable _DataTable, string _Query, SqlTransaction _SqlTransaction)
        {
            // The SELECT the builder reads its metadata from runs in the transaction, and the
            // commands it builds take the transaction over from it.
            SqlDataAdapter _SqlDataAdapter = new SqlDataAdapter(GetCommand(_Query, _SqlTransaction));
            SaveData(ref _DataTable, ref _SqlDataAdapter);
        }

        public void SaveData(ref DataTable _DataTable, string _Query)
        {
            SaveData(ref _DataTable, _Query, null);
        }

        public void SaveData(object _DataTable, string _Query)
        {
            // The object must be a DataTable at run time.
            DataTable _Table = (DataTable)_DataTable;
            SaveData(ref _Table, _Query, null);
        }

        /// <summary>
        /// Saves every table of the set against [DataSetName].[Namespace or dbo].[TableName]:
        /// tables in relations first, parent before child, then the others in the set's order.
        /// </summary>
        public void SaveData(ref DataSet _DataSet)
        {
            if (_DataSet == null)
            {
                throw new Exception("DataSet is null !");
            }
            if (_DataSet.Tables.Count == 0)
            {
                throw new Exception("DataSet has no tables !");
            }
            if (_DataSet.DataSetName == "")
            {
                throw new Exception("DataSet Name is missing ! - DataSet Name equals Database");
            }

            List<DataTable> _Tables = new List<DataTable>();
            foreach (DataRelation _Relation in _DataSet.Relations)
            {
                if (!_Tables.Contains(_Relation.ParentTable)) { _Tables.Add(_Relation.ParentTable); }
                if (!_Tables.Contains(_Relation.ChildTable)) { _Tables.Add(_Relation.ChildTable); }
            }
            foreach (DataTable _DataTable in _DataSet.Tables)
            {
                if (!_Tables.Contains(_DataTable)) { _Tables.Add(_DataTable); }
            }

            // Deleted rows go first, the tables in reverse order, so that a child row is deleted
            // before the parent row its foreign key points to.
            for (int _Index = _Tables.Count - 1; _Index >= 0; _Index--)
            {
                DataRow[] _DeletedRows = _Tables[_Index].Select(null, null, DataViewRowState.Deleted);
                if (_DeletedRows.Length == 0) { continue; }
                string _Schema = _Tables[_Index].Namespace != "" ? _Tables[_Index].Namespace : "dbo";
                SqlDataAdapter _SqlDataAdapter = new SqlDataAdapter(GetCommand("SELECT * FROM " + GetObjectName(_DataSet.DataSetName, _Schema, _Tables[_Index].TableName), null));
                SqlCommandBuilder _SqlCommandBuilder = new SqlCommandBuilder(_SqlDataAdapter);
                _SqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;
                _SqlDataAdapter.DeleteCommand = _SqlCommandBuilder.GetDeleteCommand();
                _SqlDataAdapter.Update(_DeletedRows);
            }

            foreach (DataTable _DataTable in _Tables)
            {
                string _Schema = _DataTable.Namespace != "" ? _DataTable.Namespace : "dbo";
                SaveData((object)_DataTable, "SELECT * FROM " + GetObjectName(_DataSet.DataSetName, _Schema, _DataTable.TableName));
            }
            _DataSet.AcceptChanges();
        }

        /// <summary>
        /// Updates one column of the row whose [ID] equals _ID; the value and the ID travel as parameters.
        /// </summary>
        public void SaveData(int _ID, object _Value, string _Column, string _Database, string _Schema, string _Table)
        {
            if (_Database == "") { throw new Exception("Database is missing !"); }
            if (_Schema == "") { throw new Exception("Schema is missing !"); }
            if (_Table == "") { throw new Exception("Table is missing !"); }
            if (_Column == "") { throw new Exception("Column is missing !"); }

            string _Query = " UPDATE " + GetObjectName(_Database, _Schema, _Table) + " ";
            _Query += "SET [" + _Column.Replace("[", "").Replace("]", "") + "] = @Value ";
            _Query += "WHERE [" + private_IdentityColumn + "] = @ID ";

            SqlCommand _SqlCommand = GetCommand(_Query, null);
            _SqlCommand.Parameters.AddWithValue("@Value", _Value ?? DBNull.Value);
            _SqlCommand.Parameters.AddWithValue("@ID", _ID);
            lock (this) _SqlCommand.ExecuteNonQuery();
        }

        private static string GetSQLType(Type _Type)
        {
            if (_Type == typeof(int) || _Type == typeof(short) || _Type == typeof(byte)) { return "INT"; }
            if (_Type == typeof(long)) { return "BIGINT"; }
            if (_Type == typeof(decimal)) { return "DECIMAL(28,8)"; }
            if (_Type == typeof(double) || _Type == typeof(float)) { return "FLOAT"; }
            if (_Type == typeof(bool)) { return "BIT"; }
            if (_Type == typeof(DateTime)) { return "DATETIME"; }
            return "NVARCHAR(MAX)";
        }

        /// <summary>
        /// Writes the rows of a table into [db].[schema].[table] and returns the same table with its
        /// changes accepted. The target is created from the columns when it does not exist (after
        /// dropping it with _WithDrop); a new target gets every row. With _WithDelete the target is
        /// emptied first and gets every row again. Otherwise added rows are inserted, modified rows
        /// updated by [ID] (without the excluded columns) and deleted rows deleted by [ID]. Into an
        /// existing target [ID] is left to the identity, and the new value is written back into the
        /// row, unless _WithIdentityInsert keeps the row's own value.
        /// </summary>
        public DataTable WriteDataTableToSQL(DataTable _DataTableSOURCE, string _DatabaseTARGET, string _SchemaTARGET, string _TableTARGET, bool _WithIdentityInsert, bool _WithDelete, bool _WithDrop, SqlTransaction _SqlTransaction, params string[] _ExcludedColumnsForUpdate)
        {
            string _Target = GetObjectName(_DatabaseTARGET, _SchemaTARGET, _TableTARGET);
            DataColumn _IdentityColumn = _DataTableSOURCE.Columns.Contains(private_IdentityColumn) ? _DataTableSOURCE.Columns[private_IdentityColumn] : null;
            List<string> _Excluded = (_ExcludedColumnsForUpdate ?? new string[] { }).Select(c => c.Replace("[", "").Replace("]", "").ToLower()).ToList();

            SqlCommand _SqlCommand = GetCommand("SELECT COUNT(*) FROM " + GetObjectName(_DatabaseTARGET, "INFORMATION_SCHEMA", "TABLES") + " WHERE [TABLE_SCHEMA] = @Schema AND [TABLE_NAME] = @Table", _SqlTransaction);
            _SqlCommand.Parameters.AddWithValue("@Schema", _SchemaTARGET.Replace("[", "").Replace("]", ""));
            _SqlCommand.Parameters.AddWithValue("@Table", _TableTARGET.Replace("[", "").Replace("]", ""));
            bool _Exists = Convert.ToInt32(_SqlCommand.ExecuteScalar()) > 0;

            if (_Exists && _WithDrop)
            {
                GetCommand("DROP TABLE " + _Target, _SqlTransaction).ExecuteNonQuery();
                _Exists = false;
            }
            if (!_Exists)
            {
                GetCommand("CREATE TABLE " + _Target + " (" + string.Join(", ", _DataTableSOURCE.Columns.Cast<DataColumn>().Select(c => "[" + c.ColumnName + "] " + GetSQLType(c.DataType) + " NULL")) + ")", _SqlTransaction).ExecuteNonQuery();
            }
            if (_WithDelete)
            {
                GetCommand("DELETE FROM " + _Target, _SqlTransaction).ExecuteNonQuery();
            }
            bool _InsertAll = !_Exists || _WithDelete || _IdentityColumn == null;
            bool _ByIdentity = _Exists && _IdentityColumn != null;

            foreach (DataRow _DataRow in _DataTableSOURCE.Rows.Cast<DataRow>().ToList())
            {
                if (_DataRow.RowState == DataRowState.Deleted)
                {
                    if (_ByIdentity && !_WithDelete)
                    {
                        _SqlCommand = GetCommand("DELETE FROM " + _Target + " WHERE [" + private_IdentityColumn + "] = @ID", _SqlTransaction);
                        _SqlCommand.Parameters.AddWithValue("@ID", _DataRow[_IdentityColumn, DataRowVersion.Original]);
                        _SqlCommand.ExecuteNonQuery();
                    }
                }
                else if (_InsertAll || _DataRow.RowState == DataRowState.Added)
                {
                    bool _KeepIdentity = !_ByIdentity || _WithIdentityInsert;
                    List<DataColumn> _Columns = _DataTableSOURCE.Columns.Cast<DataColumn>().Where(c => _KeepIdentity || c != _IdentityColumn).ToList();
                    string _Query = "INSERT INTO " + _Target + " (" + string.Join(", ", _Columns.Select(c => "[" + c.ColumnName + "]")) + ") VALUES (" + string.Join(", ", _Columns.Select(c => "@p" + c.Ordinal)) + ")";
                    if (_ByIdentity && _WithIdentityInsert)
                    {
                        _Query = "SET IDENTITY_INSERT " + _Target + " ON; " + _Query + "; SET IDENTITY_INSERT " + _Target + " OFF";
                    }
                    _SqlCommand = GetCommand(_Query, _SqlTransaction);
                    foreach (DataColumn _Column in _Columns)
                    {
                        _SqlCommand.Parameters.AddWithValue("@p" + _Column.Ordinal, _DataRow[_Column] ?? DBNull.Value);
                    }
                    _SqlCommand.ExecuteNonQuery();

                    if (!_KeepIdentity)
                    {
                        return_LastInsertedIdentity = Convert.ToInt32(GetCommand("SELECT @@IDENTITY", _SqlTransaction).ExecuteScalar());
                        bool _ReadOnly = _IdentityColumn.ReadOnly;
                        _IdentityColumn.ReadOnly = false;
                        _DataRow[_IdentityColumn] = return_LastInsertedIdentity;
                        _IdentityColumn.ReadOnly = _ReadOnly;
                    }
                }
                else if (_DataRow.RowState == DataRowState.Modified && _ByIdentity)
                {
                    List<DataColumn> _Columns = _DataTableSOURCE.Columns.Cast<DataColumn>().Where(c => c != _IdentityColumn && !_Excluded.Contains(c.ColumnName.ToLower())).ToList();
                    if (_Columns.Count > 0)
                    {
                        _SqlCommand = GetCommand("UPDATE " + _Target + " SET " + string.Join(", ", _Columns.Select(c => "[" + c.ColumnName + "] = @p" + c.Ordinal)) + " WHERE [" + private_IdentityColumn + "] = @ID", _SqlTransaction);
                        foreach (DataColumn _Column in _Columns)
                        {
                            _SqlCommand.Parameters.AddWithValue("@p" + _Column.Ordinal, _DataRow[_Column] ?? DBNull.Value);
                        }
                        _SqlCommand.Parameters.AddWithValue("@ID", _DataRow[_IdentityColumn, DataRowVersion.Original]);
                        _SqlCommand.ExecuteNonQuery();
                    }
                }
            }

            _DataTableSOURCE.AcceptChanges();
            return _DataTableSOURCE;
        }

        #endregion
        #region "Ausführung"

        /// <summary>
        /// Returns nothing; row counts and results are discarded. A T-SQL error comes back as
        /// SqlException.
        /// </summary>
        public void ExecuteQuery(string _Query)
        {
            ExecuteQuery(_Query, null);
        }

        public void ExecuteQuery(string _Query, SqlTransaction _SqlTransaction)
        {
            lock (this) GetCommand(_Query, _SqlTransaction).ExecuteNonQuery();
        }

        /// <summary>
        /// Sends the whole file as one batch. Each pair of _Replaces (text, replacement) is applied
        /// first, in list order.
        /// </summary>
        public void ExecuteSQLFile(string _SQLFile, SqlTransaction _SqlTransaction, List<string[]> _Replaces)
        {
            string _Query = File.ReadAllText(_SQLFile);
            foreach (string[] _Replace in _Replaces ?? new List<string[]>())
            {
                _Query = _Query.Replace(_Replace[0], _Replace[1]);
            }
            GetCommand(_Query, _SqlTransaction).ExecuteNonQuery();
        }

        public void ExecuteSQLFile(string _SQLFile) { ExecuteSQLFile(_SQLFile, null, null); }
        public void ExecuteSQLFile(string _SQLFile, SqlTransaction _SqlTransaction) { ExecuteSQLFile(_SQLFile, _SqlTransaction, null); }
        public void ExecuteSQLFile(string _SQLFile, List<string[]> _Replaces) { ExecuteSQLFile(_SQLFile, null, _Replaces); }

        #endregion
    }
}
