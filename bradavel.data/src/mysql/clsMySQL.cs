/*
 * Runs SQL against a MySQL server through one shared MySqlConnection, for callers that write their
 * queries in SQL Server style. Most query and execute methods first pass the text through
 * ReplaceSchema and then ReplaceInvalid when input_QueryIsMSSQL is set. They then call
 * ConnectionCreate, which opens the shared connection if it is closed or broken, and either fill a
 * new DataTable or DataSet with a MySqlDataAdapter or run a command that returns no rows. A loaded
 * table is returned as is or reshaped into a DataView, a list of strings, a list of string arrays
 * or a list of rows. The SaveData overloads go the other way: a MySqlCommandBuilder derives
 * INSERT, UPDATE and DELETE commands from a SELECT, and the adapter writes the table's pending
 * changes back, with the DataSet overload ordering tables along their relations.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using System.Linq;
using System.Data.Common;
using MySql.Data.MySqlClient;
using bradavel.foundation.threading;
using System.ComponentModel;

namespace bradavel.data.mysql
{
    /// <summary>
    /// Runs SQL against MySQL over one shared connection. It converts SQL Server style queries when
    /// input_QueryIsMSSQL is set and loads results as tables, views, data sets or lists. Nearly all
    /// public methods reopen the connection when it is closed, so callers need not open it first.
    /// </summary>
    public class clsMySQL :
          IDisposable
    {
        #region "Declarations"
        /// <summary>
        /// Read only by Dispose(bool), which passes it to CloseHandle and then resets it to
        /// IntPtr.Zero.
        /// </summary>
        private IntPtr private_IntPtrHandle;
        /// <summary>
        /// Binds the Win32 CloseHandle function from Kernel32 through P/Invoke. The native library
        /// is resolved only when Dispose(bool) first calls it, not when the class is loaded.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("Kernel32")]
        private extern static Boolean CloseHandle(IntPtr handle);

        #region "Input"
        /// <summary>
        /// Read again each time ConnectionCreate opens the shared connection and each time the
        /// background runner opens its own. A change therefore reaches the next open and not a
        /// connection that is already open.
        /// </summary>
        public string input_ServerName = "";
        public string input_Username = "";
        public string input_Password = "";
        /// <summary>
        /// Database used when none is given. Because the constructor with arguments opens the
        /// connection at once, changing this value later takes effect only after the connection is
        /// closed and opened again.
        /// </summary>
        public string input_Database = "";

        /// <summary>
        /// Timeouts are in seconds. 0 means wait without limit.
        /// </summary>
        public int input_ConnectionTimeout = 0; //0 = Unbegrenzt
        /// <summary>
        /// Used as CommandTimeout for every query.
        /// </summary>
        public int input_QueryTimeout = 0; //0 = Unbegrenzt
        /// <summary>
        /// Copied to ReturnProviderSpecificTypes on every adapter this class creates for loading,
        /// so it applies to all read methods, including the DataSet loaders and the list builders.
        /// </summary>
        public bool input_HasLargeDecimalValue = false;
        /// <summary>
        /// Decides the FillSchema step in read overloads that take no bool argument. Overloads with
        /// a _WithDataTableLoadSchema parameter use that argument instead and ignore this field.
        /// </summary>
        public bool input_WithDataTableLoadSchema = false;
        /// <summary>
        /// When true, every query is first converted from SQL Server syntax: multi-part names are
        /// merged, brackets are removed and getdate() is replaced.
        /// </summary>
        public bool input_QueryIsMSSQL = true;

        #endregion
        #region "Return"

        /// <summary>
        /// One connection shared by all calls on this instance. Calls from several threads run on
        /// the same connection.
        /// </summary>
        public MySqlConnection return_MySqlConnection = new MySqlConnection();
        public MySqlCommand return_MySqlCommand = new MySqlCommand();
        /// <summary>
        /// Written only by the two ExecuteQueryMultiThreadRun overloads, on the worker thread they
        /// run on.
        /// </summary>
        public bool return_ExecuteIsRunning = false;
        /// <summary>
        /// Set by SaveData from the last INSERT the adapter ran.
        /// </summary>
        public int return_LastInsertedIdentity = 0;

        #endregion

        #region "Private"

        /// <summary>
        /// Starts false and becomes true at the end of the first Dispose(bool) run.
        /// </summary>
        private bool private_Disposed = false;
        /// <summary>
        /// Owned by this instance and disposed only on the disposing path of Dispose(bool).
        /// </summary>
        private System.ComponentModel.Component private_Component = new System.ComponentModel.Component();

        #endregion

        #endregion
        #region "Constructors"

        /// <summary>
        /// Opens nothing. The input_ fields can be set afterwards, and the first query or execute
        /// call opens the connection through ConnectionCreate with their values at that moment.
        /// </summary>
        public clsMySQL()
        {
        }

        /// <summary>
        /// Opens the connection immediately, so this constructor throws if the server cannot be
        /// reached or the login fails.
        /// </summary>
        public clsMySQL(string _Server, string _Database, string _Username, string _Password)
        {
            input_ServerName = _Server;
            input_Database = _Database;
            input_Username = _Username;
            input_Password = _Password;
            // Runs after all four fields are set, because GetConnectionString reads them while
            // ConnectionCreate builds the connection string.
            ConnectionCreate();
        }

        /// <summary>
        /// Suppresses finalization and then closes the shared connection. Closing an already closed
        /// connection does nothing.
        /// </summary>
        public void Dispose()
        {
            // Releases the component and the handle first. The connection itself is only closed
            // below, not disposed, so ConnectionCreate can still open it again if this instance is
            // used after Dispose.
            Dispose(true);
            GC.SuppressFinalize(this);
            if (return_MySqlConnection != null)
            {
                return_MySqlConnection.Close();
            }
        }
        /// <summary>
        /// private_Disposed ensures the release below runs only once, however often Dispose is
        /// called.
        /// </summary>
        protected virtual void Dispose(Boolean disposing)
        {
            if (!private_Disposed)
            {
                // Managed objects are touched only when disposing is true, as in the standard
                // dispose pattern. The handle below is released on both paths.
                if (disposing)
                {
                    private_Component.Dispose();
                }
                CloseHandle(private_IntPtrHandle);
                // Reset so the handle is never closed twice.
                private_IntPtrHandle = IntPtr.Zero;
                private_Disposed = true;
            }
        }

        #endregion
        #region "Methoden"

        #region "Generic"

        /// <summary>
        /// Returns an empty string when no server is set. Opening a connection with an empty string
        /// then throws, so input_ServerName must be filled before any query runs.
        /// </summary>
        private string GetConnectionString()
        {
            // Only the empty string counts as missing. A null server name is not equal to "" and
            // yields a string that starts with "server=;". Example: server "db1", user "app",
            // password "x" and database "Shop" give
            // "server=db1;userid=app;password=x;database=Shop".
            if (input_ServerName != "")
            {
                // Values are joined into the connection string as they are.
                return "server=" + input_ServerName + ";userid=" + input_Username + ";password=" + input_Password + ";database=" + input_Database;
            }
            else
            {
                return "";
            }
        }

        #endregion
        #region "Steuerfunktionen"

        /// <summary>
        /// Rewrites SQL Server style multi-part names into MySQL's two-level form by splitting on
        /// "].[". Every second piece is appended with a leading "." and a trailing "_", and the
        /// other pieces are appended as they are, so the pieces joined by an underscore become one
        /// MySQL table name. Example: "[db].[dbo].[tbl]" splits into "[db", "dbo" and "tbl]" and
        /// becomes "[db.dbo_tbl]", which ReplaceInvalid then turns into "db.dbo_tbl". A query
        /// without "].[" comes back unchanged.
        /// </summary>
        public string ReplaceSchema(string _Query)
        {
            // An empty query gives one empty piece and so returns "". A null query throws
            // NullReferenceException at Split, unlike ReplaceInvalid, which hands null back.
            string _ReturnValue = "";
            // Counts the pieces from 1, so the even pieces (2nd, 4th, ...) are the ones that get
            // "." in front and "_" behind.
            int _Occurence = 1;
            // Splits only on the exact three characters "].[". Names written without brackets,
            // such as db.dbo.tbl, or with spaces inside the separator, such as "] . [", are not
            // split.
            foreach (string _Text in _Query.Split(new string[] { "].[" }, StringSplitOptions.None))
            {
                if (_Occurence % 2 == 0)
                {
                    _ReturnValue = _ReturnValue + "." + _Text + "_";
                }
                else
                {
                    _ReturnValue = _ReturnValue + _Text;
                }
                _Occurence = _Occurence + 1;
            }
            return _ReturnValue;
        }

        /// <summary>
        /// Second stage of the MySQL conversion. Every caller in this class applies it to the
        /// output of ReplaceSchema, so the brackets that ReplaceSchema leaves around merged names
        /// are removed here. Example: "SELECT [Name] FROM [db.dbo_tbl] WHERE d &lt; getdate()"
        /// becomes "SELECT Name FROM db.dbo_tbl WHERE d &lt; CURRENT_TIMESTAMP()".
        /// </summary>
        public string ReplaceInvalid(string _Query)
        {
            try
            {
                // Drops every square bracket in the whole text, including brackets inside string
                // literals. Only the lower-case spelling "getdate()" is replaced. A null query
                // throws inside the try, so null is returned as it is.
                return _Query.Replace("[", "").Replace("]", "").Replace("getdate()", "CURRENT_TIMESTAMP()");
            }
            catch
            {
                return _Query;
            }
        }

        /// <summary>
        /// Runs the query and returns one cell. An empty result throws. A row or column index
        /// beyond the result throws IndexOutOfRangeException, because only emptiness is checked.
        /// </summary>
        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex)
        {
            // Loads the complete result into a table before one cell is picked, so the query
            // should return only what is needed. Because the query goes through GetDataTable, the
            // MySQL conversion, the timeout and the ConnectionCreate call all apply here.
            DataTable _DataTable = GetDataTable(_Query);
            if (_DataTable != null)
            {
                if (_DataTable.Rows.Count != 0 && _DataTable.Columns.Count != 0)
                {
                    // Both indexes are zero-based, so 0 and 0 give the first column of the first
                    // row. A SQL NULL comes back as DBNull.Value, not as null.
                    return _DataTable.Rows[_RowIndex][_ColumnIndex];
                }
                else
                {
                    throw new Exception("No rows or columns");
                }
            }
            else
            {
                throw new Exception("DataTable is null");
            }
        }

        /// <summary>
        /// Same as the overload above, with the query run inside the given transaction.
        /// </summary>
        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex, MySqlTransaction _MySqlTransaction)
        {
            // Goes through the transaction overload of GetDataTable, which sets the transaction on
            // the select command. The checks on the result match the overload above.
            DataTable _DataTable = GetDataTable(_Query, _MySqlTransaction);
            if (_DataTable != null)
            {
                if (_DataTable.Rows.Count != 0 && _DataTable.Columns.Count != 0)
                {
                    return _DataTable.Rows[_RowIndex][_ColumnIndex];
                }
                else
                {
                    throw new Exception("No rows or columns");
                }
            }
            else
            {
                throw new Exception("DataTable is null");
            }
        }

        #endregion
        #region "Bearbeitung"

        /// <summary>
        /// Opens the shared connection only when it is Closed or Broken. In any other state the
        /// connection is left as it is, and a new connection string is not applied.
        /// </summary>
        public void ConnectionCreate()
        {
            //NULL prüfen
            if (return_MySqlConnection == null)
            {
                // Only a field that a caller set to null is replaced here. A new connection starts
                // in the Closed state, so the branch below always opens it with a fresh connection
                // string.
                return_MySqlConnection = new MySqlConnection();
            }

            //Prüfen, ob eine Verbindung besteht, öffnen falls nicht
            if (return_MySqlConnection.State == ConnectionState.Broken || return_MySqlConnection.State == ConnectionState.Closed)
            {
                // The connection string is set only here, while the connection is closed, because
                // ADO.NET rejects changing it on an open connection. Changes to the input_ fields
                // take effect the next time the connection is opened here.
                return_MySqlConnection.ConnectionString = GetConnectionString();
                // Open throws when the server cannot be reached or the login fails, and that
                // exception reaches the caller of the query or execute method that called
                // ConnectionCreate.
                return_MySqlConnection.Open();
            }
        }

        /// <summary>
        /// Disposes the connection. Later calls reach ConnectionCreate, which opens it again when
        /// it is closed.
        /// </summary>
        public void ConnectionClose()
        {
            // After this method the field keeps pointing at the disposed object, so
            // ConnectionCreate later finds it not null and in the Closed state.
            if (return_MySqlConnection != null)
            {
                if (return_MySqlConnection.State != ConnectionState.Broken || return_MySqlConnection.State != ConnectionState.Closed)
                {
                    return_MySqlConnection.Close();
                    return_MySqlConnection.Dispose();
                }
            }
        }

        #endregion
        #region "Datenzugriff"

        /// <summary>
        /// The caller supplies the adapter, so its SelectCommand text is used as given and
        /// input_QueryIsMSSQL is not applied. The adapter needs a SelectCommand with a connection,
        /// because the command builder reads that select's result schema to build the other
        /// commands.
        /// </summary>
        public void SaveData(ref DataTable _DataTable, ref MySqlDataAdapter _MySqlDataAdapter)
        {
            // The builder derives INSERT, UPDATE and DELETE from the adapter's SelectCommand, so
            // that select has to read from a single table.
            MySqlCommandBuilder _MySqlCommandBuilder = new MySqlCommandBuilder(_MySqlDataAdapter);
            // OverwriteChanges makes the generated UPDATE and DELETE match rows by primary key
            // only. A row changed by someone else since it was loaded is therefore overwritten
            // without a concurrency error. The SELECT must return the table's primary key, or the
            // builder cannot create the UPDATE and DELETE commands.
            _MySqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            // The generated commands are stored on the adapter, so InsertCommand is still
            // reachable after Update. The LastInsertedId read at the end relies on that.
            _MySqlDataAdapter.InsertCommand = _MySqlCommandBuilder.GetInsertCommand();
            _MySqlDataAdapter.UpdateCommand = _MySqlCommandBuilder.GetUpdateCommand();
            _MySqlDataAdapter.DeleteCommand = _MySqlCommandBuilder.GetDeleteCommand();

            // Sends the inserted, changed and deleted rows in one call. If a row fails, the
            // adapter throws and the rows after it are not sent.
            _MySqlDataAdapter.Update(_DataTable);
            // Marks all rows as unchanged, including any row the adapter left pending, so a later
            // save will not send them again.
            _DataTable.AcceptChanges();

            // Keeps the id produced by the last INSERT this adapter ran. The value passes through
            // a string into Int32, so an id above Int32.MaxValue throws OverflowException. That
            // exception comes after the rows are already written.
            return_LastInsertedIdentity = Convert.ToInt32(_MySqlDataAdapter.InsertCommand.LastInsertedId.ToString());
        }

        /// <summary>
        /// Builds a new adapter from the query on the shared connection and then does the same as
        /// the overload above. ConnectionCreate is not called here, so the adapter and builder work
        /// with return_MySqlConnection in whatever state they find it.
        /// </summary>
        public void SaveData(ref DataTable _DataTable, string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                // Converts the query only when input_QueryIsMSSQL is set. With the flag off, the
                // text must already be valid MySQL, because brackets and three-part names are
                // passed to the server unchanged.
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            // The converted query is what the builder reads. The generated commands therefore
            // target the converted name on the server, such as Shop.dbo_Orders for
            // "[Shop].[dbo].[Orders]".
            MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection);

            MySqlCommandBuilder _MySqlCommandBuilder = new MySqlCommandBuilder(_MySqlDataAdapter);
            _MySqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            _MySqlDataAdapter.InsertCommand = _MySqlCommandBuilder.GetInsertCommand();
            _MySqlDataAdapter.UpdateCommand = _MySqlCommandBuilder.GetUpdateCommand();
            _MySqlDataAdapter.DeleteCommand = _MySqlCommandBuilder.GetDeleteCommand();

            // Update sends only rows whose RowState is Added, Modified or Deleted. A table with no
            // pending changes writes nothing, but the three commands above are still built first.
            _MySqlDataAdapter.Update(_DataTable);
            _DataTable.AcceptChanges();

            return_LastInsertedIdentity = Convert.ToInt32(_MySqlDataAdapter.InsertCommand.LastInsertedId.ToString());
        }

        /// <summary>
        /// Same as SaveData(ref DataTable, string), with the transaction attached so that the
        /// select the builder reads runs inside it. A null transaction skips the assignments below
        /// and runs everything outside a transaction.
        /// </summary>
        public void SaveData(ref DataTable _DataTable, string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection);

            MySqlCommandBuilder _MySqlCommandBuilder = new MySqlCommandBuilder(_MySqlDataAdapter);
            _MySqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            // Empty commands are created first only so that the Transaction assignments below have
            // objects to set.
            _MySqlDataAdapter.InsertCommand = new MySqlCommand();
            _MySqlDataAdapter.UpdateCommand = new MySqlCommand();
            _MySqlDataAdapter.DeleteCommand = new MySqlCommand();

            if (_MySqlTransaction != null)
            {
                // Ties the SELECT that the command builder reads to the transaction as well, so
                // the builder can read metadata on a connection that has an open transaction.
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;
                _MySqlDataAdapter.UpdateCommand.Transaction = _MySqlTransaction;
                _MySqlDataAdapter.DeleteCommand.Transaction = _MySqlTransaction;
                _MySqlDataAdapter.InsertCommand.Transaction = _MySqlTransaction;
            }
            // These commands are built after the placeholder commands above were assigned. They
            // replace those placeholders, so the order of these assignments matters for what
            // actually runs.
            _MySqlDataAdapter.UpdateCommand = _MySqlCommandBuilder.GetUpdateCommand();
            _MySqlDataAdapter.DeleteCommand = _MySqlCommandBuilder.GetDeleteCommand();
            // InsertCommand is taken from the builder last, and the LastInsertedId read below
            // comes from this command.
            _MySqlDataAdapter.InsertCommand = _MySqlCommandBuilder.GetInsertCommand();

            _MySqlDataAdapter.Update(_DataTable);
            _DataTable.AcceptChanges();

            return_LastInsertedIdentity = Convert.ToInt32(_MySqlDataAdapter.InsertCommand.LastInsertedId.ToString());
        }

        /// <summary>
        /// Takes the table as object so that SaveData(ref DataSet) can call it with
        /// DataRelation.ParentTable, ChildTable and foreach variables. C# cannot pass these by ref,
        /// so such calls bind here rather than to the ref DataTable overload.
        /// </summary>
        public void SaveData(object _DataTable, string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection);

            MySqlCommandBuilder _MySqlCommandBuilder = new MySqlCommandBuilder(_MySqlDataAdapter);
            _MySqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            _MySqlDataAdapter.InsertCommand = _MySqlCommandBuilder.GetInsertCommand();
            _MySqlDataAdapter.UpdateCommand = _MySqlCommandBuilder.GetUpdateCommand();
            _MySqlDataAdapter.DeleteCommand = _MySqlCommandBuilder.GetDeleteCommand();

            // The object must be a DataTable at run time. Any other type throws
            // InvalidCastException before anything is written.
            _MySqlDataAdapter.Update((DataTable)_DataTable);
            ((DataTable)_DataTable).AcceptChanges();

            return_LastInsertedIdentity = Convert.ToInt32(_MySqlDataAdapter.InsertCommand.LastInsertedId.ToString());
        }

        /// <summary>
        /// The DataSet's name selects the database, each table's Namespace selects the schema and
        /// its TableName selects the table, joined into a SQL Server style three-part name for each
        /// per-table save. The steps run in a fixed order: deleted child rows first, then related
        /// tables parent before child, then unrelated tables, then a final AcceptChanges.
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

            // A new DataSet is named "NewDataSet" unless it is given a name. This check therefore
            // catches only a name set to empty, and an unnamed DataSet passes with "NewDataSet"
            // used as the database.
            if (_DataSet.DataSetName == "")
            {
                throw new Exception("DataSet Name is missing ! - DataSet Name equals Database");
            }

            // Uses the DataSet name as the database part of every table name. With the default
            // schema "[dbo]", table "Orders" in DataSet "Shop" gives "SELECT * FROM
            // [Shop].[dbo].[Orders]", which the conversion in the called SaveData turns into
            // "Shop.dbo_Orders". This mapping depends on input_QueryIsMSSQL being set.
            string _DataSetName = "[" + _DataSet.DataSetName.Replace("[", "").Replace("[", "") + "]";

            // Sends the deleted child rows first, last relation first, so that no foreign key still
            // points to a parent row when that parent row is deleted below.
            for (int _Index = _DataSet.Relations.Count - 1; _Index >= 0; _Index--)
            {
                // Only the child side of each relation is checked for deletions here. Deleted rows
                // of parent tables are sent later inside the per-table saves, after these child
                // deletions have reached the server.
                DataTable _ChildTable = _DataSet.Relations[_Index].ChildTable;
                // Same schema rule as in the loops below: the table's Namespace in brackets, or
                // "[dbo]" when it is empty.
                string _ChildSchema = _ChildTable.Namespace != "" ? "[" + _ChildTable.Namespace.Replace("[", "").Replace("[", "") + "]" : "[dbo]";
                string _ChildName = "[" + _ChildTable.TableName.Replace("[", "").Replace("[", "") + "]";
                // Update on the deleted rows accepts each row it sends, so those rows leave the
                // child table. The later full save of the same table then does not send them
                // again.
                SaveDeletedRows(_ChildTable, "SELECT * FROM " + _DataSetName + "." + _ChildSchema + "." + _ChildName);
            }

            // Holds the names of tables that are already saved. It is compared by TableName only,
            // so two tables with the same name in different namespaces count as one.
            List<string> _Tables = new List<string>();
            // Saves the tables that take part in relations first, parent before child, so that new
            // parent rows reach the database before the child rows that point to them. A table
            // that is the parent in one relation and the child in another is visited once for each
            // role.
            foreach (System.Data.DataRelation _Relation in _DataSet.Relations)
            {
                string _Schema = "";
                string _Table = "";
                if (_Relation.ParentTable.Namespace != "")
                {
                    _Schema = "[" + _Relation.ParentTable.Namespace.Replace("[", "").Replace("[", "") + "]";
                }
                else
                {
                    _Schema = "[dbo]";
                }
                _Table = "[" + _Relation.ParentTable.TableName.Replace("[", "").Replace("[", "") + "]";
                if (_Schema != "" && _Table != "")
                {
                    // Binds to SaveData(object, string) because a property cannot be passed by
                    // ref. That overload applies the MySQL conversion and calls AcceptChanges on
                    // the table afterwards.
                    SaveData(_Relation.ParentTable, "SELECT * FROM " + _DataSetName + "." + _Schema + "." + _Table);
                }
                // Records the saved table names so that the loop below does not save these tables
                // a second time.
                _Tables.Add(_Relation.ParentTable.TableName);

                if (_Relation.ChildTable.Namespace != "")
                {
                    _Schema = "[" + _Relation.ChildTable.Namespace.Replace("[", "").Replace("[", "") + "]";
                }
                else
                {
                    _Schema = "[dbo]";
                }
                _Table = "[" + _Relation.ChildTable.TableName.Replace("[", "").Replace("[", "") + "]";
                // A table that appears in several relations is saved once for each appearance. The
                // AcceptChanges at the end of each save leaves nothing pending, so the repeated
                // saves send no rows.
                SaveData(_Relation.ChildTable, "SELECT * FROM " + _DataSetName + "." + _Schema + "." + _Table);
                _Tables.Add(_Relation.ChildTable.TableName);
            }

            // Saves the tables that are in no relation. These are saved after all related tables,
            // in the DataSet's own order.
            foreach (DataTable _DataTable in _DataSet.Tables)
            {
                if (_Tables.Contains(_DataTable.TableName) == false)
                {
                    string _Schema = "";
                    string _Table = "";
                    if (_DataTable.Namespace != "")
                    {
                        _Schema = "[" + _DataTable.Namespace.Replace("[", "").Replace("[", "") + "]";
                    }
                    else
                    {
                        _Schema = "[dbo]";
                    }
                    _Table = "[" + _DataTable.TableName.Replace("[", "").Replace("[", "") + "]";

                    if (_Schema != "" && _Table != "")
                    {
                        SaveData(_DataTable, "SELECT * FROM " + _DataSetName + "." + _Schema + "." + _Table);
                    }
                    _Tables.Add(_DataTable.TableName);
                }
            }

            // Marks every row as unchanged after all tables are written, so that calling this
            // method again sends nothing twice.
            foreach (DataTable _DataTable in _DataSet.Tables)
            {
                _DataTable.AcceptChanges();
            }
            _DataSet.AcceptChanges();
        }

        /// <summary>
        /// Sends only the deleted rows of one table, using a DELETE that the builder derives from
        /// _Query. Unlike SaveData, it builds no insert or update command and does not call
        /// AcceptChanges on the whole table.
        /// </summary>
        private void SaveDeletedRows(DataTable _DataTable, string _Query)
        {
            // Filter and sort are null, so rows are picked by state alone. Only rows whose current
            // version is deleted are returned.
            DataRow[] _DeletedRows = _DataTable.Select(null, null, DataViewRowState.Deleted);
            if (_DeletedRows.Length == 0)
            {
                // Returns before the conversion and before any adapter is built, so a table
                // without deletions causes no round trip.
                return;
            }

            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection);

            MySqlCommandBuilder _MySqlCommandBuilder = new MySqlCommandBuilder(_MySqlDataAdapter);
            _MySqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            // Only the DELETE command is needed, since every row passed to Update below is in the
            // Deleted state.
            _MySqlDataAdapter.DeleteCommand = _MySqlCommandBuilder.GetDeleteCommand();

            // Update with a row array sends only these rows. Other pending changes in the table
            // stay pending for the full save that follows in SaveData(ref DataSet).
            _MySqlDataAdapter.Update(_DeletedRows);
        }

        /// <summary>
        /// Updates one column of the row whose ID column equals _ID. The value is sent as a
        /// parameter, so its text is never joined into the SQL. Database, schema, table and column
        /// are joined into the SQL after their brackets are removed.
        /// </summary>
        public void SaveData(int _ID, object _Value, string _Column, string _Database, string _Schema, string _Table)
        {
            // Only the empty string is rejected. A null argument passes these checks and fails
            // later at the Replace calls with NullReferenceException.
            if (_Database == "") { throw new Exception("Database is missing !"); }
            if (_Schema == "") { throw new Exception("Schema is missing !"); }
            if (_Table == "") { throw new Exception("Table is missing !"); }
            if (_Column == "") { throw new Exception("Column is missing !"); }
            string _Query = "";
            // Joins schema and table with an underscore, because a MySQL name has only two levels,
            // database and table. Example: database "Shop", schema "dbo" and table "Orders" target
            // "Shop.dbo_Orders".
            _Query = " UPDATE [" + _Database.Replace("[", "").Replace("]", "") + "].[" + _Schema.Replace("[", "").Replace("]", "") + "_" + _Table.Replace("[", "").Replace("]", "") + "] ";
            _Query = _Query + "SET [" + _Column.Replace("[", "").Replace("]", "") + "] = @Value ";
            // _ID is an int, so joining it into the text cannot add SQL. Only rows whose ID column
            // equals it are changed, and no match changes nothing without an error.
            _Query = _Query + "WHERE [ID] = " + _ID.ToString() + " ";

            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            // A new command on each call keeps the @Value parameter of an earlier call out of the
            // Parameters collection of the shared field.
            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            // Binds the value under the same name "@Value" used in the SET clause. Renaming one
            // side alone makes the statement fail.
            return_MySqlCommand.Parameters.AddWithValue("@Value", _Value);
            // The affected row count is discarded, so a call that matched no ID cannot be told
            // apart from one that changed a row.
            return_MySqlCommand.ExecuteNonQuery();
        }

        #endregion
        #region "Datenabfrage"

        /// <summary>
        /// Each GetDataTable overload runs the same steps: optional MySQL conversion, a name for
        /// the new table, ConnectionCreate, an adapter that applies input_QueryTimeout and
        /// input_HasLargeDecimalValue, an optional FillSchema, and Fill between BeginLoadData and
        /// EndLoadData. The overloads differ only in table name, table namespace, transaction, and
        /// whether the schema step comes from an argument or from input_WithDataTableLoadSchema.
        /// </summary>
        public DataTable GetDataTable(string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            // Gives the table a new GUID as its name, so tables from different calls never share a
            // name when they are later put into one DataSet.
            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            // The using disposes only the adapter. The shared connection, opened by
            // ConnectionCreate, stays open for later calls.
            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                // With large decimals enabled, the adapter returns MySqlDecimal values that can
                // hold numbers outside the range of System.Decimal. Callers then get provider
                // types instead of the plain .NET types.
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                // BeginLoadData pauses change notices, index upkeep and constraint checks until
                // EndLoadData, which checks the constraints at that point and can throw there.
                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    // FillSchema runs before Fill so that the table gets the source's primary key,
                    // column types and limits first. With a key in place, Fill merges rows that
                    // share a key instead of adding them twice, and a row that breaks a limit
                    // makes EndLoadData throw.
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                // Fill adds rows to the table. Without the schema step, column types come from the
                // result set and no primary key is set on the table.
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Same as GetDataTable(string), with the select run inside _MySqlTransaction. The
        /// transaction has to belong to return_MySqlConnection, because that is the connection the
        /// adapter is built on.
        /// </summary>
        public DataTable GetDataTable(string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                // Runs the select inside the given transaction. A null transaction runs it outside
                // any transaction.
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }
        
        /// <summary>
        /// Same steps with a table name chosen by the caller. The name matters when the table is
        /// later added to a DataSet for SaveData(ref DataSet), which uses TableName as the database
        /// table.
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            // A null or empty name is replaced by a new GUID.
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// The bool argument decides the FillSchema step for this call only and leaves
        /// input_WithDataTableLoadSchema unchanged.
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Named table loaded inside the given transaction. The schema step follows
        /// input_WithDataTableLoadSchema.
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Named table with a namespace. Example: name "Orders" and schema "sales" give a table
        /// whose Namespace is "sales", which SaveData(ref DataSet) in DataSet "Db" turns into
        /// "[Db].[sales].[Orders]".
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;

            // The second constructor argument becomes the table's Namespace. SaveData(ref DataSet)
            // reads that Namespace as the schema, and an empty one means "[dbo]" there.
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Combines table name, namespace and an explicit FillSchema choice that overrides
        /// input_WithDataTableLoadSchema for this call.
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Combines table name, namespace and transaction. The schema step follows
        /// input_WithDataTableLoadSchema.
        /// </summary>
        public DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return (_DataTable);
            }
        }

        /// <summary>
        /// Each GetDataViewCopy overload passes its arguments to the GetDataTable overload with the
        /// same parameters, so conversion, naming, schema and transaction rules are those of that
        /// overload.
        /// </summary>
        public DataView GetDataViewCopy(string _Query)
        {
            // Copy detaches the view from the loaded table, so later edits through the view do not
            // change that table. GetDataView below instead views the loaded table directly.
            return new DataView(GetDataTable(_Query).Copy());
        }

        public DataView GetDataViewCopy(string _Query, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _MySqlTransaction).Copy());
        }

        public DataView GetDataViewCopy(string _Query, string _DataTableName)
        {
            return new DataView(GetDataTable(_Query, _DataTableName).Copy());
        }

        public DataView GetDataViewCopy(string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _MySqlTransaction).Copy());
        }

        public DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema).Copy());
        }

        public DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _MySqlTransaction).Copy());
        }

        /// <summary>
        /// Returns a view with no filter or sort over the loaded table. DataView.Table reaches that
        /// table, for example to pass it on to SaveData.
        /// </summary>
        public DataView GetDataView(string _Query)
        {
            return new DataView(GetDataTable(_Query));
        }

        public DataView GetDataView(string _Query, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _MySqlTransaction));
        }

        public DataView GetDataView(string _Query, string _DataTableName)
        {
            return new DataView(GetDataTable(_Query, _DataTableName));
        }

        public DataView GetDataView(string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _MySqlTransaction));
        }

        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema));
        }

        /// <summary>
        /// Passes the bool on to the GetDataTable overload, where it overrides
        /// input_WithDataTableLoadSchema for this call.
        /// </summary>
        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema));
        }

        public DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            return new DataView(GetDataTable(_Query, _DataTableName, _DataTableSchema, _MySqlTransaction));
        }

        /// <summary>
        /// Loads into a new DataSet instead of a single table. Constraints are off during the fill,
        /// which runs between BeginInit and EndInit. This overload leaves the DataSet's default
        /// name in place.
        /// </summary>
        public DataSet GetDataSet(string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            // The default name is "NewDataSet", which SaveData(ref DataSet) would use as the
            // database name if this DataSet were saved.
            System.Data.DataSet _DataSet = new DataSet();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                // Constraints are off while rows are loaded. Turning them back on checks every
                // loaded row, and a violation throws ConstraintException before the DataSet is
                // returned.
                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                // Each call adds one table with a new GUID name. If the query returns several
                // result sets, the adapter adds further tables named after that GUID with a number
                // appended.
                _MySqlDataAdapter.Fill(_DataSet, foundation._Generic.GetGUID());
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// Same as GetDataSet(string), with the select run inside _MySqlTransaction on
        /// return_MySqlConnection.
        /// </summary>
        public DataSet GetDataSet(string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            System.Data.DataSet _DataSet = new DataSet();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _MySqlDataAdapter.Fill(_DataSet, foundation._Generic.GetGUID());
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// The DataSet name given here is what SaveData(ref DataSet) later reads as the database
        /// part of every table name.
        /// </summary>
        public DataSet GetDataSet(string _Query, string _DataSetName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            System.Data.DataSet _DataSet = new DataSet(_DataSetName);

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _MySqlDataAdapter.Fill(_DataSet, foundation._Generic.GetGUID());
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// Named DataSet loaded inside the given transaction. The first table still gets a new GUID
        /// as its name.
        /// </summary>
        public DataSet GetDataSet(string _Query, string _DataSetName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            System.Data.DataSet _DataSet = new DataSet(_DataSetName);

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _MySqlDataAdapter.Fill(_DataSet, foundation._Generic.GetGUID());
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// The first table gets _DataSetTableName, so a caller can choose the name that
        /// SaveData(ref DataSet) later uses as the database table.
        /// </summary>
        public DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            // A null or empty table name is replaced by a new GUID before the fill.
            if (_DataSetTableName == "" || _DataSetTableName == null)
            {
                _DataSetTableName = foundation._Generic.GetGUID();
            }

            System.Data.DataSet _DataSet = new DataSet(_DataSetName);

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _MySqlDataAdapter.Fill(_DataSet, _DataSetTableName);
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// Named DataSet and named first table, loaded inside the given transaction.
        /// </summary>
        public DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            if (_DataSetTableName == "" || _DataSetTableName == null)
            {
                _DataSetTableName = foundation._Generic.GetGUID();
            }

            System.Data.DataSet _DataSet = new DataSet(_DataSetName);

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();
                _MySqlDataAdapter.Fill(_DataSet, _DataSetTableName);
                _DataSet.EndInit();

                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// Loads the result as GetDataTable(string) does and returns one column as strings. The
        /// other GetList overloads that take an int index add table name, namespace, transaction or
        /// an explicit FillSchema choice in the same way as the matching GetDataTable overloads.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                // _ColumnIndex is zero-based. An index outside the columns returned by the query
                // throws IndexOutOfRangeException after the query has already run.
                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    // The distinct path removes repeated values and keeps each value's first
                    // position. A null value becomes "" through ToString, and it is kept as one
                    // entry.
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        // The distinct table has only the chosen column, so index 0 reads it.
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    // Without distinct, one entry is added for each row, in the order the rows
                    // were loaded, duplicates included.
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        // ToString formats numbers and dates with the current thread's culture, so
                        // the same data can give different strings on machines with different
                        // culture settings.
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings, with the select run inside the given transaction.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }
        
        /// <summary>
        /// One column as strings from a table with a chosen name. The name is only visible inside
        /// this call, since the table itself is not returned.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings. The bool argument overrides input_WithDataTableLoadSchema, which
        /// can change the row order and merge rows that share a key.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings from a named table, with the select run inside the given
        /// transaction.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings from a table with name and namespace. Neither is visible in the
        /// returned list.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings. The bool argument decides the FillSchema step for this call only.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// One column as strings from a table with name and namespace, with the select run inside
        /// the given transaction.
        /// </summary>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string _Column = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<string> _ReturnValue = new List<string>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Column).Rows)
                    {
                        _ReturnValue.Add(dr[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow dr in _DataTable.Rows)
                    {
                        _ReturnValue.Add(dr[_Column].ToString());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Returns several columns per row as string arrays, chosen and ordered by _ColumnIndexes.
        /// Example: indexes {2, 0} on a row (1, "a", "x") give {"x", "1"}.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                // Resolves the indexes to column names in the order given, so each returned array
                // follows the order of _ColumnIndexes, not the order of the table. An empty index
                // array gives arrays with no entries.
                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    // Each index is checked against the loaded columns. One that is out of range
                    // throws IndexOutOfRangeException after the query has already run.
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    // Rows count as duplicates only when all chosen columns are equal.
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        // ItemArray follows the column order of the new table, which is the order
                        // of _Columns. A DBNull value becomes "".
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    // ToTable(false, ...) keeps every row and cuts it down to the chosen columns.
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Several columns per row as string arrays, with the select run inside the given
        /// transaction.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }
        
        /// <summary>
        /// Several columns per row from a table with a chosen name. The name does not appear in the
        /// result.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Several columns per row. The bool argument decides the FillSchema step for this call
        /// only.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Several columns per row from a named table, with the select run inside the given
        /// transaction.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Several columns per row from a table with name and namespace.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Several columns per row from a table with name and namespace. The bool argument
        /// overrides input_WithDataTableLoadSchema.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }
        
        /// <summary>
        /// Several columns per row from a table with name and namespace, with the select run inside
        /// the given transaction.
        /// </summary>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                string[] _Columns = new string[_ColumnIndexes.Length];
                int _Index = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _Columns[_Index++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }
                List<string[]> _ReturnValue = new List<string[]>();
                if (_Distinct)
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(true, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow dr in new DataView(_DataTable).ToTable(false, _Columns).Rows)
                    {
                        _ReturnValue.Add(dr.ItemArray.Select(i => i.ToString()).ToArray());
                    }
                }

                return (_ReturnValue);
            }
        }

        /// <summary>
        /// Returns the loaded rows themselves and not copies. They stay attached to their table, so
        /// row.Table reaches it and changes to a row are tracked there.
        /// </summary>
        public List<DataRow> GetList(string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                // Select() with no filter returns all rows, sorted by primary key if FillSchema
                // set one, otherwise in load order. The rows still belong to the loaded table.
                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of the result, with the select run inside the given transaction.
        /// </summary>
        public List<DataRow> GetList(string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            DataTable _DataTable = new DataTable(foundation._Generic.GetGUID());

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }
        
        /// <summary>
        /// Rows of a table with a chosen name, reachable through each row's Table property.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of a named table. The bool argument decides the FillSchema step and so whether
        /// Select sorts by a primary key.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of a named table, with the select run inside the given transaction.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable = new DataTable(_DataTableName);

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of a table with name and namespace. Both can be read back through each row's Table
        /// property.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of a table with name and namespace. The bool argument decides the FillSchema step
        /// for this call only.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;

                _DataTable.BeginLoadData();
                if (_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        /// <summary>
        /// Rows of a table with name and namespace, with the select run inside the given
        /// transaction.
        /// </summary>
        public List<DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = foundation._Generic.GetGUID();
            }

            DataTable _DataTable;
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //Verbindung prüfen
            ConnectionCreate();

            using (MySqlDataAdapter _MySqlDataAdapter = new MySqlDataAdapter(_Query, return_MySqlConnection))
            {
                _MySqlDataAdapter.SelectCommand.CommandTimeout = input_QueryTimeout;
                _MySqlDataAdapter.ReturnProviderSpecificTypes = input_HasLargeDecimalValue;
                _MySqlDataAdapter.SelectCommand.Transaction = _MySqlTransaction;

                _DataTable.BeginLoadData();
                if (input_WithDataTableLoadSchema)
                {
                    _MySqlDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }
                _MySqlDataAdapter.Fill(_DataTable);
                _DataTable.EndLoadData();

                return new List<DataRow>(_DataTable.Select());
            }
        }

        #endregion
        #region "Ausführung"

        /// <summary>
        /// Returns nothing. Affected row counts and results are discarded.
        /// </summary>
        public void ExecuteQuery(string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            // ExecuteNonQuery needs an open connection, which the ConnectionCreate call above
            // makes sure of. A failing query throws here to the caller.
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// The transaction must have been started on return_MySqlConnection.
        /// </summary>
        public void ExecuteQuery(string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            // A null transaction runs the command outside any transaction.
            return_MySqlCommand.Transaction = _MySqlTransaction;
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// ReadAllText detects a byte order mark and otherwise reads UTF-8. A missing or unreadable
        /// file throws before the connection is touched.
        /// </summary>
        public void ExecuteSQLFile(string _SQLFile)
        {
            // Reads the whole file into one string and sends it as a single command, so every
            // statement in the file runs in one round trip on this connection.
            string _Query = File.ReadAllText(_SQLFile);
            if (input_QueryIsMSSQL)
            {
                // The conversion runs over the whole script, so brackets, "].[" and "getdate()"
                // inside comments or string literals of the file are changed as well.
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            // The whole file runs as one ExecuteNonQuery. When a later statement fails, the
            // statements before it have already run on the server unless a transaction is used.
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Same as the overload above, with the command in the given transaction, which has to
        /// belong to return_MySqlConnection.
        /// </summary>
        public void ExecuteSQLFile(string _SQLFile, MySqlTransaction _MySqlTransaction)
        {
            string _Query = File.ReadAllText(_SQLFile);
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            return_MySqlCommand.Transaction = _MySqlTransaction;
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Each pair is applied in list order before the MySQL conversion, so a later pair also
        /// sees the text produced by earlier ones. Index 0 is the text to find and index 1 is its
        /// replacement. A pair with fewer than two entries throws IndexOutOfRangeException, and an
        /// empty search text throws ArgumentException.
        /// </summary>
        public void ExecuteSQLFile(string _SQLFile, List<string[]> _Replaces)
        {
            string _Query = File.ReadAllText(_SQLFile);
            foreach (string[] _Replace in _Replaces)
            {
                // A null replacement text removes the found text. Matching is plain text and
                // case-sensitive, not a pattern.
                _Query = _Query.Replace(_Replace[0], _Replace[1]);
            }
            // The replacements come before the conversion, so a replacement can bring in bracketed
            // names or "getdate()" that the conversion then rewrites.
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// File with text replacements, run inside the given transaction on return_MySqlConnection.
        /// </summary>
        public void ExecuteSQLFile(string _SQLFile, MySqlTransaction _MySqlTransaction, List<string[]> _Replaces)
        {
            string _Query = File.ReadAllText(_SQLFile);
            foreach (string[] _Replace in _Replaces)
            {
                _Query = _Query.Replace(_Replace[0], _Replace[1]);
            }
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            //Verbindung prüfen
            ConnectionCreate();

            return_MySqlCommand = new MySqlCommand();
            return_MySqlCommand.CommandText = _Query;
            return_MySqlCommand.CommandTimeout = input_QueryTimeout;
            return_MySqlCommand.Connection = return_MySqlConnection;
            return_MySqlCommand.Transaction = _MySqlTransaction;
            return_MySqlCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Runs the query on a background thread and returns at once. Errors from the query are
        /// raised on that thread, not to the caller.
        /// </summary>
        public void ExecuteQueryMultiThread(string _Query)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            // Hands the query to the worker with its delegate, so another call on the same
            // instance can't replace it.
            clsThreading _ExecuteThread = new clsThreading();
            _ExecuteThread.input_WithInterval = false;
            _ExecuteThread.input_ThreadPriority = System.Threading.ThreadPriority.Normal;
            _ExecuteThread.input_ProcessorAffinityString = "ALL";
            _ExecuteThread.input_ThreadName = "ThreadQueryExecute";
            _ExecuteThread.StartThread(delegate { ExecuteQueryMultiThreadRun(_Query); });
        }

        /// <summary>
        /// Hands both the query and the transaction to the worker. The background command then runs
        /// on the connection that the transaction belongs to.
        /// </summary>
        public void ExecuteQueryMultiThread(string _Query, MySqlTransaction _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _Query = ReplaceInvalid(ReplaceSchema(_Query));
            }

            clsThreading _ExecuteThread = new clsThreading();
            _ExecuteThread.input_WithInterval = false;
            _ExecuteThread.input_ThreadPriority = System.Threading.ThreadPriority.Normal;
            _ExecuteThread.input_ProcessorAffinityString = "ALL";
            _ExecuteThread.input_ThreadName = "ThreadQueryExecute";
            // The MySqlTransaction argument binds to the ExecuteQueryMultiThreadRun overload that
            // takes object, the only overload with two parameters.
            _ExecuteThread.StartThread(delegate { ExecuteQueryMultiThreadRun(_Query, _MySqlTransaction); });
        }

        /// <summary>
        /// Runs on the thread started by ExecuteQueryMultiThread, on a connection and command of
        /// its own, so other calls on this instance don't share them.
        /// </summary>
        private void ExecuteQueryMultiThreadRun(string _QueryThreading)
        {
            if (input_QueryIsMSSQL)
            {
                _QueryThreading = ReplaceInvalid(ReplaceSchema(_QueryThreading));
            }

            // Set before the command starts, so callers can see that a background run was started.
            return_ExecuteIsRunning = true;

            // Builds the connection string from the input_ fields as they are when the worker
            // runs, which can differ from their values at the time of the ExecuteQueryMultiThread
            // call. The end of the using closes and disposes this connection.
            using (MySqlConnection _MySqlConnection = new MySqlConnection(GetConnectionString()))
            {
                _MySqlConnection.Open();
                MySqlCommand _MySqlCommand = new MySqlCommand();
                _MySqlCommand.CommandText = _QueryThreading;
                _MySqlCommand.CommandTimeout = input_QueryTimeout;
                _MySqlCommand.Connection = _MySqlConnection;
                _MySqlCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Runs in the transaction, on its connection, with a command of its own.
        /// </summary>
        private void ExecuteQueryMultiThreadRun(string _QueryThreading, object _MySqlTransaction)
        {
            if (input_QueryIsMSSQL)
            {
                _QueryThreading = ReplaceInvalid(ReplaceSchema(_QueryThreading));
            }

            return_ExecuteIsRunning = true;

            MySqlCommand _MySqlCommand = new MySqlCommand();
            _MySqlCommand.CommandText = _QueryThreading;
            _MySqlCommand.CommandTimeout = input_QueryTimeout;
            // The command uses the transaction's own connection, so no connection is opened here.
            // That connection must still be open when the worker runs.
            _MySqlCommand.Connection = ((MySqlTransaction)_MySqlTransaction).Connection;
            _MySqlCommand.Transaction = (MySqlTransaction)_MySqlTransaction;
            _MySqlCommand.ExecuteNonQuery();
        }

        #endregion
        #endregion
    }
}
