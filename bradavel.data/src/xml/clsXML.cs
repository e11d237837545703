/*
 * Keeps key/value settings in a small XML file, exports SQL Server query results to an XML file,
 * and turns an XML file into a DataSet of linked tables. The settings methods create a minimal
 * file when it is missing, load it with DataSet.ReadXml and work on its appSettings table; writing
 * reloads the file, edits it in memory and rewrites all of it. WriteXMLFromSQL needs its four
 * public collections filled before the call. GetDataSetFromXML walks the XML element by element,
 * giving each element name a table with an ID key and a foreign key.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Data;

using System.IO;

using Excel = Aspose.Cells;

using bradavel.foundation;
using bradavel.data.collections;
using clsCollections = bradavel.data.collections.clsCollections;

using bradavel.data.sqlserver;

namespace bradavel.data.xml
{
    public  class clsXML
    {
        #region CONSTRUCTOR ===============================================================
        public  clsXML()
        { 
        }
        #endregion

        #region GetSettings ===============================================================

        /// <summary>
        /// The two parts are joined with a dot, so ("Mail", "Server") looks up the key
        /// "Mail.Server" in the executable's config file.
        /// </summary>
        public  string GetXMLSetting(string _FirstString, string _SecondString)
        {
            return GetXMLConfigValue(_FirstString+"."+_SecondString);
        }

        public  string GetXMLSetting(string _FirstString, string _SecondString, string _XMLConfigFilePath)
        {
            return GetXMLConfigValue(_FirstString+"."+_SecondString, _XMLConfigFilePath);
        }

        // USE
        public  string GetXMLConfigValue(string _SearchKey)
        {     
            DataSet _DataSet= new DataSet();
            int _Row = 0;

            // Only the empty string is rejected, and it gets a literal message rather than an
            // empty result; a null key gets past this check, matches no row and returns "".
            if (_SearchKey == "")
            {
                return "No SearchKey";
            }

            // A missing file is created first, so a lookup on a new installation leaves behind a
            // config that holds only a Created entry with the current local date and time.
            if (!File.Exists(bradavel.foundation._Variables.static_ExecutableConfigPathFile))
            {
                // create xml config file
                StreamWriter _StreamWriter = new StreamWriter(bradavel.foundation._Variables.static_ExecutableConfigPathFile);
                try
                {
                    _StreamWriter.WriteLine("<?xml version=\"1.0\" encoding=\"ISO-8859-1\" standalone=\"yes\"?>");
                    _StreamWriter.WriteLine("<configuration>");
                    _StreamWriter.WriteLine("   <appSettings key=\"Created\" value=\"" + DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString() + "\" />");
                    _StreamWriter.WriteLine("</configuration>");
                }
                finally
                {
                    // Dispose runs in finally, so the file is closed even if a write throws and
                    // ReadXml below can open it.
                    _StreamWriter.Dispose();
                }
              
            }

            // ReadXml turns each appSettings element into a row of a table named appSettings, with
            // the element's attributes as its columns.
            _DataSet.ReadXml(bradavel.foundation._Variables.static_ExecutableConfigPathFile);

            // A file with no tables counts as key not found.
            if (_DataSet.Tables.Count == 0)
            {
                return "";
            }
            else
            {
                // The first row whose key equals the search key exactly, with case counted, wins;
                // later rows with the same key are never reached.
                for (_Row = 0; _Row <= _DataSet.Tables["appSettings"].Rows.Count - 1; _Row++)
                {
                    if (_DataSet.Tables["appSettings"].Rows[_Row]["Key"].ToString() == _SearchKey)
                    {
                        return _DataSet.Tables["appSettings"].Rows[_Row]["Value"].ToString();
                    }
                }

                return "";
            }
        }

        /// <summary>
        /// Same lookup as the overload above, against an explicit file path that is also created if
        /// it is missing.
        /// </summary>
        public string GetXMLConfigValue(string _SearchKey, string _XMLConfigFilePath)
        {
            DataSet _DataSet = new DataSet();
            int _Row = 0;

            if (_SearchKey == "")
            {
                return "No SearchKey";
            }

            if (!File.Exists(_XMLConfigFilePath))
            {
                // create xml config file
                StreamWriter _StreamWriter = new StreamWriter(_XMLConfigFilePath);
                try
                {
                    _StreamWriter.WriteLine("<?xml version=\"1.0\" encoding=\"ISO-8859-1\" standalone=\"yes\"?>");
                    _StreamWriter.WriteLine("<configuration>");
                    _StreamWriter.WriteLine("   <appSettings key=\"Created\" value=\"" + DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString() + "\" />");
                    _StreamWriter.WriteLine("</configuration>");
                }
                finally
                {
                    _StreamWriter.Dispose();
                }
                
            }

            _DataSet.ReadXml(_XMLConfigFilePath);

            if (_DataSet.Tables.Count == 0)
            {
                return "";
            }
            else
            {
                for (_Row = 0; _Row <= _DataSet.Tables["appSettings"].Rows.Count - 1; _Row++)
                {
                    if (_DataSet.Tables["appSettings"].Rows[_Row]["Key"].ToString() == _SearchKey)
                    {
                        return _DataSet.Tables["appSettings"].Rows[_Row]["Value"].ToString();
                    }
                }

                return "";
            }
        }

        // USE
        public void SetXMLConfigValue(string _WriteKey, string _WriteValue)
        {
            // Use an instance of the DataSet class to read the XML structure into memory.
            DataSet _DataSet = new System.Data.DataSet();

            string[] _NewRow = {_WriteKey, _WriteValue};
            int _Row = 0;
            Object _WriteValueObject = _WriteValue;

            // A call is skipped only when key and value are both empty; an empty key with a value
            // is still written as a row.
            if (_WriteKey == "" && _WriteValue == "")
            {
                return;
            }

            // As in GetXMLConfigValue, a missing file is first created with one Created entry so
            // that ReadXml has an appSettings table to load.
            if (!File.Exists(bradavel.foundation._Variables.static_ExecutableConfigPathFile))
            {
                // create xml config file
                using (StreamWriter _StreamWriter = new StreamWriter(bradavel.foundation._Variables.static_ExecutableConfigPathFile))
                {
                    _StreamWriter.WriteLine("<?xml version=\"1.0\" encoding=\"ISO-8859-1\" standalone=\"yes\"?>");
                    _StreamWriter.WriteLine("<configuration>");
                    _StreamWriter.WriteLine("   <appSettings key=\"Created\" value=\"" + DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString() + "\" />");
                    _StreamWriter.WriteLine("</configuration>");
                }

              
            }

            // set reference to myapp.exe.config
            _DataSet.ReadXml(bradavel.foundation._Variables.static_ExecutableConfigPathFile);

            // search in config file for key 
            if (ContainsConfigKey(_DataSet.Tables["appSettings"], _WriteKey)) // if key is found ==> change value
            {
                //for each row rows
                for (_Row = 0; _Row <= _DataSet.Tables["appSettings"].Rows.Count - 1; _Row++)
                {
                    // Columns are addressed by position, which relies on column 0 being the key
                    // and column 1 the value, as in the files these methods create; the loop does
                    // not stop at a match, so every row with this key gets the new value.
                    if (_DataSet.Tables["appSettings"].Rows[_Row][0].ToString() == _WriteKey)
                    {
                        _WriteValueObject = _WriteValue;
                        _DataSet.Tables["appSettings"].Rows[_Row][1] = _WriteValueObject;

                    }
                }
            }
            else // if key does not exist ==> add key 
            {
                // Rows.Add takes the string array as the row's item values and fills key, then
                // value, in that order.
                _DataSet.Tables["appSettings"].Rows.Add(_NewRow);
            }

            // The whole DataSet is written back over the file, so each call rewrites every entry
            // and not just the one that changed.
            _DataSet.WriteXml(bradavel.foundation._Variables.static_ExecutableConfigPathFile);
        }

        // USE
        public void SetXMLConfigValue(string _WriteKey, string _WriteValue, string _XMLConfigFilePath)
        {
            // Use an instance of the DataSet class to read the XML structure into memory.
            DataSet _DataSet = new System.Data.DataSet();

            string[] _NewRow = { _WriteKey, _WriteValue };
            int _Row = 0;
            Object _WriteValueObject = _WriteValue;

            if (_WriteKey == "" && _WriteValue == "")
            {
                return;
            }

            // Same flow as the overload above, against the given path instead of the executable's
            // config file.
            if (!File.Exists(_XMLConfigFilePath))
            {
                // create xml config file
                using (StreamWriter _StreamWriter = new StreamWriter(_XMLConfigFilePath))
                {
                    _StreamWriter.WriteLine("<?xml version=\"1.0\" encoding=\"ISO-8859-1\" standalone=\"yes\"?>");
                    _StreamWriter.WriteLine("<configuration>");
                    _StreamWriter.WriteLine("   <appSettings key=\"Created\" value=\"" + DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString() + "\" />");
                    _StreamWriter.WriteLine("</configuration>");
                }

                
            }

            // set reference to myapp.exe.config
            _DataSet.ReadXml(_XMLConfigFilePath);

            // search in config file for key 
            if (ContainsConfigKey(_DataSet.Tables["appSettings"], _WriteKey)) // if key is found ==> change value
            {
                //for each row rows
                for (_Row = 0; _Row <= _DataSet.Tables["appSettings"].Rows.Count - 1; _Row++)
                {
                    if (_DataSet.Tables["appSettings"].Rows[_Row][0].ToString() == _WriteKey)
                    {
                        _WriteValueObject = _WriteValue;
                        _DataSet.Tables["appSettings"].Rows[_Row][1] = _WriteValueObject;

                    }
                }
            }
            else // if key does not exist ==> add key 
            {
                _DataSet.Tables["appSettings"].Rows.Add(_NewRow);
            }

            _DataSet.WriteXml(_XMLConfigFilePath);
        }

        /// <summary>
        /// Compares column 0 of each row with the key, case-sensitively, and stops at the first
        /// match.
        /// </summary>
        private bool ContainsConfigKey(DataTable _DataTable, string _Key)
        {
            foreach (DataRow _DataRow in _DataTable.Rows)
            {
                if (_DataRow[0].ToString() == _Key)
                    return true;
            }
            return false;
        }
        #endregion GetSettings

     

        #region ReplaceNotValidXMLCharacters ==============================================
        /// <summary>
        /// Replaces the German umlauts and ß with numeric character references.
        /// </summary>
        public  string ReplaceNotValidXMLCharacters(string _String)
        {
            // Example: "Größe" becomes "Gr&#246;&#223;e"; only these seven characters change, and
            // a null argument throws.
            _String = _String.Replace("Ä", "&#196;");
            _String = _String.Replace("Ö", "&#214;");
            _String = _String.Replace("Ü", "&#220;");
            _String = _String.Replace("ä", "&#228;");
            _String = _String.Replace("ö", "&#246;");
            _String = _String.Replace("ü", "&#252;");
            _String = _String.Replace("ß", "&#223;");

            return _String;
        }

        #endregion ReplaceNotValidXMLCharacters

        #region WriteXMLFromSQL ===========================================================
        /// <summary>
        /// These are the inputs to WriteXMLFromSQL, filled by the caller first; that method never
        /// clears them, so a second call on the same instance reuses what they still hold.
        /// </summary>
        public clsCollections.XMLQueryCollection input_XMLQueryCollection = new clsCollections.XMLQueryCollection();
        public clsCollections.XMLRelationCollection input_XMLRelationCollection = new clsCollections.XMLRelationCollection();
        public clsCollections.XMLHeaderCollection input_XMLHeaderCollection = new clsCollections.XMLHeaderCollection();
        public clsCollections.XMLFooterCollection input_XMLFooterCollection = new clsCollections.XMLFooterCollection();

        /// <summary>
        /// Returns "" on success, or a message starting with "Error:" for the checks it makes
        /// itself; exceptions from the query, relation or file steps are not caught.
        /// </summary>
        public string WriteXMLFromSQL(string _Server, string _UserName, string _Password, string _TargetPath, string _TargetFile)
        {
            if (input_XMLQueryCollection.Count == 0)
                return "Error: XMLQuery Collection has no Query";

            // An empty user name and password are accepted; only the server, path and file name
            // must be non-empty.
            if (_Server == "" || _TargetPath == "" || _TargetFile == "")
                return "Error: Missing variables: ServerName/TargetPath/TargetFile ";

            // Makes the path end in a backslash, so "C:\out" becomes "C:\out\"; the empty check
            // above keeps Substring from running on an empty string.
            if (_TargetPath.Substring(_TargetPath.Length - 1, 1) != "\\")
            {
                _TargetPath = _TargetPath + "\\";
            }

            // The extension test ignores case: "Report.XML" stays as it is and "Report" becomes
            // "Report.xml".
            if (!_TargetFile.ToLower().EndsWith(".xml"))
            {
                _TargetFile = _TargetFile + ".xml";
            }

            clsSQLServer _clsSQLServer = new clsSQLServer();

            DataSet _DataSet = new DataSet();

            // read datatable
            _clsSQLServer.input_Server = _Server;
            _clsSQLServer.input_Username = _UserName;
            _clsSQLServer.input_Password = _Password;

            // Each query gets its own empty table named after the item, and Merge fills it with
            // the returned columns and rows; two items with the same table name make Tables.Add
            // throw.
            foreach (clsCollections.XMLQueryCollectionItem _XMLQueryItem in input_XMLQueryCollection)
            {
                _DataSet.Tables.Add(_XMLQueryItem.return_TableName);
                _DataSet.Tables[_XMLQueryItem.return_TableName].Merge(_clsSQLServer.GetDataTable(_XMLQueryItem.return_Query, _XMLQueryItem.return_TableName));
            }

            // set relations
            foreach (clsCollections.XMLRelationCollectionItem _XMLRelationItem in input_XMLRelationCollection)
            {
                // Relations.Add with two columns also adds a unique constraint on the parent
                // column and a foreign key on the child, so data that breaks them throws here;
                // Nested makes WriteXml put child rows inside their parent's element.
                _DataSet.Relations.Add(_DataSet.Tables[_XMLRelationItem.return_ParentTableName].Columns[_XMLRelationItem.return_ParentColumn],
                                        _DataSet.Tables[_XMLRelationItem.return_ChildTableName].Columns[_XMLRelationItem.return_ChildColumn]).Nested = _XMLRelationItem.return_NestedTables;
            }
          

            // write XML into local file

            _DataSet.WriteXml(_TargetPath + _TargetFile);

            // open and Replace writted xml file
            // remarks: ms standard in xml is: DataSet will be replace by Body

            if (!File.Exists(_TargetPath + _TargetFile))
                return "Error: File '" + _TargetPath + _TargetFile + "' was NOT written ";

            // The file that was written is read back as text, so that the root element and the
            // declaration can be changed as plain strings.
            StreamReader _StreamReader = new StreamReader(_TargetPath + _TargetFile);
            string _Content = _StreamReader.ReadToEnd();
            _StreamReader.Close();

            File.Delete(_TargetPath + _TargetFile);

            // A DataSet with no name writes its root element as NewDataSet, and this renames it to
            // Body.
            _Content = _Content.Replace("<NewDataSet>", "<Body>");
            _Content = _Content.Replace("</NewDataSet>", "</Body>");

            // replace header:
            foreach (clsCollections.XMLHeaderCollectionItem _XMLHeaderItem in input_XMLHeaderCollection)
            {
                // WriteXml emits exactly this declaration; the first header item replaces it, and
                // later items change something only if the header before them contains the same
                // declaration again.
                _Content = _Content.Replace("<?xml version=\"1.0\" standalone=\"yes\"?>", _XMLHeaderItem.return_Header);
            }

            // add footer
            foreach (clsCollections.XMLFooterCollectionItem _XMLFooterItem in input_XMLFooterCollection)
            {
                // Footers are added in collection order, after the closing Body tag.
                _Content = _Content + _XMLFooterItem.return_Footer;
            }

            StreamWriter _StreamWriter = new StreamWriter(_TargetPath + _TargetFile);

            _StreamWriter.Write(_Content);
            _StreamWriter.Flush();
            _StreamWriter.Close();

            return "";
        }
        #endregion WriteXMLFromSQL

        #region GetDataSetFromXML -------------------------------------------------------
        /// <summary>
        /// Throws when the file is missing; otherwise the private overload fills a new DataSet.
        /// </summary>
        public DataSet GetDataSetFromXML(string _PathFile)
        {
            DataSet _Dataset = new DataSet();

            if (!File.Exists(_PathFile))
                throw new Exception("File '"+_PathFile+"' does not exists !");

            using (XmlTextReader _XmlTextReader = new XmlTextReader(_PathFile))
            {
                // With no resolver set, the reader does not fetch external DTDs or entities.
                _XmlTextReader.XmlResolver = null;

                GetDataSetFromXML(_XmlTextReader, ref _Dataset);
            }

            return _Dataset;
        }

        /// <summary>
        /// Reads every node once and remembers only the current and the previous element name and
        /// the ID each one got, so tables are linked by the order in which elements start, not by
        /// where they close.
        /// </summary>
        private void GetDataSetFromXML(XmlTextReader _XmlTextReader,ref DataSet _DataSet)
        {
            string _Table = "";  
            int _TableID = 0;
            string _PreviousTable = "";
            int _PreviousTableID = 0;
            
            while (_XmlTextReader.Read())
            {

                // Each start element becomes a new table whose foreign key points at the element
                // started just before it; for <order><item>, table item gets FK_order holding
                // order's ID.
                if (_XmlTextReader.IsStartElement())
                {
                    _PreviousTable = _Table;
                    _Table = _XmlTextReader.Name;

                    _PreviousTableID = _TableID;
                    _TableID = CreateDataTable(ref _DataSet, _Table, _PreviousTable, _PreviousTableID);

                }
                else if (_XmlTextReader.NodeType == XmlNodeType.Text)
                {
                    // An element that holds text is not kept as a table: its table is dropped and
                    // its text becomes a column of the element started before it.
                    if ((_DataSet.Tables.Contains(_Table) == true))
                    {
                        _DataSet.Tables.Remove(_Table);
                    }
                    CreateColumn(ref _DataSet, _PreviousTable, _PreviousTableID, _Table, _XmlTextReader.Value.ToString());
                }

            }
             
        }

        // _PreviousTable is ForeignKey in current table !
        private int CreateDataTable(ref DataSet _DataSet, string _Table, string _PreviousTable, int _PreviousTableID)
        {
            // A name whose table still exists ends the parse with the exception below; a table
            // that was dropped for holding text can be created again.
            if (_DataSet.Tables.Contains(_Table) == false)
            {
                _DataSet.Tables.Add(_Table);

                // create ID - PrimaryKey

                DataColumn _DataColumnID = new DataColumn();
                _DataColumnID.ColumnName = "ID";
                _DataColumnID.AllowDBNull = false;
                // AutoIncrement numbers rows from 1 in steps of 1, and each table is created with
                // a single row, so that row's ID is 1.
                _DataColumnID.AutoIncrement = true;
                _DataColumnID.AutoIncrementSeed = 1;
                _DataColumnID.AutoIncrementStep = 1;
                _DataSet.Tables[_Table].Columns.Add(_DataColumnID);
                _DataSet.Tables[_Table].PrimaryKey = new DataColumn[] { _DataSet.Tables[_Table].Columns["ID"] };


                if (_PreviousTable != "")
                {
                    // create "FK_"+_PreviousTable - ForeignKey
                    DataColumn _DataColumn = new DataColumn();
                    // No DataType is set, and DataColumn then uses String, so the parent ID is
                    // stored as text such as "1".
                    _DataColumn.ColumnName = "FK_" + _PreviousTable;
                    _DataColumn.AllowDBNull = false;
                    _DataSet.Tables[_Table].Columns.Add(_DataColumn);

                    DataRow _DataRow = _DataSet.Tables[_Table].NewRow();
                    _DataRow["FK_" + _PreviousTable] = _PreviousTableID;

                    _DataSet.Tables[_Table].Rows.Add(_DataRow);
                }
                else
                {
                    // A table for the first element still gets a row, so text columns have a row
                    // to be written into.
                    _DataSet.Tables[_Table].Rows.Add(_DataSet.Tables[_Table].NewRow());
                }

                System.Data.DataView view = new System.Data.DataView(_DataSet.Tables[_Table]);
                // max(ID) over a copy of the table gives the ID of the row just added, which is 1
                // for a new table.
                return System.Convert.ToInt32(view.ToTable().Compute("max(ID)", "").ToString());
            }
            else // if table exist raise exception
            {
                throw new Exception("DataTable " + _Table + " does not exist in DataSet");
            }
        }

        private void CreateColumn(ref DataSet _DataSet, string _Table, int _TableID, string _ColumnName, string _ColumnValue)
        {
            // A column is added and filled only the first time its name comes up in this table; a
            // later element with the same name leaves the stored value as it was.
            if (_DataSet.Tables[_Table].Columns.Contains(_ColumnName) == false)
            {
                _DataSet.Tables[_Table].Columns.Add(new DataColumn(_ColumnName, System.Type.GetType("System.String")));

                DataRow[] _DataRow;
                // Select finds the row by its ID; since each table has one row, this is the row
                // that CreateDataTable made.
                _DataRow = _DataSet.Tables[_Table].Select("ID = " + _TableID.ToString());
                _DataRow[0][_ColumnName] = _ColumnValue;
            }
        }

       
        #endregion GetDataSetFromXML
    }
}
