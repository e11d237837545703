using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;

namespace bradavel.foundation.parsing.GenericParsing
{
    /// <summary>
    /// Reads a delimited text file (CSV and the like) into a DataTable of string columns.
    /// A field may be enclosed in double quotes; inside quotes the delimiter and line breaks are
    /// part of the value and "" stands for one quote. Without a header row the columns are named
    /// Column1, Column2, ...
    /// </summary>
    public class GenericParserAdapter : IDisposable
    {
        public char ColumnDelimiter = ',';

        public bool FirstRowHasHeader = false;

        private TextReader private_TextReader;

        public GenericParserAdapter()
        {
        }

        /// <summary>
        /// The file to read; its encoding is taken from a byte order mark, else UTF-8.
        /// </summary>
        public void SetDataSource(string _PathFile)
        {
            Dispose();
            private_TextReader = new StreamReader(_PathFile, Encoding.UTF8, true);
        }

        /// <summary>
        /// A reader that is already open, for example on a downloaded file.
        /// </summary>
        public void SetDataSource(TextReader _TextReader)
        {
            Dispose();
            private_TextReader = _TextReader;
        }

        /// <summary>
        /// Reads the whole data source. Rows shorter than the widest row get empty values; a row
        /// wider than the header gets further columns Column(n).
        /// </summary>
        public DataTable GetDataTable()
        {
            if (private_TextReader == null)
            {
                throw new InvalidOperationException("No data source is set.");
            }

            DataTable _DataTable = new DataTable();
            List<string> _Row;
            bool _IsFirstRow = true;

            while ((_Row = ReadRow()) != null)
            {
                if (_IsFirstRow && FirstRowHasHeader)
                {
                    foreach (string _Name in _Row)
                    {
                        string _ColumnName = _Name.Trim() == "" || _DataTable.Columns.Contains(_Name.Trim()) ? "Column" + (_DataTable.Columns.Count + 1) : _Name.Trim();
                        _DataTable.Columns.Add(_ColumnName, typeof(string));
                    }
                    _IsFirstRow = false;
                    continue;
                }
                _IsFirstRow = false;

                while (_DataTable.Columns.Count < _Row.Count)
                {
                    _DataTable.Columns.Add("Column" + (_DataTable.Columns.Count + 1), typeof(string));
                }

                DataRow _DataRow = _DataTable.NewRow();
                for (int i = 0; i < _Row.Count; i++)
                {
                    _DataRow[i] = _Row[i];
                }
                _DataTable.Rows.Add(_DataRow);
            }

            return _DataTable;
        }

        /// <summary>
        /// The fields of the next row, null at the end; empty lines are skipped.
        /// </summary>
        private List<string> ReadRow()
        {
            int _Char;
            while ((_Char = private_TextReader.Peek()) == '\r' || _Char == '\n')
            {
                private_TextReader.Read();
            }
            if (_Char == -1)
            {
                return null;
            }

            List<string> _Fields = new List<string>();
            StringBuilder _Field = new StringBuilder();
            bool _InQuotes = false;
            bool _WasQuoted = false;

            while ((_Char = private_TextReader.Read()) != -1)
            {
                char c = (char)_Char;

                if (_InQuotes)
                {
                    if (c == '"')
                    {
                        if (private_TextReader.Peek() == '"')
                        {
                            _Field.Append('"');
                            private_TextReader.Read();
                        }
                        else
                        {
                            _InQuotes = false;
                        }
                    }
                    else
                    {
                        _Field.Append(c);
                    }
                }
                else if (c == '"' && !_WasQuoted && _Field.ToString().Trim() == "")
                {
                    _InQuotes = true;
                    _WasQuoted = true;
                    _Field.Clear();
                }
                else if (c == ColumnDelimiter)
                {
                    _Fields.Add(_Field.ToString());
                    _Field.Clear();
                    _WasQuoted = false;
                }
                else if (c == '\r' || c == '\n')
                {
                    if (c == '\r' && private_TextReader.Peek() == '\n')
                    {
                        private_TextReader.Read();
                    }
                    break;
                }
                else if (!_WasQuoted)
                {
                    _Field.Append(c);
                }
            }

            _Fields.Add(_Field.ToString());
            return _Fields;
        }

        public void Dispose()
        {
            if (private_TextReader != null)
            {
                private_TextReader.Dispose();
                private_TextReader = null;
            }
        }
    }
}
