using System;
using System.Data;
using System.Globalization;
using System.Text;
using System.Xml;

namespace bradavel.foundation.office.excel
{
    public class clsExcel
    {
        public clsExcel()
        {
        }

        /// <summary>
        /// Writes the tables of _DataSet as an Excel workbook in XML form (SpreadsheetML 2003,
        /// which Excel and LibreOffice open) to _PathFile + ".xls" and returns that path. Each
        /// table becomes a worksheet with the column names in the first row; a workbook with one
        /// table takes _WorksheetName as the sheet name.
        /// </summary>
        public string GenerateExcelFromXML(string _PathFile, DataSet _DataSet, string _WorksheetName)
        {
            string _ExcelPathFile = _PathFile + ".xls";
            const string _ss = "urn:schemas-microsoft-com:office:spreadsheet";

            XmlWriterSettings _XmlWriterSettings = new XmlWriterSettings();
            _XmlWriterSettings.Indent = true;
            _XmlWriterSettings.Encoding = new UTF8Encoding(false);

            using (XmlWriter _XmlWriter = XmlWriter.Create(_ExcelPathFile, _XmlWriterSettings))
            {
                _XmlWriter.WriteStartDocument();
                _XmlWriter.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                _XmlWriter.WriteStartElement("Workbook", _ss);
                _XmlWriter.WriteAttributeString("xmlns", "ss", null, _ss);

                // Date cells need a date format, or Excel shows them as numbers.
                _XmlWriter.WriteStartElement("Styles", _ss);
                _XmlWriter.WriteStartElement("Style", _ss);
                _XmlWriter.WriteAttributeString("ID", _ss, "DateTime");
                _XmlWriter.WriteStartElement("NumberFormat", _ss);
                _XmlWriter.WriteAttributeString("Format", _ss, "General Date");
                _XmlWriter.WriteEndElement();
                _XmlWriter.WriteEndElement();
                _XmlWriter.WriteEndElement();

                foreach (DataTable _DataTable in _DataSet.Tables)
                {
                    // Sheet names are at most 31 characters long.
                    string _SheetName = _DataSet.Tables.Count == 1 && !string.IsNullOrEmpty(_WorksheetName) ? _WorksheetName : _DataTable.TableName;
                    _XmlWriter.WriteStartElement("Worksheet", _ss);
                    _XmlWriter.WriteAttributeString("Name", _ss, _SheetName.Length > 31 ? _SheetName.Substring(0, 31) : _SheetName);
                    _XmlWriter.WriteStartElement("Table", _ss);

                    _XmlWriter.WriteStartElement("Row", _ss);
                    foreach (DataColumn _DataColumn in _DataTable.Columns)
                    {
                        WriteCell(_XmlWriter, _ss, "String", _DataColumn.ColumnName);
                    }
                    _XmlWriter.WriteEndElement();

                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        _XmlWriter.WriteStartElement("Row", _ss);
                        foreach (DataColumn _DataColumn in _DataTable.Columns)
                        {
                            object _Value = _DataRow[_DataColumn];
                            if (_Value == DBNull.Value)
                            {
                                WriteCell(_XmlWriter, _ss, "String", "");
                            }
                            else if (_Value is DateTime)
                            {
                                WriteCell(_XmlWriter, _ss, "DateTime", new datetime.clsDateTime().GetSQLDateTime((DateTime)_Value));
                            }
                            else if (_Value is bool)
                            {
                                WriteCell(_XmlWriter, _ss, "Boolean", new convert.clsConvert().ToString((bool)_Value));
                            }
                            else if (_Value is byte || _Value is short || _Value is int || _Value is long || _Value is float || _Value is double || _Value is decimal)
                            {
                                WriteCell(_XmlWriter, _ss, "Number", Convert.ToString(_Value, CultureInfo.InvariantCulture));
                            }
                            else
                            {
                                WriteCell(_XmlWriter, _ss, "String", _Value.ToString());
                            }
                        }
                        _XmlWriter.WriteEndElement();
                    }

                    _XmlWriter.WriteEndElement();
                    _XmlWriter.WriteEndElement();
                }

                _XmlWriter.WriteEndElement();
                _XmlWriter.WriteEndDocument();
            }

            return _ExcelPathFile;
        }

        private void WriteCell(XmlWriter _XmlWriter, string _ss, string _Type, string _Value)
        {
            _XmlWriter.WriteStartElement("Cell", _ss);
            if (_Type == "DateTime")
            {
                _XmlWriter.WriteAttributeString("StyleID", _ss, "DateTime");
            }
            _XmlWriter.WriteStartElement("Data", _ss);
            _XmlWriter.WriteAttributeString("Type", _ss, _Type);
            _XmlWriter.WriteString(_Value);
            _XmlWriter.WriteEndElement();
            _XmlWriter.WriteEndElement();
        }
    }
}
