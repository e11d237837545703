/*
 * Wraps an IdataClient so callers reach a remote data service through short overloads that forward
 * each call unchanged. Either constructor builds the client and calls Initialize with the SQL
 * Server connection type, so later calls run against the server, database and login fixed at
 * construction. SaveData alone alters its input: it fills empty single-column keys with negative
 * numbers, sends only changed rows, then accepts the changes locally.
 */
namespace bradavel.data.proxy.data
{
    using bradavel.data;
    using bradavel.data.proxy;

    public class clsProxyData
    {
        /// <summary>
        /// The client every method forwards through; both constructors assign it.
        /// </summary>
        public IdataClient return_ProxyData;
        /// <summary>
        /// Server, username and password strings that the one-argument constructor passes to
        /// Initialize as they stand; the other constructor replaces all three from settings.
        /// </summary>
        private string private_ProxyDataServer = "tNDLSZaQw0W6QZGrw7Wx1uP2jznM+TKElDGZ+5FsaQ2CBjsI0KY9gYN5/X+/IOeZNXoQcIN/a+PRuWsSANgAVENuBYjLKmV4gZCDE8z3L3c=";
        private string private_ProxyDataDatabase = "";
        private string private_ProxyDataUsername = "0WUMubkfEqp3g3QvP7TpFT7R5oiILfHORWPAv8y0i6U=";
        private string private_ProxyDataPassword = "zn/Md1KXCW/j65jrG2De7mO7vwLP8/ddeirwed0cOXq=";

        /// <summary>
        /// Keeps whatever endpoint address the .config file already holds.
        /// </summary>
        public clsProxyData(string _Database)
        {
            private_ProxyDataDatabase = _Database;
            return_ProxyData = new IdataClient();
            return_ProxyData.Initialize(clsEnumsConnectionTypes.SQLServer, private_ProxyDataServer, private_ProxyDataDatabase, private_ProxyDataUsername, private_ProxyDataPassword);
        }
        public clsProxyData(string _Server, string _Database)
        {
            bradavel.foundation.settings.clsConfigSettings clsConfigSettings = new bradavel.foundation.settings.clsConfigSettings();
            // Stores _Server as the service endpoint address, which must happen before the
            // IdataClient below is built; the database server itself comes from the DatabaseServer
            // setting instead.
            clsConfigSettings.SaveAttributeValue("//system.serviceModel//client//endpoint", "address", _Server);

            bradavel.foundation.settings.clsSettings clsSettings = new bradavel.foundation.settings.clsSettings(bradavel.foundation._Variables.static_ExecutableConfigPathFile);

            private_ProxyDataServer = clsSettings.GetSetting("string", "DatabaseServer", false).ToString();
            private_ProxyDataUsername = clsSettings.GetSetting("string", "DatabaseServerUser", false).ToString();
            private_ProxyDataPassword = clsSettings.GetSetting("string", "DatabaseServerPassword", false).ToString();


            private_ProxyDataDatabase = _Database;

            return_ProxyData = new IdataClient();
            return_ProxyData.Initialize(clsEnumsConnectionTypes.SQLServer, private_ProxyDataServer, private_ProxyDataDatabase, private_ProxyDataUsername, private_ProxyDataPassword);
        }
        

        public System.Data.DataTable GetDataTable(string _Query)
        {
            return return_ProxyData.GetDataTable_Query(_Query);
        }
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName)
        {
            return return_ProxyData.GetDataTable_Query_DataTableName(_Query, _DataTableName);
        }
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema)
        {
            return return_ProxyData.GetDataTable_Query_DataTableName_DataTableSchema(_Query, _DataTableName, _DataTableSchema);
        }
        /// <summary>
        /// Picked over the schema overload when the third argument is a bool rather than a string.
        /// </summary>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            return return_ProxyData.GetDataTable_Query_DataTableName_WithDataTableLoadSchema(_Query, _DataTableName, _WithDataTableLoadSchema);
        }
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            return return_ProxyData.GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchema(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
        }

        public System.Data.DataSet GetDataSet(string _Query)
        {
            return return_ProxyData.GetDataSet_Query(_Query);
        }
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName)
        {
            return return_ProxyData.GetDataSet_Query_DataSetName(_Query, _DataSetName);
        }
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName, string _DataTableName)
        {
            return return_ProxyData.GetDataSet_Query_DataSetName_DataTableName(_Query, _DataSetName, _DataTableName);
        }

        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex)
        {
            return return_ProxyData.GetValue_Query_RowIndex_ColumnIndex(_Query, _RowIndex, _ColumnIndex);
        }

        public void ExecuteQuery(string _Query)
        {
            return_ProxyData.ExecuteQuery_Query(_Query);
        }

        public void SaveData(System.Data.DataTable _DataTable, string _Query)
        {
            // A table without a primary key, or with a composite one, goes straight to the copy.
            if (_DataTable.PrimaryKey != null && _DataTable.PrimaryKey.Length == 1)
            {
                #region Update PrimaryKeys to negative
                int _PrimaryKeyNegative = 1;
                foreach (System.Data.DataRow dataRow in _DataTable.Rows)
                {
                    // Deleted rows are skipped because reading their current value throws, and a
                    // DBNull key also prints as an empty string. Three rows with empty keys get
                    // -1, -2 and -3 in row order, distinct values as the primary key requires.
                    if (dataRow.RowState != System.Data.DataRowState.Deleted && dataRow[_DataTable.PrimaryKey[0].ColumnName].ToString() == "")
                    {
                        dataRow[_DataTable.PrimaryKey[0].ColumnName] = _PrimaryKeyNegative * (-1);
                        _PrimaryKeyNegative += 1;
                    }
                }
                #endregion
            }


            // Copy and Changes
            System.Data.DataTable dataTableChanges = _DataTable.Copy();


            # region Filter changes
            // Copy keeps each row's state; Delete followed by AcceptChanges removes an Unchanged
            // row from the collection, so the loop walks backwards to keep indexes valid. Added,
            // Modified and Deleted rows remain to be sent.
            for (int i = dataTableChanges.Rows.Count - 1; i >= 0; i--)
            {
                System.Data.DataRow dataRow = dataTableChanges.Rows[i];
                if (dataRow.RowState == System.Data.DataRowState.Unchanged)
                {
                    dataRow.Delete();
                    dataRow.AcceptChanges();
                }
            }
            #endregion



            return_ProxyData.SaveData_DataTable_Query(dataTableChanges, _Query);

            // Reached only if the remote call did not throw; local rows become Unchanged, deleted
            // ones go away, and new rows keep their negative keys.
            _DataTable.AcceptChanges();
        }

        /// <summary>
        /// Omitted excluded columns arrive as an empty array through params.
        /// </summary>
        public System.Data.DataTable WriteDataTableToSQL(
            System.Data.DataTable _DataTableSOURCE,
            string _DatabaseTARGET,
            string _SchemaTARGET,
            string _TableTARGET,
            bool _WithIdentityInsert,
            bool _WithDelete,
            bool _WithDrop,
            params string[] _ExcludedColumnsForUpdate
        )
        {
            return
                return_ProxyData.WriteDataTableToSQL
                (
                    _DataTableSOURCE,
                    _DatabaseTARGET,
                    _SchemaTARGET,
                    _TableTARGET,
                    _WithIdentityInsert,
                    _WithDelete,
                    _WithDrop,
                    _ExcludedColumnsForUpdate
                );
        }
    }
}
