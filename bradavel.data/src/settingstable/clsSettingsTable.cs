/*
 * Caches a database settings table of type, key, value and description columns in a DataTable and
 * answers lookups by filtering one shared DataView over it. Initialize loads the table through
 * clsData and must run, directly or through the five-argument constructor, before KeyExists,
 * GetSetting or WriteSetting, since those set RowFilter on the view it creates. WriteSetting
 * builds INSERT or UPDATE SQL text, escaping quotes in each value, and runs it through the same
 * clsData. Each lookup leaves its filter on the view.
 */
using System;

using System.Data;
using System.ServiceModel;

using bradavel.foundation;
using bradavel.languages.foundation;

namespace bradavel.data.settingstable
{
    public class clsSettingsTable
    {
        public System.Data.DataTable return_DataTable_Settings;
        public System.Data.DataView return_DataView_Settings;
        
        public clsData input_clsData;

        public bool return_IsInitialized = false;

        public string input_Database = "";
        public string input_Schema = "";
        public string input_Table = "";

        /// <summary>
        /// Column names keep SQL Server brackets for the SQL text; the lookups strip every bracket
        /// to get the DataView column name, so [Key] becomes Key.
        /// </summary>
        public string input_Column_ID = "[ID]";
        public string input_Column_Type = "[Type]";
        public string input_Column_Key = "[Key]";
        public string input_Column_Value = "[Value]";
        public string input_Column_Description = "[Description]";

        private clsLanguages private_clsLanguages = new clsLanguages();

        #region Construction
        public clsSettingsTable(clsData _clsData)
        {
            input_clsData = _clsData;
        }
        public clsSettingsTable(clsData _clsData, string _Database, string _Schema, string _Table)
        {
            input_clsData = _clsData;
            input_Database = _Database;
            input_Schema = _Schema;
            input_Table = _Table;
        }
        public clsSettingsTable(clsData _clsData, string _Database, string _Schema, string _Table, bool _WithInitialize)
        {
            input_clsData = _clsData;
            input_Database = _Database;
            input_Schema = _Schema;
            input_Table = _Table;

            if (_WithInitialize)
            {
                Initialize(true);
            }
        }
        
        #endregion

        /// <summary>
        /// Doubles each single quote so a value stays one literal in both SQL text and RowFilter
        /// expressions, e.g. it's becomes it''s; null stays null and concatenates as nothing.
        /// </summary>
        private static string EscapeQuotes(string _Text)
        {
            return _Text == null ? null : _Text.Replace("'", "''");
        }

        public void Initialize(bool _ForceReload)
        {
            string _Query = "";

            // Queries only when nothing is loaded yet or a reload is forced; a reload also
            // replaces the view, dropping any RowFilter set earlier.
            if (return_DataTable_Settings == null || _ForceReload)
            {
                _Query = " SELECT * " + System.Environment.NewLine;
                _Query += "FROM " + input_Database + "." + input_Schema + "." + input_Table + " " + System.Environment.NewLine;

                // The loaded table is named schema.table, without the database part.
                return_DataTable_Settings = input_clsData.GetDataTable(_Query, input_Schema + "." + input_Table);
                return_DataView_Settings = new DataView(return_DataTable_Settings);
            }
        }

