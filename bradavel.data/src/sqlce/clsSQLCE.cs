/*
 * Gives the rest of the program one object for a SQL Server Compact database file. It builds a
 * provider connection string from the public input_ fields, runs select text into tables, sets,
 * views and string lists, and writes table changes back through adapters whose commands a command
 * builder generates. Every query path calls ConnectionCreate first. When input_QueryIsMSSQL is
 * set, each path then passes its text through ReplaceDatabase and then ReplaceSchema, so
 * "[Shop].[dbo].[T]" reaches the provider as "[dbo_T]". The connection field, the command field
 * and the last-identity field are shared by all methods, and the execute methods leave a freshly
 * opened connection behind.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.Linq;
using System.Runtime.InteropServices;

namespace bradavel.data.sqlce
{
    /// <summary>
    /// Wraps one SQL Server Compact connection held in a public field; each query method opens it
    /// on demand, and the execute and single-row save methods close and reopen it once their
    /// command has run.
    /// </summary>
    public class clsSQLCE :
    IDisposable
    {
        #region "Libraries, Variables"

        /// <summary>
        /// Every method reads this one connection. After ConnectionClose it points at a disposed
        /// object until the next ConnectionCreate puts a new one here. Callers that use it directly
        /// should call ConnectionCreate first.
        /// </summary>
        public SqlCeConnection return_SqlCeConnection = null;
        /// <summary>
        /// Holds the command of the most recent execute or single-column save. Each of those
        /// methods disposes it at the end of its using block, so after the call the field refers to
        /// a disposed command.
        /// </summary>
        public SqlCeCommand return_SqlCeCommand = null;

        /// <summary>
        /// Written unchanged as the Data Source value of the connection string, for example
        /// "shop.sdf". A value containing a semicolon would split the key.
        /// </summary>
        public String input_Server = "";
        /// <summary>
        /// The constructors store this in bracketed form. Only ReplaceDatabase reads it, and it
        /// strips the brackets again before rebuilding "[Name].".
        /// </summary>
        public String input_Database = "";
        /// <summary>
        /// An empty string leaves the Password key out of the connection string altogether. Any
        /// other text is appended as "Password=" plus the text.
        /// </summary>
        public String input_Password = "";
        public int input_ConnectionTimeout = 60;
        /// <summary>
        /// Assigned to CommandTimeout on every select adapter and execute command that this class
        /// creates.
        /// </summary>
        public int input_QueryTimeout = 0;
        /// <summary>
        /// 0 leaves Max Buffer Size out of the string. Any other number is appended as written, so
        /// 4096 adds ";Max Buffer Size=4096".
        /// </summary>
        public int input_MaxBufferSize = 0;
        /// <summary>
        /// Both flags are appended through bool.ToString, so they appear in the connection string
        /// as "True" or "False".
        /// </summary>
        public bool input_PersistSecurityInfo = false;
        public bool input_EncryptDatabase = false;
        /// <summary>
        /// GetConnectionString reads the StringValue attribute of this enum member to get the File
        /// Mode text, so every member used here must carry that attribute.
        /// </summary>
        public bradavel.data.enums.clsEnums.FileMode input_FileMode = bradavel.data.enums.clsEnums.FileMode.SharedRead;
        /// <summary>
        /// Read only by the overloads that take no explicit schema flag. When it is true, they call
        /// FillSchema before Fill.
        /// </summary>
        public bool input_WithDataTableLoadSchema = false;
        /// <summary>
        /// Defaults to true. While it is set, every query, save and script text is rewritten, first
        /// by ReplaceDatabase and then by ReplaceSchema, before the provider sees it.
        /// </summary>
        public bool input_QueryIsMSSQL = true;

        public bool return_ExecuteIsRunning = false;
        /// <summary>
        /// The RowUpdated handler overwrites this after each row an adapter sends in the save
        /// overloads that attach it. The value stays at 0 until such a save runs.
        /// </summary>
        public int return_LastInsertedIdentity = 0;

        /// <summary>
        /// Passed to CloseHandle and then reset to IntPtr.Zero by Dispose(bool).
        /// </summary>
        IntPtr private_IntPtrHandle;
        /// <summary>
        /// Released only when Dispose(bool) runs with disposing true.
        /// </summary>
        System.ComponentModel.Component private_Component = new System.ComponentModel.Component();

        /// <summary>
        /// ConnectionClose sets this after disposing the connection, and ConnectionCreate clears
        /// it. While it is true, ConnectionCreate builds a new connection object instead of reusing
        /// the disposed one.
        /// </summary>
        private bool private_SqlCeConnectionDisposed = false;
        private bool private_Disposed = false;

        // Closes a handle (disposes)
        [DllImport("Kernel32", EntryPoint = "CloseHandle")]
        private static extern bool CloseHandle(IntPtr handle);
        #endregion



        #region "Constructors"

        /// <summary>
        /// Opens nothing. Set input_Server and any other inputs before the first query. Every query
        /// method calls ConnectionCreate itself, so an explicit call is optional.
        /// </summary>
        public clsSQLCE() { }

        public clsSQLCE(String _Server, String _Database)
        {
            // Any brackets are stripped and then one pair is added, so "Shop", "[Shop]" and
            // "[[Shop]]" are all stored as "[Shop]". ReplaceDatabase relies on this form.
            this.input_Database = "["+_Database.Replace("[", "").Replace("]", "")+"]";
            // The constructor opens the connection immediately. A missing file or a refused open
            // therefore throws from new rather than from the first query.
            this.input_Server = _Server;
            this.ConnectionCreate();
        }

        /// <summary>
        /// Works like the two-argument constructor, but the password makes GetConnectionString add
        /// a Password key. A null _Database throws at the first Replace call.
        /// </summary>
        public clsSQLCE(String _Server, String _Database, String _Password)
        {
            this.input_Database = "[" + _Database.Replace("[", "").Replace("]", "") + "]";
            this.input_Server = _Server;
            this.input_Password = _Password;
            this.ConnectionCreate();
        }

        #endregion



        #region "Dispose"

        /// <summary>
        /// Releases component and handle through Dispose(true), then closes the connection. The
        /// connection object itself is not disposed here.
        /// </summary>
        public void Dispose()
        {
            // Dispose(true) runs first, so the component and the handle are released before the
            // connection is closed.
            this.Dispose(true);

            GC.SuppressFinalize(this);

            // Close leaves the connection object undisposed and leaves the disposed flag unset. A
            // later ConnectionCreate on this instance therefore reopens this same object with a
            // freshly built string.
            if (this.return_SqlCeConnection != null) this.return_SqlCeConnection.Close();
        }
        /// <summary>
        /// Overridable cleanup. When disposing is false, the managed component is left alone and
        /// only the handle is closed.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            // The flag makes a second Dispose call do nothing.
            if (!this.private_Disposed)
            {
                if (disposing)
                {
                    private_Component.Dispose();
                }
                
                // Runs on both paths. The field is zeroed afterwards, and the private_Disposed
                // flag stops any repeat call.
                CloseHandle(this.private_IntPtrHandle);
                this.private_IntPtrHandle = IntPtr.Zero;

                this.private_Disposed = true;
            }
        }

        #endregion



        #region "ConnectionCreate"

        /// <summary>
        /// Concatenates the input_ fields into keys in a fixed order: Data Source, Password, Max
        /// Buffer Size, Encrypt Database, File Mode, Persist Security Info. With an empty password
        /// and buffer size 0, the result is "Data Source=shop.sdf;Encrypt Database=False;File
        /// Mode=" followed by the attribute text and ";Persist Security Info=False;".
        /// </summary>
        private String GetConnectionString()
        {
            // Reads the StringValue attribute on the chosen enum member to get the provider's file
            // mode text. A member without that attribute makes the [0] index throw.
            String FileMode = ((bradavel.data.enums.clsEnums.StringValue)this.input_FileMode.GetType().GetField(this.input_FileMode.ToString()).GetCustomAttributes(typeof(bradavel.data.enums.clsEnums.StringValue), false)[0]).Value;

            // An empty password leaves the Password key out of the string. A buffer size of 0
            // leaves Max Buffer Size out, so the provider default applies.
            if ((this.input_Password == ""))
            {
                // Both password branches test the buffer size in the same way. The four returned
                // strings differ only in whether the two optional keys are present.
                if ((this.input_MaxBufferSize == 0))
                {
                    return ("Data Source=" + this.input_Server + ";Encrypt Database=" + this.input_EncryptDatabase.ToString() + ";File Mode=" + FileMode + ";Persist Security Info=" + this.input_PersistSecurityInfo.ToString() + ";");
                }
                else
                {
                    return ("Data Source=" + this.input_Server + ";Max Buffer Size=" + this.input_MaxBufferSize.ToString() + ";Encrypt Database=" + this.input_EncryptDatabase.ToString() + ";File Mode=" + FileMode + ";Persist Security Info=" + this.input_PersistSecurityInfo.ToString() + ";");
                }
            }
            else
            {
                if ((this.input_MaxBufferSize == 0))
                {
                    return ("Data Source=" + this.input_Server + ";Password=" + this.input_Password + ";Encrypt Database=" + this.input_EncryptDatabase.ToString() + ";File Mode=" + FileMode + ";Persist Security Info=" + this.input_PersistSecurityInfo.ToString() + ";");
                }
                else
                {
                    return ("Data Source=" + this.input_Server + ";Password=" + this.input_Password + ";Max Buffer Size=" + this.input_MaxBufferSize.ToString() + ";Encrypt Database=" + this.input_EncryptDatabase.ToString() + ";File Mode=" + FileMode + ";Persist Security Info=" + this.input_PersistSecurityInfo.ToString() + ";");
                }
            }
        }

        /// <summary>
        /// The lock on this instance makes threads that share the object take turns creating,
        /// opening and closing the connection. Trace after ConnectionClose: the flag is true, so a
        /// new object is built, the string is assigned and Open runs. On a second call with nothing
        /// closed, the state is Open and nothing happens.
        /// </summary>
        public void ConnectionCreate()
        {
            lock (this)
            {
                // A new connection object is needed after ConnectionClose, because that method
                // disposes the old one and only sets the flag.
                if ((this.return_SqlCeConnection == null) || this.private_SqlCeConnectionDisposed == true)
                    this.return_SqlCeConnection = new SqlCeConnection();

                // The connection string can only be assigned while closed, so an open connection
                // is reused as it is. Later changes to the input_ fields take effect only after
                // the next close.
                if (this.return_SqlCeConnection.State == ConnectionState.Broken || this.return_SqlCeConnection.State == ConnectionState.Closed)
                {
                    this.return_SqlCeConnection.ConnectionString = GetConnectionString();
                    // If Open throws, for example because the file is missing or the password is
                    // wrong, the exception leaves the method before the flag below is cleared.
                    this.return_SqlCeConnection.Open();
                }
            }

            // Cleared so the next call reuses this object rather than replacing it.
            this.private_SqlCeConnectionDisposed = false;
        }

        /// <summary>
        /// Closes and disposes the connection, and marks it so that ConnectionCreate replaces it.
        /// The field keeps pointing at the disposed object until then.
        /// </summary>
        public void ConnectionClose()
        {
            lock (this)
            {
                if (this.return_SqlCeConnection != null)
                {
                    if (this.return_SqlCeConnection.State != ConnectionState.Broken || this.return_SqlCeConnection.State != ConnectionState.Closed)
                    {
                        this.return_SqlCeConnection.Close();
                        // Because the object is disposed and not just closed, ConnectionCreate
                        // cannot reopen it and has to build a new one.
                        this.return_SqlCeConnection.Dispose();

                        this.private_SqlCeConnectionDisposed = true;
                    }
                }
            }
        }

        /// <summary>
        /// Removes only the bracketed form "[Name]." of this database's name. Unbracketed "Name."
        /// prefixes stay in the query. With input_Database "[Shop]", "[Shop].[dbo].[T]" becomes
        /// "[dbo].[T]".
        /// </summary>
        public String ReplaceDatabase(String _Query)
        {
            // String.Replace compares ordinally and case-sensitively and removes every occurrence.
            // With input_Database "[Shop]", "[shop].[dbo].[T]" is left unchanged, while both
            // prefixes in "[Shop].[dbo].[A] JOIN [Shop].[dbo].[B]" are removed.
            return _Query.Replace("[" + this.input_Database.Replace("[", "").Replace("]", "") + "].", "");
        }

        /// <summary>
        /// Splits on "].[" and prefixes every piece after the first with "_", so "[dbo].[Users]" becomes
        /// "[dbo_Users]". A three-part name "[Shop].[dbo].[T]" would become "[Shop_dbo_T]", which is
        /// why callers strip the database part first.
        /// </summary>
        public String ReplaceSchema(String _Query)
        {
            // Every "].[" in the text is merged, column references included, so "[T].[Name]"
            // becomes "[T_Name]". A text without the separator, or an empty text, comes back
            // unchanged.
            String _Result = "";
            int _QueryCount = 1;

            // Trace for "SELECT * FROM [dbo].[Users] JOIN [dbo].[Orders]": the pieces are "SELECT
            // * FROM [dbo", "Users] JOIN [dbo" and "Orders]". Joined with "_", they give "SELECT *
            // FROM [dbo_Users] JOIN [dbo_Orders]".
            foreach (String _Retrun in _Query.Split(new string[] { "].[" }, StringSplitOptions.None))
            {
                // The first piece holds the text before the first separator, so it is kept without
                // a prefix. Every later piece began right after a removed "].[".
                if (_QueryCount > 1)
                {
                    _Result += "_" + _Retrun;
                }
                else
                {
                    _Result += _Retrun;
                }

                _QueryCount += 1;
            }

            return _Result;
        }

        #endregion 



        #region "SELECTs"

        /// <summary>
        /// Runs the whole query and reads a single cell. Row and column indexes must be inside the
        /// result or the indexer throws. A DBNull cell and an empty result both throw.
        /// </summary>
        public Object GetValue(String _Query, int _RowIndex, int _ColumnIndex)
        {
            // The cell is read from a full GetDataTable call, so the connection, the name rewrite
            // and the schema setting all apply, and the whole result is loaded even though one
            // cell is read.
            DataTable _DataTable = GetDataTable(_Query);

            if (_DataTable != null)
            {
                if (_DataTable.Rows.Count != 0 && _DataTable.Columns.Count != 0)
                {
                    // Rows[_RowIndex] and the column indexer both throw when an index lies outside
                    // the result. A negative index throws the same way.
                    if (Convert.IsDBNull(_DataTable.Rows[_RowIndex][_ColumnIndex]))
                    {
                        throw new Exception("Attribute is null");
                    }
                    else
                    {
                        // Text that parses as a number comes back numeric. Plain values such as
                        // "12" or "3.5" pass decimal.TryParse and come back as decimal. "1.5E+20"
                        // passes double but not decimal under default number styles, so it comes
                        // back as double. Parsing follows the current culture.
                        double _ResultDouble;
                        if (double.TryParse(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString(), out _ResultDouble))
                        {
                            decimal _ResultDecimal;
                            if (decimal.TryParse(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString(), out _ResultDecimal))
                            {
                                // Convert.ToDecimal parses the same text again under the current
                                // culture, so "3.5" comes back as 3.5m and "12" as 12m.
                                return Convert.ToDecimal(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString());
                            }
                            else
                            {
                                int _ResultInteger;
                                if (int.TryParse(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString(), out _ResultInteger))
                                {
                                    return Convert.ToInt32(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString());
                                }
                                return Convert.ToDouble(_DataTable.Rows[_RowIndex][_ColumnIndex].ToString());
                            }
                        }
                        else
                        {
                            // Anything that does not parse as a number is returned as its ToString
                            // text, dates included.
                            return _DataTable.Rows[_RowIndex][_ColumnIndex].ToString();
                        }
                    }
                }
                else
                {
                    throw new Exception("DataTable has now rows and columns");
                }
            }
            else
            {
                throw new Exception("DataTable is null");
            }
        }

        #endregion



        #region "SAVEs"

        /// <summary>
        /// The caller supplies the adapter with its select command. Only the update command is
        /// built here, and the RowUpdated handler is detached on success and on error, so repeated
        /// calls do not stack handlers.
        /// </summary>
        public void SaveData(ref DataTable _DataTable, ref SqlCeDataAdapter _SqlCeDataAdapter)
        {
            // The adapter's select command should read a single table with a primary key, because
            // the command builder derives the UPDATE statement from it. The ref parameters are
            // never reassigned here.
            try
            {
                //Set events
                _SqlCeDataAdapter.RowUpdated += new SqlCeRowUpdatedEventHandler(_SqlCeDataAdapter_RowUpdated);

                //Variables
                SqlCeCommandBuilder _SqlCeCommandBuilder = new SqlCeCommandBuilder(_SqlCeDataAdapter);
                // OverwriteChanges makes the builder match rows by primary key only. The select
                // must therefore return the key column, or GetUpdateCommand throws.
                _SqlCeCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

                //Update-Command
                _SqlCeDataAdapter.UpdateCommand = _SqlCeCommandBuilder.GetUpdateCommand();

                //QUERY
                _SqlCeDataAdapter.Update(_DataTable);
                // AcceptChanges marks every row as Unchanged, so calling the method again with the
                // same table sends nothing.
                _DataTable.AcceptChanges();

                //Reset events
                _SqlCeDataAdapter.RowUpdated -= new SqlCeRowUpdatedEventHandler(_SqlCeDataAdapter_RowUpdated);
            }
            catch (Exception _Exception)
            {
                // Detached before rethrowing so a failed save leaves the adapter without this
                // class's handler.
                _SqlCeDataAdapter.RowUpdated -= new SqlCeRowUpdatedEventHandler(_SqlCeDataAdapter_RowUpdated);

                // The new exception carries the original message and the original's inner
                // exception, but not the original exception object itself. Callers therefore see a
                // plain Exception with the original type dropped.
                throw new Exception(_Exception.Message, _Exception.InnerException);
            }
        }

        /// <summary>
        /// Builds the adapter from the query and sets update and delete commands. Changes are
        /// accepted only if Update returns without throwing.
        /// </summary>
        public void SaveData(ref DataTable _DataTable, String _Query)
        {
            // The adapter is built on the shared connection after the rewrite. A query naming
            // "[dbo].[T]" therefore reads "[dbo_T]".
            if (this.input_QueryIsMSSQL)
            {
                // The order matters: the database prefix has to go before ReplaceSchema runs, or
                // the three-part name is merged into a single wrong identifier.
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Variables
            SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection);

            //Set events
            _SqlCeDataAdapter.RowUpdated += new SqlCeRowUpdatedEventHandler(_SqlCeDataAdapter_RowUpdated);

            //Variables
            SqlCeCommandBuilder _SqlCeCommandBuilder = new SqlCeCommandBuilder(_SqlCeDataAdapter);
            // With OverwriteChanges, the generated WHERE clauses use only the primary key. The
            // last write wins regardless of what other sessions changed.
            _SqlCeCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            //Commands
            _SqlCeDataAdapter.UpdateCommand = _SqlCeCommandBuilder.GetUpdateCommand();
            // The delete command is built as well, so rows marked Deleted in the table are removed
            // from the database by the same Update call.
            _SqlCeDataAdapter.DeleteCommand = _SqlCeCommandBuilder.GetDeleteCommand();

            //QUERY
            _SqlCeDataAdapter.Update(_DataTable);
            _DataTable.AcceptChanges();
        }

        /// <summary>
        /// Used by the DataSet save. It sets insert, update and delete commands so new, changed and
        /// removed rows are all written.
        /// </summary>
        public void SaveData(object _DataTable, String _Query)
        {
            // The object is cast to DataTable only at Update. Any other type passes the rewrite
            // and the command building first and then throws InvalidCastException.
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Variables
            SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection);

            //Set events
            _SqlCeDataAdapter.RowUpdated += new SqlCeRowUpdatedEventHandler(_SqlCeDataAdapter_RowUpdated);

            //Variables
            SqlCeCommandBuilder _SqlCeCommandBuilder = new SqlCeCommandBuilder(_SqlCeDataAdapter);
            _SqlCeCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;

            //Commands
            _SqlCeDataAdapter.InsertCommand = _SqlCeCommandBuilder.GetInsertCommand();
            _SqlCeDataAdapter.UpdateCommand = _SqlCeCommandBuilder.GetUpdateCommand();
            _SqlCeDataAdapter.DeleteCommand = _SqlCeCommandBuilder.GetDeleteCommand();

            //QUERY
            _SqlCeDataAdapter.Update((DataTable)_DataTable);
            ((DataTable)_DataTable).AcceptChanges();
        }

        /// <summary>
        /// Saves every table of the set against tables of the same schema and name. An empty table
        /// namespace means dbo.
        /// </summary>
        public void SaveData(ref DataSet _DataSet)
        {
            // The three checks run before anything is written, so a null set, an empty set or a
            // set without a name leaves the database untouched.
            if ((_DataSet == null))
                throw new Exception("DataSet is null !");

            if (_DataSet.Tables.Count == 0)
                throw new Exception("DataSet has no tables !");

            // A name is required even though the queries built below carry only schema and table.
            if (_DataSet.DataSetName == "")
                throw new Exception("DataSet Name is missing ! - DataSet Name equals Database");

            string _Database = "["+_DataSet.DataSetName.Replace("[", "").Replace("]", "")+"]";

            // Tables are tracked by TableName only. Two tables with the same name in different
            // namespaces therefore count as one in the second loop.
            List<string> _TablesReady = new List<string>();

            //Save DataRelation objects
            foreach (DataRelation dr in _DataSet.Relations)
            {
                String _PT_Schema = "";
                String _PT_TableName = "";
                String _CT_Schema = "";
                String _CT_TableName = "";

                // With input_QueryIsMSSQL set, "[dbo].[T]" built here is later rewritten by
                // ReplaceSchema to "[dbo_T]".
                if (dr.ParentTable.Namespace != "")
                {
                    _PT_Schema = "[" + dr.ParentTable.Namespace.Replace("[", "").Replace("]", "") + "]";
                }
                else
                {
                    _PT_Schema = "[dbo]";
                }
                _PT_TableName = "[" + dr.ParentTable.TableName.Replace("[", "").Replace("]", "") + "]";


                // Deleted child rows are sent before the parent's changes so the database key
                // between them is still satisfied.
                this.SaveDeletedRows(dr.ChildTable);

                if (_PT_Schema != "" && _PT_TableName != "")
                {
                    this.SaveData(dr.ParentTable, "SELECT * FROM " + _PT_Schema + "." + _PT_TableName);
                }

                // This list is consulted only by the second loop. A table in several relations is
                // passed again, but the previous save already accepted its changes, so nothing
                // more is sent.
                _TablesReady.Add(dr.ParentTable.TableName);


                //ChildTable
                if (dr.ChildTable.Namespace != "")
                {
                    _CT_Schema = "[" + dr.ChildTable.Namespace.Replace("[", "").Replace("]", "") + "]";
                }
                else
                {
                    _CT_Schema = "[dbo]";
                }
                _CT_TableName = "[" + dr.ChildTable.TableName.Replace("[", "").Replace("]", "") + "]";


                // The child is saved after its parent, so new parent rows already exist when child
                // inserts that refer to them are sent.
                this.SaveData(dr.ChildTable, "SELECT * FROM " + _CT_Schema + "." + _CT_TableName);


                _TablesReady.Add(dr.ChildTable.TableName);
            }

            //Save all other DataTable objects
            foreach (DataTable _DataTable in _DataSet.Tables)
            {
                // Tables that take part in no relation are saved here, in the order of the set's
                // Tables collection.
                if (!_TablesReady.Contains(_DataTable.TableName))
                {
                    String _Schema = "";
                    String _TableName = "";

                    if (_DataTable.Namespace != "")
                    {
                        _Schema = "[" + _DataTable.Namespace.Replace("[", "").Replace("]", "") + "]";
                    }
                    else
                    {
                        _Schema = "[dbo]";
                    }
                    _TableName = "[" + _DataTable.TableName.Replace("[", "").Replace("]", "") + "]";


                    if (_Schema != "" && _TableName != "")
                    {
                        this.SaveData(_DataTable, "SELECT * FROM " + _Schema + "." + _TableName);
                    }

                    _TablesReady.Add(_DataTable.TableName);
                }
            }

            //Accept changes
            foreach (DataTable _DataTable in _DataSet.Tables)
            {
                _DataTable.AcceptChanges();
            }
            _DataSet.AcceptChanges();
        }

        /// <summary>
        /// Updates one column of the row whose [ID] equals _ID, in schema.table. Brackets are
        /// stripped from each name before wrapping, and the value travels as a parameter. _Database
        /// is checked for empty only.
        /// </summary>
        public void SaveData(int _ID, object _Value, string _Column, string _Database, string _Schema, string _Table)
        {
            // Each name is checked only for the empty string. A null name passes these checks and
            // then throws NullReferenceException at its Replace call further down.
            if (_Database == "")
            {
                throw new Exception("Database is missing !");
            }

            if (_Schema == "")
            {
                throw new Exception("Schema is missing !");
            }

            if (_Table == "")
            {
                throw new Exception("Table is missing !");
            }

            if (_Column == "")
            {
                throw new Exception("Column is missing !");
            }

            String _Query = "";
            decimal _Result;
            object _Parameter;

            // Trace with _Schema "dbo", _Table "Users", _Column "Code", _ID 7: the text becomes "
            // UPDATE [dbo].[Users] SET [Code] = @Value WHERE [ID] = 7 ". With input_QueryIsMSSQL
            // set, the rewrite turns it into " UPDATE [dbo_Users] SET [Code] = @Value WHERE [ID] =
            // 7 ".
            _Query = " UPDATE [" + _Schema.Replace("[", "").Replace("]", "") + "].[" + _Table.Replace("[", "").Replace("]", "") + "] ";

            // A value that is not text and whose text parses as decimal is sent as a decimal, so 5
            // writes the number 5. Text, such as "007", and anything else is sent as its text. A
            // null _Value throws at ToString.
            if (!(_Value is string) && decimal.TryParse(_Value.ToString(), out _Result))
            {
                _Query += "SET [" + _Column.Replace("[", "").Replace("]", "") + "] = @Value ";
                _Parameter = _Result;
            }
            else
            {
                _Query += "SET [" + _Column.Replace("[", "").Replace("]", "") + "] = @Value ";
                // A bool true gives "True" and fails decimal parsing, so it is sent as that text.
                // A DateTime is sent as its ToString text in the current culture.
                _Parameter = _Value.ToString();
            }

            // The key column is always named ID. Zero rows match when the ID is absent, and no
            // error is raised.
            _Query += "WHERE [ID] = " + _ID.ToString() + " ";

            // The connection is opened or reused before the command is built, so the command binds
            // to the object that is current at this point.
            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            using (this.return_SqlCeCommand = new SqlCeCommand())
            {
                this.return_SqlCeCommand.CommandText = _Query;
                this.return_SqlCeCommand.CommandTimeout = this.input_QueryTimeout;
                this.return_SqlCeCommand.Connection = this.return_SqlCeConnection;
                // AddWithValue takes the parameter type from the value's runtime type. A decimal
                // goes out as a numeric parameter and any text as a string parameter.
                this.return_SqlCeCommand.Parameters.AddWithValue("@Value", _Parameter);

                // If ExecuteNonQuery throws, the using block still disposes the command, but the
                // close and reopen below are skipped and the connection stays as it was.
                this.return_SqlCeCommand.ExecuteNonQuery();
            }

            // The connection is closed and reopened after the write, the same as the execute
            // methods.
            this.ConnectionClose();
            this.ConnectionCreate();
        }

        /// <summary>
        /// Sends only the deleted rows of one table, through a delete command that the builder
        /// derives from "SELECT * FROM" on that table. No RowUpdated handler is attached here, so
        /// return_LastInsertedIdentity is left unchanged.
        /// </summary>
        private void SaveDeletedRows(DataTable _DataTable)
        {
            // Select with DataViewRowState.Deleted returns only rows marked Deleted. If there are
            // none, the method returns before any adapter is built.
            DataRow[] _DeletedRows = _DataTable.Select(null, null, DataViewRowState.Deleted);
            if (_DeletedRows.Length == 0) return;

            // The schema and name rule matches SaveData(ref DataSet): an empty Namespace maps to
            // "[dbo]", and brackets in the names are stripped and added back once.
            String _Schema = (_DataTable.Namespace != "") ? "[" + _DataTable.Namespace.Replace("[", "").Replace("]", "") + "]" : "[dbo]";
            String _Query = "SELECT * FROM " + _Schema + ".[" + _DataTable.TableName.Replace("[", "").Replace("]", "") + "]";

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection);
            SqlCeCommandBuilder _SqlCeCommandBuilder = new SqlCeCommandBuilder(_SqlCeDataAdapter);
            _SqlCeCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges;
            _SqlCeDataAdapter.DeleteCommand = _SqlCeCommandBuilder.GetDeleteCommand();
            // Update accepts each row it sends successfully, which removes the deleted rows from
            // the table. The later SaveData call on the same table therefore does not send them a
            // second time.
            _SqlCeDataAdapter.Update(_DeletedRows);
        }

        void _SqlCeDataAdapter_RowUpdated(object sender, SqlCeRowUpdatedEventArgs e)
        {
            // This runs after every row the adapter sends, updates and deletes included, on the
            // adapter's own connection, so the field holds the identity of the session's last
            // insert. ISNULL turns "no identity yet" into 0.
            SqlCeCommand _SqlCeCommand = new SqlCeCommand("SELECT ISNULL(@@IDENTITY, 0)", e.Command.Connection);
            // The scalar passes through its text into Int32. "12" becomes 12, and a value beyond
            // the int range throws OverflowException, which surfaces from the adapter's Update
            // call.
            this.return_LastInsertedIdentity = Convert.ToInt32(_SqlCeCommand.ExecuteScalar().ToString());
        }

        #endregion



        #region "GETs"

        /// <summary>
        /// GetDataTable(String _Query)
        /// 
        /// Do not use this as Proc/Function !!
        /// </summary>
        /// <param name="_Query"></param>
        /// <returns></returns>
        public DataTable GetDataTable(String _Query)
        {
            // A new GUID names each table, so tables from separate calls never share a name.
            DataTable _DataTable = new DataTable(bradavel.foundation._Generic.GetGUID());

            // Opens or reuses the shared connection before the adapter is built. Because the
            // connection is already open, Fill leaves it open after it finishes.
            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            // The rewrite has already run, so the adapter's select text is the rewritten one. The
            // adapter is disposed when the method returns, but the table it filled is not.
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                // BeginLoadData suspends notifications and constraint checks during the fill.
                // EndLoadData re-checks them and throws if the rows break a constraint.
                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    // FillSchema adds the source key and column rules first. Fill then merges rows
                    // with equal keys, and a table made this way suits the SaveData overloads.
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                // Fill appends rows to the table named by a GUID. When FillSchema ran first and
                // set a key, rows with equal keys are merged instead of added.
                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                return _DataTable;
            }
        }

        /// <summary>
        /// The same as GetDataTable(String) with a caller-chosen table name. An empty or null name
        /// falls back to a GUID.
        /// </summary>
        public DataTable GetDataTable(String _Query, String _DataTableName)
        {
            // Both null and "" are replaced by a GUID, so the table always has a non-empty name.
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    // The schema flag is input_WithDataTableLoadSchema here, while the name is the
                    // caller's, unlike the overload with a bool argument.
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                return _DataTable;
            }
        }

        /// <summary>
        /// The schema load here follows the argument instead of input_WithDataTableLoadSchema.
        /// </summary>
        public DataTable GetDataTable(String _Query, String _DataTableName, bool _WithDataTableLoadSchema)
        {
            // Identical to the two-string overload except that the _WithDataTableLoadSchema
            // argument decides whether FillSchema runs.
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                return _DataTable;
            }
        }

        /// <summary>
        /// A non-empty schema becomes the table's Namespace, which SaveData(ref DataSet) reads back
        /// as the database schema.
        /// </summary>
        public DataTable GetDataTable(String _Query, String _DataTableName, String _DataTableSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            // For example, "sales" becomes the table's Namespace, which SaveData(ref DataSet)
            // later turns into the schema "[sales]". A null or empty schema leaves the Namespace
            // empty, which maps to "[dbo]".
            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                return _DataTable;
            }
        }

        /// <summary>
        /// Combines a caller-chosen name, an optional Namespace and an explicit schema flag. The
        /// input_WithDataTableLoadSchema field is not consulted.
        /// </summary>
        public DataTable GetDataTable(String _Query, String _DataTableName, String _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                return _DataTable;
            }
        }

        /// <summary>
        /// Returns a view over a copy, so later edits through the view do not touch the table that
        /// was filled.
        /// </summary>
        public DataView GetDataViewCopy(String _Query)
        {
            DataTable _DataTable = this.GetDataTable(_Query);
            // Copy duplicates the structure, the rows and their row states into a new table with
            // the same name, and the view is built over that copy.
            return new DataView(_DataTable.Copy());
        }

        public DataView GetDataViewCopy(String _Query, String _DataTableName)
        {
            DataTable _DataTable = this.GetDataTable(_Query, _DataTableName);
            return new DataView(_DataTable.Copy());
        }

        public DataView GetDataViewCopy(String _Query, String _DataTableName, String _DataTableSchema)
        {
            DataTable _DataTable = this.GetDataTable(_Query, _DataTableName, _DataTableSchema);
            return new DataView(_DataTable.Copy());
        }

        /// <summary>
        /// The view shares the filled table, so edits through it reach that table's rows.
        /// </summary>
        public DataView GetDataView(String _Query)
        {
            DataTable _DataTable = this.GetDataTable(_Query);
            // The table has no other reference once the method returns, so it can be reached only
            // through the view's Table property.
            return new DataView(_DataTable);
        }

        public DataView GetDataView(String _Query, String _DataTableName)
        {
            DataTable _DataTable =this.GetDataTable(_Query,_DataTableName);
            return new DataView(_DataTable);
        }

        public DataView GetDataView(String _Query, String _DataTableName, String _DataTableSchema)
        {
            DataTable _DataTable = this.GetDataTable(_Query, _DataTableName, _DataTableSchema);
            return new DataView(_DataTable);
        }

        /// <summary>
        /// GetDataSet(String _Query)
        /// 
        /// DO not use this as Proc/Function !!
        /// </summary>
        /// <param name="_Query"></param>
        /// <returns></returns>
        public DataSet GetDataSet(String _Query)
        {
            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Variables
            DataSet _DataSet = new DataSet();

            // The adapter fills a new DataSet on the shared, already open connection after the
            // rewrite, and the set keeps an empty name.
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                // Constraints are off during the fill and switched back on afterwards. Switching
                // them on throws ConstraintException if the loaded rows violate them.
                _DataSet.EnforceConstraints = false;
                // EnforceConstraints is set to false before the fill, so constraints from the
                // result are not checked row by row while it is loaded.
                _DataSet.BeginInit();

                // The first result table is named by a GUID. When the text returns further
                // results, Fill adds tables named with the same GUID plus "1", "2" and so on.
                _SqlCeDataAdapter.Fill(_DataSet, bradavel.foundation._Generic.GetGUID());

                _DataSet.EndInit();
                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// The same as the one-argument overload, except that the set is named _DataSetName.
        /// SaveData(ref DataSet) requires that name to be non-empty.
        /// </summary>
        public DataSet GetDataSet(String _Query, String _DataSetName)
        {
            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Variables
            DataSet _DataSet = new DataSet(_DataSetName);

            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();

                _SqlCeDataAdapter.Fill(_DataSet, bradavel.foundation._Generic.GetGUID());

                _DataSet.EndInit();
                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        /// <summary>
        /// An empty or null table name falls back to a GUID. The set name is used as given.
        /// </summary>
        public DataSet GetDataSet(String _Query, String _DataSetName, String _DataSetTableName)
        {
            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //DataTableName
            if (_DataSetTableName == "" || _DataSetTableName == null)
                _DataSetTableName = bradavel.foundation._Generic.GetGUID();

            //Variables
            DataSet _DataSet = new DataSet(_DataSetName);

            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataSet.EnforceConstraints = false;
                _DataSet.BeginInit();

                // Here the caller's name becomes the name of the first result table. Further
                // result tables take that name followed by "1", "2".
                _SqlCeDataAdapter.Fill(_DataSet, _DataSetTableName);

                _DataSet.EndInit();
                _DataSet.EnforceConstraints = true;

                return _DataSet;
            }
        }

        #region "GetLists"

        /// <summary>
        /// GetList(int _ColumnIndex, bool _Distinct, String _Query)
        /// 
        /// Column Index must be less than max columns
        /// 
        /// _Distinct means SELECT DISTINCT - Query (For different only)
        /// 
        /// Do not use this as Proc/Function !!
        /// </summary>
        /// <param name="_ColumnIndex"></param>
        /// <param name="_Query"></param>
        /// <returns></returns>
        public List<String> GetList(int _ColumnIndex, bool _Distinct, String _Query)
        {
            // The result is loaded into a GUID-named table exactly as in GetDataTable. Only one
            // column is then read out as text.
            DataTable _DataTable = new DataTable(bradavel.foundation._Generic.GetGUID());

            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                // The index is looked up on the loaded table, so an index outside the result's
                // columns throws after the query has already run.
                String _ColumnName = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<String> _Return = new List<String>();

                if (_Distinct)
                {
                    // ToTable(true, ...) removes duplicate values before they are turned into
                    // text, so distinct values are compared by their stored values.
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, new String[] { _ColumnName }).Rows)
                    {
                        // Each distinct value becomes one string, in the order it first appears,
                        // and a DBNull cell becomes "". Values 1, 1, 2 give "1" and "2".
                        _Return.Add(_DataRow[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        // One string per row, in fill order, with duplicates kept. Values 1, 1, 2
                        // give "1", "1" and "2".
                        _Return.Add(_DataRow[_ColumnName].ToString());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// Works like GetList(int, bool, String), but the table gets the caller's name, or a GUID
        /// when the name is null or empty.
        /// </summary>
        public List<String> GetList(int _ColumnIndex, bool _Distinct, String _Query, String _DataTableName)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String _ColumnName = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<String> _Return = new List<String>();

                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, new String[] { _ColumnName }).Rows)
                    {
                        _Return.Add(_DataRow[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        _Return.Add(_DataRow[_ColumnName].ToString());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// The schema load follows the _WithDataTableLoadSchema argument instead of
        /// input_WithDataTableLoadSchema.
        /// </summary>
        public List<String> GetList(int _ColumnIndex, bool _Distinct, String _Query, String _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String _ColumnName = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<String> _Return = new List<String>();

                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, new String[] { _ColumnName }).Rows)
                    {
                        _Return.Add(_DataRow[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        _Return.Add(_DataRow[_ColumnName].ToString());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// A non-empty schema sets the table's Namespace. The schema load still follows
        /// input_WithDataTableLoadSchema.
        /// </summary>
        public List<String> GetList(int _ColumnIndex, bool _Distinct, String _Query, String _DataTableName, String _DataTableSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String _ColumnName = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<String> _Return = new List<String>();

                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, new String[] { _ColumnName }).Rows)
                    {
                        _Return.Add(_DataRow[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        _Return.Add(_DataRow[_ColumnName].ToString());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// Both the schema and the schema-load choice come from the arguments. The string list is
        /// built the same way as in the other single-column overloads.
        /// </summary>
        public List<String> GetList(int _ColumnIndex, bool _Distinct, String _Query, String _DataTableName, String _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String _ColumnName = _DataTable.Columns[_ColumnIndex].ColumnName;
                List<String> _Return = new List<String>();

                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, new String[] { _ColumnName }).Rows)
                    {
                        _Return.Add(_DataRow[0].ToString());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        _Return.Add(_DataRow[_ColumnName].ToString());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// GetList(int[] _ColumnIndexes, bool _Distinct, String _Query)
        /// 
        /// Column Indexes must be less than max columns
        /// 
        /// _Distinct means SELECT DISTINCT - Query (For different only)
        /// 
        /// Do not use this as Proc/Function !!
        /// </summary>
        /// <param name="_ColumnIndexes"></param>
        /// <param name="_Query"></param>
        /// <returns></returns>
        public List<String[]> GetList(int[] _ColumnIndexes, bool _Distinct, String _Query)
        {
            // The result loads as in GetDataTable, and then each row is projected onto the
            // requested columns as an array of strings.
            DataTable _DataTable = new DataTable(bradavel.foundation._Generic.GetGUID());

            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String[] _ColumnName = new String[_ColumnIndexes.Length];
                int _i = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    // The indexes are turned into column names because ToTable selects columns by
                    // name. Indexes [2, 0] produce arrays holding column 2 first and then column
                    // 0.
                    _ColumnName[_i++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }

                List<String[]> _Return = new List<String[]>();
                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, _ColumnName).Rows)
                    {
                        // Distinct compares the combination of all chosen columns. Rows (1,"a"),
                        // (1,"a") and (1,"b") give two arrays, and each cell becomes its ToString
                        // text, with DBNull as "".
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }
                else
                {
                    // ToTable(false, ...) keeps every row but projects and reorders the columns to
                    // match _ColumnIndexes.
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(false, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// Works like GetList(int[], bool, String), with the table named by the caller or by a GUID
        /// when the name is null or empty.
        /// </summary>
        public List<String[]> GetList(int[] _ColumnIndexes, bool _Distinct, String _Query, String _DataTableName)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String[] _ColumnName = new String[_ColumnIndexes.Length];
                int _i = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _ColumnName[_i++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }

                List<String[]> _Return = new List<String[]>();
                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(false, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// The schema load follows the _WithDataTableLoadSchema argument rather than the field.
        /// </summary>
        public List<String[]> GetList(int[] _ColumnIndexes, bool _Distinct, String _Query, String _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();
                
                String[] _ColumnName = new String[_ColumnIndexes.Length];
                int _i = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _ColumnName[_i++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }

                List<String[]> _Return = new List<String[]>();
                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(false, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// A non-empty _DataTableSchema becomes the table's Namespace. Column projection and
        /// distinct handling are the same as in the other array overloads.
        /// </summary>
        public List<String[]> GetList(int[] _ColumnIndexes, bool _Distinct, String _Query, String _DataTableName, String _DataTableSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String[] _ColumnName = new String[_ColumnIndexes.Length];
                int _i = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _ColumnName[_i++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }

                List<String[]> _Return = new List<String[]>();
                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(false, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// All table settings come from the arguments: the name, the Namespace and whether
        /// FillSchema runs.
        /// </summary>
        public List<String[]> GetList(int[] _ColumnIndexes, bool _Distinct, String _Query, String _DataTableName, String _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                String[] _ColumnName = new String[_ColumnIndexes.Length];
                int _i = 0;
                foreach (int _ColumnIndex in _ColumnIndexes)
                {
                    _ColumnName[_i++] = _DataTable.Columns[_ColumnIndex].ColumnName;
                }

                List<String[]> _Return = new List<String[]>();
                if (_Distinct)
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(true, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }
                else
                {
                    foreach (DataRow _DataRow in new DataView(_DataTable).ToTable(false, _ColumnName).Rows)
                    {
                        _Return.Add(_DataRow.ItemArray.Select(delegate(Object i) { return i.ToString(); }).ToArray());
                    }
                }

                return _Return;
            }
        }

        /// <summary>
        /// GetList(String _Query)
        /// 
        /// Do not use this as Proc/Function !!
        /// </summary>
        /// <param name="_Query"></param>
        /// <returns></returns>
        public List<DataRow> GetList(String _Query)
        {
            // Returns the loaded rows themselves, not copies. Each row keeps its Table property,
            // so callers can still reach the filled table's columns and change its rows.
            DataTable _DataTable = new DataTable(bradavel.foundation._Generic.GetGUID());

            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                List<DataRow> _DataRows = new List<DataRow>();

                // Select() with no filter yields every row except deleted ones, in the table's
                // order.
                foreach (DataRow _DataRow in _DataTable.Select())
                {
                    _DataRows.Add(_DataRow);
                }

                return _DataRows;
            }
        }

        /// <summary>
        /// The same row list as GetList(String), built from a table named by the caller or by a
        /// GUID when the name is null or empty.
        /// </summary>
        public List<DataRow> GetList(String _Query, String _DataTableName)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                List<DataRow> _DataRows = new List<DataRow>();

                foreach (DataRow _DataRow in _DataTable.Select())
                {
                    _DataRows.Add(_DataRow);
                }

                return _DataRows;
            }
        }

        /// <summary>
        /// The schema load follows the argument. With FillSchema, rows with equal keys are merged,
        /// so the list can be shorter than the raw result.
        /// </summary>
        public List<DataRow> GetList(String _Query, String _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable = new DataTable(_DataTableName);

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                List<DataRow> _DataRows = new List<DataRow>();

                foreach (DataRow _DataRow in _DataTable.Select())
                {
                    _DataRows.Add(_DataRow);
                }

                return _DataRows;
            }
        }

        /// <summary>
        /// A non-empty schema becomes the Namespace of the table that the returned rows belong to.
        /// </summary>
        public List<DataRow> GetList(String _Query, String _DataTableName, String _DataTableSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (this.input_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                List<DataRow> _DataRows = new List<DataRow>();

                foreach (DataRow _DataRow in _DataTable.Select())
                {
                    _DataRows.Add(_DataRow);
                }

                return _DataRows;
            }
        }

        /// <summary>
        /// Every option comes from the arguments, and the rows are returned in the table's order.
        /// </summary>
        public List<DataRow> GetList(String _Query, String _DataTableName, String _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (_DataTableName == "" || _DataTableName == null)
            {
                _DataTableName = bradavel.foundation._Generic.GetGUID();
            }

            //DataSetName
            DataTable _DataTable;

            if (_DataTableSchema != "" && _DataTableSchema != null)
            {
                _DataTable = new DataTable(_DataTableName, _DataTableSchema);
            }
            else
            {
                _DataTable = new DataTable(_DataTableName);
            }

            //SQL
            this.ConnectionCreate();

            //Query
            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            //Handle query
            using (SqlCeDataAdapter _SqlCeDataAdapter = new SqlCeDataAdapter(_Query, this.return_SqlCeConnection))
            {
                _SqlCeDataAdapter.SelectCommand.CommandTimeout = this.input_QueryTimeout;

                _DataTable.BeginLoadData();

                if (_WithDataTableLoadSchema)
                {
                    _SqlCeDataAdapter.FillSchema(_DataTable, SchemaType.Source);
                }

                _SqlCeDataAdapter.Fill(_DataTable);

                _DataTable.EndLoadData();

                List<DataRow> _DataRows = new List<DataRow>();

                foreach (DataRow _DataRow in _DataTable.Select())
                {
                    _DataRows.Add(_DataRow);
                }

                return _DataRows;
            }
        }

        #endregion

        #endregion



        #region "EXECUTEs"

        /// <summary>
        /// Runs one non-query on the shared command field, then closes and reopens the connection.
        /// </summary>
        public void ExecuteQuery(String _Query)
        {
            // Makes sure the connection is open before the command is bound to the current
            // connection object.
            this.ConnectionCreate();

            if (this.input_QueryIsMSSQL)
            {
                _Query = this.ReplaceSchema(this.ReplaceDatabase((_Query)));
            }

            using (this.return_SqlCeCommand = new SqlCeCommand())
            {
                this.return_SqlCeCommand.CommandText = _Query;
                this.return_SqlCeCommand.CommandTimeout = this.input_QueryTimeout;
                this.return_SqlCeCommand.Connection = this.return_SqlCeConnection;
                
                // If ExecuteNonQuery throws, the command is disposed and the close and reopen
                // below do not run.
                this.return_SqlCeCommand.ExecuteNonQuery();
            }

            // ConnectionClose disposes the connection, and ConnectionCreate builds a new one from
            // the current input_ fields and opens it. Later queries therefore run on a new
            // connection object, and changed input_ fields take effect here.
            this.ConnectionClose();
            this.ConnectionCreate();
        }

        /// <summary>
        /// The whole file text is sent as one command text after the same name rewrite as queries.
        /// </summary>
        public void ExecuteSQLFile(String _SQLFile)
        {
            // The connection is opened before the file is read, so a missing file throws while a
            // connection stays open.
            this.ConnectionCreate();

            // ReadAllText reads the whole file as one string, choosing the encoding from a
            // byte-order mark and otherwise reading it as UTF-8.
            String _SQL = System.IO.File.ReadAllText(_SQLFile);
            if (this.input_QueryIsMSSQL)
            {
                _SQL = this.ReplaceSchema(this.ReplaceDatabase(_SQL));
            }

            using (this.return_SqlCeCommand = new SqlCeCommand())
            {
                this.return_SqlCeCommand.CommandText = _SQL;
                this.return_SqlCeCommand.CommandTimeout = this.input_QueryTimeout;
                this.return_SqlCeCommand.Connection = this.return_SqlCeConnection;
                
                this.return_SqlCeCommand.ExecuteNonQuery();
            }

            this.ConnectionClose();
            this.ConnectionCreate();
        }

        /// <summary>
        /// Works like ExecuteSQLFile(String), but it applies text replacements to the file content
        /// before the name rewrite. An empty list leaves the text unchanged.
        /// </summary>
        public void ExecuteSQLFile(String _SQLFile, List<String[]> _Replaces)
        {
            this.ConnectionCreate();

            String _SQL = System.IO.File.ReadAllText(_SQLFile);

            // Pairs are applied in list order before the name rewrite, so the inserted text is
            // rewritten as well. Each array needs at least two elements, or the indexer throws.
            foreach (String[] _Replace in _Replaces)
            {
                // Trace: the pair ["{T}", "Users"] turns "SELECT * FROM [dbo].[{T}]" into "SELECT
                // * FROM [dbo].[Users]", which the rewrite then turns into "[dbo_Users]". An empty
                // first element makes String.Replace throw ArgumentException.
                _SQL = _SQL.Replace(_Replace[0], _Replace[1]);
            }

            if (this.input_QueryIsMSSQL)
            {
                _SQL = this.ReplaceSchema(this.ReplaceDatabase((_SQL)));
            }

            using (this.return_SqlCeCommand = new SqlCeCommand())
            {
                this.return_SqlCeCommand.CommandText = _SQL;
                this.return_SqlCeCommand.CommandTimeout = this.input_QueryTimeout;
                this.return_SqlCeCommand.Connection = this.return_SqlCeConnection;
                
                this.return_SqlCeCommand.ExecuteNonQuery();
            }

            // The connection is replaced in the same way as in the other execute methods, so the
            // instance is left with a newly opened connection.
            this.ConnectionClose();
            this.ConnectionCreate();
        }

        #endregion
    }
}
