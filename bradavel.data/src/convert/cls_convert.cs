/*
 * Converts between DataTable rows, delimited text, string lists and typed object lists, and maps
 * connection type names to enum values. Each method builds a fresh result from its arguments
 * alone, and the class keeps no state, so the methods can be called in any order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace bradavel.data.convert
{public class clsConvert{public List<string> GetListFromDataTable(System.Data.DataTable _DataTable, string _Column = ""){List<string> local_list = new List<string>();
// With a column name, each row contributes that column's text; with the default empty name, the
// first column is used. In a CSV file the first line supplies the column names, each suffixed with
// its position, so headers Name,Name become Name0 and Name1 and never collide.
foreach (System.Data.DataRow row in _DataTable.Rows){if (_Column != ""){if (row[_Column] != null){local_list.Add(row[_Column].ToString());}}else{local_list.Add(row[0].ToString());}}return local_list;}public System.Data.DataTable GetDataTableFromCSV(string _Path, char _SplitChar){System.Data.DataTable local_table = new System.Data.DataTable();
using (StreamReader sr = new StreamReader(_Path))
{string[] headers = sr.ReadLine().Split(_SplitChar);
int count = 0;
foreach (string header in headers){local_table.Columns.Add(header + count);count += 1;}while (!sr.EndOfStream){System.Data.DataRow row = local_table.NewRow();
// Each later line becomes one row whose split fields fill the string-typed columns in order; a
// line with more fields than headers throws.
row.ItemArray = sr.ReadLine().Split(_SplitChar);
local_table.Rows.Add(row);}}return local_table;}public List<string> ConvertStringArrayToList(string[] _StringArray){List<string> local_List = new List<string>();
foreach (string str in _StringArray){local_List.Add(str);}return local_List;}public string ConvertListToString(List<string> _StringList, char _Delimiter, bool _WithSpace){string local_string = "";
string local_space = "";
// Each item is followed by the delimiter and the optional space, then both ends are trimmed and
// trailing delimiters are cut: [a, b] with ',' and a space gives "a, b, ", then "a, b,", then "a,
// b".
if (_WithSpace){local_space = " ";}foreach (string str in _StringList){local_string += str.ToString() + _Delimiter + local_space;}local_string = local_string.Trim().TrimEnd(_Delimiter);
return local_string;}public List<string> GetListFromString(string _String, char _Delimiter){List<string> local_List = new List<string>();
string[] items = _String.Split(_Delimiter);
foreach (string item in items){local_List.Add(item);}return local_List;}public System.Data.DataTable GetDataTable<T>(List<T> _Items){System.Data.DataTable dataTable = new System.Data.DataTable(typeof(T).Name);
PropertyInfo[] Props = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance);
// Creates one column per public instance property, typed as that property, and one row per item,
// with values read in the same property order.
foreach (var prop in Props){dataTable.Columns.Add(prop.Name, prop.PropertyType);}foreach (T item in _Items){var values = new object[Props.Length];
// Names match exactly and case-sensitively; any unmatched string, including null, falls back to
// SQLServer.
for (var i = 0; i < Props.Length; i++){values[i] = Props[i].GetValue(item, null);}dataTable.Rows.Add(values);}return dataTable;}public bradavel.data.enums.clsEnums.ConnectionTypes GetConnectionType(string _ConnectionType){if (_ConnectionType == "SQLServer"){return bradavel.data.enums.clsEnums.ConnectionTypes.SQLServer;}else if (_ConnectionType == "MySQL"){return bradavel.data.enums.clsEnums.ConnectionTypes.MySQL;}else if (_ConnectionType == "SQLCE"){return bradavel.data.enums.clsEnums.ConnectionTypes.SQLCE;}else if (_ConnectionType == "SQLAzure"){return bradavel.data.enums.clsEnums.ConnectionTypes.SQLAzure;}else if (_ConnectionType == "ORACLE"){return bradavel.data.enums.clsEnums.ConnectionTypes.ORACLE;}else if (_ConnectionType == "XMLFile"){return bradavel.data.enums.clsEnums.ConnectionTypes.XMLFile;}else if (_ConnectionType == "TCPIP"){return bradavel.data.enums.clsEnums.ConnectionTypes.TCPIP;}else if (_ConnectionType == "Webservice"){return bradavel.data.enums.clsEnums.ConnectionTypes.Webservice;}else if (_ConnectionType == "ProxyData"){return bradavel.data.enums.clsEnums.ConnectionTypes.ProxyData;}else if (_ConnectionType == "none"){return bradavel.data.enums.clsEnums.ConnectionTypes.none;}else if (_ConnectionType == "FileSystem"){return bradavel.data.enums.clsEnums.ConnectionTypes.FileSystem;}else if (_ConnectionType == "INI"){return bradavel.data.enums.clsEnums.ConnectionTypes.INI;}else if (_ConnectionType == "OBDC"){return bradavel.data.enums.clsEnums.ConnectionTypes.OBDC;}return bradavel.data.enums.clsEnums.ConnectionTypes.SQLServer;}}
}