        public bool KeyExists(string _Key)
        {
            return_DataView_Settings.RowFilter = input_Column_Key.Replace("[", "").Replace("]", "") + " = '" + EscapeQuotes(_Key) + "'";

            // Duplicate keys still count as existing; only an empty match returns false.
            if (return_DataView_Settings.Count == 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        public void WriteSetting(string _Type, string _Key, object _Value)
        {
            string _Query = "";
            // _Value must not be null, since both branches call ToString on it. A new key is
            // inserted and the cache reloaded, so the next KeyExists sees it.
            if (!KeyExists(_Key))
            {
                string description = private_clsLanguages.GetText("clsSettingsTable.WriteSetting.InsertedBy", bradavel.foundation._Variables.static_LanguageNamespace, "inserted by") + " " + bradavel.foundation._Variables.static_Name + " " + private_clsLanguages.GetText("clsSettingsTable.WriteSetting.At", bradavel.foundation._Variables.static_LanguageNamespace, "at") + " " + DateTime.Now.ToString();

                // INSERT ... SELECT with literal columns adds one row; the description records the
                // localized action, static_Name and the current local time.
                _Query = " INSERT INTO " + input_Database + "." + input_Schema + "." + input_Table + " (" + input_Column_Type + ", " + System.Environment.NewLine;
                _Query += "                                                                             " + input_Column_Key + ", " + System.Environment.NewLine;
                _Query += "                                                                             " + input_Column_Value + ", " + System.Environment.NewLine;
                _Query += "                                                                             " + input_Column_Description + ") " + System.Environment.NewLine;
                _Query += "SELECT '" + EscapeQuotes(_Type) + "'                 AS " + input_Column_Type + ", " + System.Environment.NewLine;
                _Query += "       '" + EscapeQuotes(_Key) + "'                  AS " + input_Column_Key + ", " + System.Environment.NewLine;
                _Query += "       '" + EscapeQuotes(_Value.ToString()) + "'     AS " + input_Column_Value + ", " + System.Environment.NewLine;
                _Query += "       '" + EscapeQuotes(description) + "'          AS " + input_Column_Description + " " + System.Environment.NewLine;

                input_clsData.ExecuteQuery(_Query);
                Initialize(true);
            }
            else
            {
                string description = private_clsLanguages.GetText("clsSettingsTable.WriteSetting.UpdatedBy", bradavel.foundation._Variables.static_LanguageNamespace, "updated by") + " " + bradavel.foundation._Variables.static_Name + " " + private_clsLanguages.GetText("clsSettingsTable.WriteSetting.At", bradavel.foundation._Variables.static_LanguageNamespace, "at") + " " + DateTime.Now.ToString();

                // The WHERE matches the key alone, so every row with that key is updated, Type
                // included. The cache is not reloaded, so GetSetting keeps returning the old value
                // until Initialize(true) runs.
                _Query = " UPDATE " + input_Database + "." + input_Schema + "." + input_Table + " " + System.Environment.NewLine;
                _Query += "SET " + input_Column_Type + "        = '" + EscapeQuotes(_Type) + "', " + System.Environment.NewLine;
                _Query += "    " + input_Column_Value + "       = '" + EscapeQuotes(_Value.ToString()) + "', " + System.Environment.NewLine;
                _Query += "    " + input_Column_Description + " = '" + EscapeQuotes(description) + "' " + System.Environment.NewLine;
                _Query += "WHERE " + input_Column_Key + " = '" + EscapeQuotes(_Key) + "' " + System.Environment.NewLine;

                input_clsData.ExecuteQuery(_Query);
            }
        }

        public string GetSetting(string _Key)
        {
            return_DataView_Settings.RowFilter = input_Column_Key.Replace("[", "").Replace("]", "") + " = '" + EscapeQuotes(_Key) + "'";

            // Returns the value only when exactly one row has the key; no match and duplicate keys
            // both yield an empty string, the same as a stored empty value.
            if (return_DataView_Settings.Count == 1)
            {
                return return_DataView_Settings[0][input_Column_Value.Replace("[", "").Replace("]", "")].ToString();
            }
            return "";
        }
        public string GetSetting(string _Type, string _Key)
        {
            // Like the key-only lookup, but a row must match both key and type, so a key stored
            // under another type yields an empty string.
            return_DataView_Settings.RowFilter = input_Column_Key.Replace("[", "").Replace("]", "") + " = '" + EscapeQuotes(_Key) + "' AND " + input_Column_Type.Replace("[", "").Replace("]", "") + " = '" + EscapeQuotes(_Type) + "'";

            if (return_DataView_Settings.Count == 1)
            {
                return return_DataView_Settings[0][input_Column_Value.Replace("[", "").Replace("]", "")].ToString();
            }
            return "";

        }
     }
}
