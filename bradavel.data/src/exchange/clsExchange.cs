/*
 * Moves tabular data between files and a database. Query results are written out as delimited or
 * fixed-width text. Excel workbooks and delimited text files, either local or fetched over
 * http(s), are read into DataTables and handed to the SQL Server connection class for writing.
 * QueryToFile runs a query through clsData and passes the resulting DataTable to GenerateFile.
 * Each FileToSQL overload calls FileToDataSet and then picks which tables to write. FileToDataSet
 * yields one DataTable per non-empty worksheet for XLS and exactly one table for CSV, which is why
 * the CSV paths take Tables[0].
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Collections;
using bradavel.data;
using bradavel.data.convert;
using bradavel.data.enums;
using bradavel.foundation.parsing.GenericParsing;
using bradavel.data.sqlserver;
using bradavel.references.aspose;
using Aspose.Cells;

namespace bradavel.data.exchange
{
  public class clsExchange
  {
    /// <summary>
    /// The output format follows from the delimiter alone. A non-empty delimiter selects Delimited
    /// output, and an empty one selects Fixed, whose branch never reads the delimiter. The query is
    /// run once, through GetDataTable on the passed clsData.
    /// </summary>
    public void QueryToFile(ref clsData _clsData, string _Query, string _File, string _Delimiter, bool _WithTextQualifier, bool _WithHeader)
    {
      if (_Delimiter != "")
      {
        GenerateFile(_clsData.GetDataTable(_Query), _File, clsEnums.FileDelimitedTypes.Delimited, _Delimiter, _WithTextQualifier, _WithHeader);
      }
      else
      {
        GenerateFile(_clsData.GetDataTable(_Query), _File, clsEnums.FileDelimitedTypes.Fixed, _Delimiter, _WithTextQualifier, _WithHeader);
      }
    }

    /// <summary>
    /// Prepares the target path first, then runs the branch for the requested layout. Each branch
    /// builds every line as a string in DataTable column order and writes it with WriteLine. For a
    /// layout value that is neither Delimited nor Fixed, only the directory and delete steps run
    /// and no file is created.
    /// </summary>
    public void GenerateFile(DataTable _DataTable, string _File, clsEnums.FileDelimitedTypes _DelimitedType, string _Delimiter, bool _WithTextQualifier, bool _WithHeader)
    {
      string lsBody = "";

      // The folder is created when missing so that File.CreateText below can open the file.
      if (!System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(_File)))
        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(_File));

      // Any earlier file at the path is removed before either branch writes.
      if (System.IO.File.Exists(_File))
        System.IO.File.Delete(_File);

      if (_DelimitedType == clsEnums.FileDelimitedTypes.Delimited)
      {
        // loStrings holds the names of string-typed columns. It is filled only when text
        // qualifiers are requested, and only those columns get double quotes around their values.
        Hashtable loStrings = new Hashtable();
        // Keyed by column name with the name as value, so enumerating it replays the DataTable's
        // column order.
        System.Collections.Specialized.OrderedDictionary loColumns = new System.Collections.Specialized.OrderedDictionary();

        foreach (DataColumn loColumn in _DataTable.Columns)
        {
          loColumns.Add(loColumn.ColumnName, loColumn.ColumnName);

          if (_WithTextQualifier)
          {
            // The type name is compared exactly, so only System.String columns are quoted;
            // numeric, date and other columns are written bare.
            if (loColumn.DataType.ToString() == "System.String")
              loStrings.Add(loColumn.ColumnName, loColumn.ColumnName);
          }
        }

        // The writer is wrapped in a using block through a second variable, so it is disposed at
        // the block's end; writes still go through loFile, which is the same object.
        System.IO.StreamWriter loFile = System.IO.File.CreateText(_File);

        using (System.IO.StreamWriter loFile1 = loFile)
        {
          // The header uses the same quoting rule as the data, applied to the column names. lsBody
          // starts empty from its declaration.
          if (_WithHeader)
          {
            // Columns are written in the DataTable's column order, so the header and every data
            // row follow that same order.
            foreach (DictionaryEntry oColumn in loColumns)
            {
              if (_WithTextQualifier)
              {
                if (loStrings.ContainsKey(oColumn.Key))
                  lsBody += '"' + _DataTable.Columns[oColumn.Value.ToString()].ColumnName + '"' + _Delimiter;
                else
                  lsBody += _DataTable.Columns[oColumn.Value.ToString()].ColumnName + _Delimiter;
              }
              else
                lsBody += _DataTable.Columns[oColumn.Value.ToString()].ColumnName + _Delimiter;
            }
            //Remove the last delimiter
            lsBody = lsBody.Substring(0, lsBody.Length - _Delimiter.Length);
            loFile.WriteLine(lsBody);
          }

          // Example: columns Name (string) and Qty (int), row ("ab", 5), delimiter ";" with
          // qualifier: the loop builds "ab";5; and the trim below leaves "ab";5.
          foreach (DataRow loRow in _DataTable.Rows)
          {
            // Reset for every row so lines don't accumulate text from earlier rows.
            lsBody = "";
            foreach (DictionaryEntry oColumn in loColumns)
            {
              if (_WithTextQualifier)
              {
                // The value is wrapped as it stands. A DBNull cell becomes an empty string through
                // ToString, so a null text value is written as "".
                if (loStrings.ContainsKey(oColumn.Key))
                  lsBody += '"' + loRow[oColumn.Value.ToString()].ToString() + '"' + _Delimiter;
                else
                  lsBody += loRow[oColumn.Value.ToString()].ToString() + _Delimiter;
              }
              else
                lsBody += loRow[oColumn.Value.ToString()].ToString() + _Delimiter;
            }

            //Remove the last delimiter
            lsBody = lsBody.Substring(0, lsBody.Length - _Delimiter.Length);

            // If the table has no columns, lsBody is empty before the trim, and Substring with a
            // negative length throws ArgumentOutOfRangeException.
            loFile.WriteLine(lsBody);
          }

          // Flush pushes buffered text to disk before the using block disposes the writer.
          loFile.Flush();
        }
      }

      if (_DelimitedType == clsEnums.FileDelimitedTypes.Fixed)
      {
        Hashtable loStrings = new Hashtable();
        System.Collections.Specialized.OrderedDictionary loColumns = new System.Collections.Specialized.OrderedDictionary();
        Hashtable loColumnWidth = new Hashtable();
        // lcFill is a single space, used to pad every field to its column width.
        Char lcFill = Convert.ToChar(" ");

        foreach (DataColumn loColumn in _DataTable.Columns)
        {
          // The width is the longest text in the column (the Aggregate seeds with "" and keeps the
          // earlier string on ties) or the column name if that is longer. One extra character is
          // added, or three with qualifiers to fit the two quotes. Example: column Qty with values
          // 5 and 120 has longest 3 and name length 3, giving width 4, or 6 with qualifiers. The
          // +3 applies to every column, quoted or not.
          loColumns.Add(loColumn.ColumnName, loColumn.ColumnName);

          //Get longest text in the column
          int liLen = Convert.ToInt32(new clsConvert().GetListFromDataTable(_DataTable, loColumn.ColumnName).Aggregate("", (max, cur) => max.Length > cur.Length ? max : cur).Length);

          //If the column name is longer than any data in the column.
          if (loColumn.ColumnName.Length > liLen)
            liLen = loColumn.ColumnName.Length;

          // The width is stored as a string and converted back with Convert.ToInt32 at every use
          // below.
          if (_WithTextQualifier)
            loColumnWidth.Add(loColumn.ColumnName, (liLen + 3).ToString());
          else
            loColumnWidth.Add(loColumn.ColumnName, (liLen + 1).ToString());

          if (_WithTextQualifier)
          {
            if (loColumn.DataType.ToString() == "System.String")
              loStrings.Add(loColumn.ColumnName, loColumn.ColumnName);
          }
        }

        System.IO.StreamWriter loFile = System.IO.File.CreateText(_File);

        using (System.IO.StreamWriter loFile1 = loFile)
        {
          // No trailing trim is needed here, because the padding itself separates the columns, and
          // every line keeps its trailing spaces.
          if (_WithHeader)
          {
            foreach (DictionaryEntry oColumn in loColumns)
            {
              if (_WithTextQualifier)
              {
                // Adding the char '"' to the name produces a string, and the quoted name is then
                // padded. Example: name Name with longest data 5 gives width 8, so "Name" (6
                // characters) gets two trailing spaces.
                if (loStrings.ContainsKey(oColumn.Key))
                  lsBody += Convert.ToString('"' + _DataTable.Columns[oColumn.Value.ToString()].ColumnName + '"').PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
                else
                  lsBody += _DataTable.Columns[oColumn.Value.ToString()].ColumnName.PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
              }                
              else
                lsBody += _DataTable.Columns[oColumn.Value.ToString()].ColumnName.PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
            }                
            loFile.WriteLine(lsBody);
          }

          // Data rows follow the same width and quoting rules as the header. PadRight never
          // shortens text, so a value wider than its column pushes the following columns right.
          foreach (DataRow loRow in _DataTable.Rows)
          {
            // Reset per row so each line holds one record only.
            lsBody = "";
            foreach (DictionaryEntry oColumn in loColumns)
            {
              if (_WithTextQualifier)
              {
                if (loStrings.ContainsKey(oColumn.Key))
                  lsBody += Convert.ToString('"' + loRow[oColumn.Value.ToString()].ToString() + '"').PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
                else
                  lsBody += loRow[oColumn.Value.ToString()].ToString().PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
              }              
              else
                lsBody += loRow[oColumn.Value.ToString()].ToString().PadRight(Convert.ToInt32(loColumnWidth[oColumn.Value.ToString()].ToString()), lcFill);
            }
            loFile.WriteLine(lsBody);
          }

          // Flush before the using block disposes the writer.
          loFile.Flush();
        }
      }
    }

    /// <summary>
    /// For XLS, an empty _Table writes every sheet into a table named after the sheet. Otherwise
    /// only the sheet whose name equals _Table is written, using exact case-sensitive comparison.
    /// For CSV, the single parsed table goes to _Table. Other file types do nothing.
    /// </summary>
    public void FileToSQL(ref clsData _clsData, clsEnums.FileTypes _FileType, string _File, string _FileDelimiter, string _Database, string _Schema, string _Table, bool _DeleteTargetData, bool _DropTarget, bool _HasHeaderRow)
    {
      if (_FileType == clsEnums.FileTypes.XLS)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        DataSet loDataSet = FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow);

        foreach (DataTable TableUpdating in loDataSet.Tables)
        {
					// With _Table empty, each sheet's table name becomes the target table name.
					if (_Table == "")
						((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
					else
					{
						if (TableUpdating.TableName == _Table)
							((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
					}
        }
      }

      if (_FileType == clsEnums.FileTypes.CSV)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        ((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow).Tables[0], _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
      }
    }

    /// <summary>
    /// Adds _SheetName for XLS. If _Table is empty, every sheet is written under its own name and
    /// _SheetName is ignored. If only _Table is set, the sheet named _Table is written. If both are
    /// set, the sheet named _SheetName is written into table _Table. CSV ignores _SheetName.
    /// </summary>
    public void FileToSQL(ref clsData _clsData, clsEnums.FileTypes _FileType, string _File, string _FileDelimiter, string _Database, string _Schema, string _Table, string _SheetName, bool _DeleteTargetData, bool _DropTarget, bool _HasHeaderRow)
    {
      if (_FileType == clsEnums.FileTypes.XLS)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        DataSet loDataSet = FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow);

        foreach (DataTable TableUpdating in loDataSet.Tables)
        {
					if (_Table == "")
						((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
					else
					{
						if (_SheetName == "")
						{
							if (TableUpdating.TableName == _Table)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
						else
						{
							// This is the only branch that writes a sheet into a table with a
							// different name.
							if (TableUpdating.TableName == _SheetName)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
					}
        }
      }

      if (_FileType == clsEnums.FileTypes.CSV)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        ((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow).Tables[0], _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
      }
    }

    /// <summary>
    /// Adds _DeleteHeaderRow, which applies to XLS only; the CSV path ignores it. Example: with
    /// _HasHeaderRow and _DeleteHeaderRow both true, column names come from spreadsheet row 1 and
    /// row 2 is dropped as well.
    /// </summary>
    public void FileToSQL(ref clsData _clsData, clsEnums.FileTypes _FileType, string _File, string _FileDelimiter, string _Database, string _Schema, string _Table, string _SheetName, bool _DeleteTargetData, bool _DropTarget, bool _DeleteHeaderRow, bool _HasHeaderRow)
    {
      if (_FileType == clsEnums.FileTypes.XLS)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        DataSet loDataSet = FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow);

        foreach (DataTable TableUpdating in loDataSet.Tables)
        {
          // The first row is removed from every sheet table before the name matching, including
          // sheets that are not written afterwards. The count guard keeps Rows[0] from failing on
          // an empty table.
          if (TableUpdating.Rows.Count > 0 && _DeleteHeaderRow)
            TableUpdating.Rows.Remove(TableUpdating.Rows[0]);

					if (_Table == "")
						((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
					else
					{
						if (_SheetName == "")
						{
							if (TableUpdating.TableName == _Table)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
						else
						{
							if (TableUpdating.TableName == _SheetName)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
					}
        }
      }

      if (_FileType == clsEnums.FileTypes.CSV)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        ((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow).Tables[0], _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
      }
    }

    /// <summary>
    /// The XLS path is the same as the previous overload and ignores the two extra arguments. For
    /// CSV, _LoadTrail and _DatPer add constant columns to the parsed table before it is written.
    /// </summary>
    public void FileToSQL(ref clsData _clsData, clsEnums.FileTypes _FileType, string _File, string _FileDelimiter, string _Database, string _Schema, string _Table, string _SheetName, bool _DeleteTargetData, bool _DropTarget, bool _DeleteHeaderRow, bool _HasHeaderRow, string _DatPer, int _LoadTrail)
    {
      if (_FileType == clsEnums.FileTypes.XLS)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        DataSet loDataSet = FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow);

        foreach (DataTable TableUpdating in loDataSet.Tables)
        {
          if (TableUpdating.Rows.Count > 0 && _DeleteHeaderRow)
            TableUpdating.Rows.Remove(TableUpdating.Rows[0]);


					if (_Table == "")
						((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
					else
					{
						if (_SheetName == "")
						{
							if (TableUpdating.TableName == _Table)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, TableUpdating.TableName, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
						else
						{
							if (TableUpdating.TableName == _SheetName)
								((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(TableUpdating, _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
						}
					}
        }
      }

      if (_FileType == clsEnums.FileTypes.CSV)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        DataTable loTable = FileToDataSet(_FileType, _File, _FileDelimiter, _HasHeaderRow).Tables[0];

        // A _LoadTrail of 0 means no FK_LoadTrail column is added.
        if (_LoadTrail != 0)
        {
          DataColumn loNewColumn1 = new DataColumn("FK_LoadTrail", typeof(int));
          // Rows already in the table take the DefaultValue when the column is added, so every
          // parsed row carries the _LoadTrail value.
          loNewColumn1.DefaultValue = _LoadTrail;
          loTable.Columns.Add(loNewColumn1);
          loTable.Columns["FK_LoadTrail"].SetOrdinal(0);
        }

        // A null or empty _DatPer adds no DatPer column.
        if (_DatPer != null && _DatPer != "")
        {
          DataColumn loNewColumn2 = new DataColumn("DatPer", typeof(string));
          loNewColumn2.DefaultValue = _DatPer;
          loTable.Columns.Add(loNewColumn2);

          // DatPer goes right after FK_LoadTrail when that column exists, and first otherwise.
          // Example: parsed columns A and B with both extras give the order FK_LoadTrail, DatPer,
          // A, B.
          if (_LoadTrail != 0)
            loTable.Columns["DatPer"].SetOrdinal(1);
          else
            loTable.Columns["DatPer"].SetOrdinal(0);
        }

        ((clsSQLServer)_clsData.return_ConnectionClass).WriteDataTableToSQL(loTable, _Database, _Schema, _Table, false, _DeleteTargetData, _DropTarget, null, new string[] { });
      }
    }

    /// <summary>
    /// Returns a DataSet that is empty for file types other than XLS and CSV.
    /// </summary>
    public DataSet FileToDataSet(clsEnums.FileTypes _FileType, string _File, string _FileDelimiter, bool _HasHeaderRow)
    {
      DataSet loDataSet = new DataSet();

      if (_FileType == clsEnums.FileTypes.XLS)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        // The Aspose.Cells license is set before any Workbook is created.
        clsAspose.SetLicense("Aspose.Cells");

        // This empty Workbook is replaced in both branches below.
        Workbook loExcel = new Workbook();

        if (!_File.Contains("http://") && !_File.Contains("https://"))
          loExcel = new Workbook(_File);
        else
        {
          // For a URL, the workbook is built from the HTTP response stream instead of a path.
          System.Net.HttpWebRequest req = (System.Net.HttpWebRequest)System.Net.WebRequest.Create(_File);
          req.Proxy.Credentials = new System.Net.NetworkCredential("", "");
          System.Net.WebResponse response = req.GetResponse();
          System.IO.StreamReader reader = new System.IO.StreamReader(response.GetResponseStream());
          loExcel = new Workbook(reader.BaseStream);
        }

        foreach (Worksheet loSheet in loExcel.Worksheets)
        {
          // A sheet is exported only when it has at least one used row and one used column, so
          // only an empty sheet is skipped.
          if (loSheet.Cells.MaxRow >= 0 && loSheet.Cells.MaxColumn >= 0)
          {
            // Exports from cell (0,0) over MaxRow+1 rows and MaxColumn+1 columns, and the flag
            // makes the first row supply column names. Example: data in A1:C10 gives MaxRow 9 and
            // MaxColumn 2, so 10 rows by 3 columns, which is 9 data rows with a header.
            DataTable loDt = loSheet.Cells.ExportDataTable(0, 0, loSheet.Cells.MaxRow + 1, loSheet.Cells.MaxColumn + 1, _HasHeaderRow);
            // The sheet name becomes the table name that FileToSQL matches against _Table and
            // _SheetName.
            loDt.TableName = loSheet.Name;
            loDataSet.Tables.Add(loDt);
          }
        }
      }

      if (_FileType == clsEnums.FileTypes.CSV)
      {
        if (!_File.Contains("http://") && !_File.Contains("https://"))
        {
          if (!System.IO.File.Exists(_File))
            throw (new Exception("file '" + _File + "' does not exists", null));
        }

        using (GenericParserAdapter loParser = new GenericParserAdapter())
        {
          // Convert.ToChar accepts only a one-character string and throws FormatException
          // otherwise, so the delimiter must be exactly one character.
          loParser.ColumnDelimiter = Convert.ToChar(_FileDelimiter);

          loParser.FirstRowHasHeader = _HasHeaderRow;
          if (!_File.Contains("http://") && !_File.Contains("https://"))
            loParser.SetDataSource(_File);
          else
          {
            // A URL source is read from the web response stream instead of a file path.
            System.Net.WebRequest loReq = System.Net.WebRequest.Create(_File);
            loParser.SetDataSource(new System.IO.StreamReader(loReq.GetResponse().GetResponseStream()));
          }
          // Exactly one table is added for CSV, which is what the callers' Tables[0] relies on.
          loDataSet.Tables.Add(loParser.GetDataTable());
        }
      }

      return loDataSet;
    }
  }
}
