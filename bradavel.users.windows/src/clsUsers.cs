/*
 * Supplies setup data for a users grid and two lookup lists: column names to hide, starting cell
 * values, value templates, localized header texts and 0/1 choice lists. All of these are keyed by
 * attribute names from data._Variables, with square brackets stripped so they match grid column
 * keys. The column-setup methods read only static names and the language lookup.
 * GetSettingsGridValueListKey and GetPermissionsGridValueListTypes instead run SQL through the
 * clsData given to the constructor. Every method builds a new collection on each call, so a caller
 * may change a result without affecting later calls.
 */
using System;

namespace bradavel.users.windows
{
    public class clsUsers
    {
        #region private variables

        /// <summary>
        /// Set only by the constructor and used only by the two ValueList query methods, for both
        /// the database name and the query itself.
        /// </summary>
        private bradavel.data.clsData private_clsData;
        /// <summary>
        /// Created per instance; GetGridColumnsTexts uses it to resolve the header texts.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        #endregion private variables

        #region constructors and destructors

        /// <summary>
        /// Stores the given clsData as is. A null argument is accepted here and only fails, with a
        /// NullReferenceException, once a query method calls GetDatabase.
        /// </summary>
        public clsUsers(bradavel.data.clsData _clsData)
        {
            private_clsData = _clsData;
        }

        #endregion constructors and destructors

        #region methods

        /// <summary>
        /// The two lists differ only in the User column, which is included when _UserHidden is true
        /// and left out when false. Each Replace pair removes square brackets, so a name written as
        /// [User] comes back as User.
        /// </summary>
        public System.Collections.Generic.List<string> GetGridColumnsHidden(bool _UserHidden)
        {
            if(_UserHidden)
            {
                return new System.Collections.Generic.List<string>() { data._Variables.static_attribute_ID.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_GUID.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_User.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_IsOnline.Replace("[", "").Replace("]", ""),
                                                                       data._Variables.static_attribute_LastLogin.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_LastLogoff.Replace("[", "").Replace("]", ""),
                                                                       data._Variables.static_attribute_Executable.Replace("[", "").Replace("]", "")
                                                                     };
            }
            else
            {
                return new System.Collections.Generic.List<string>() { data._Variables.static_attribute_ID.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_GUID.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_IsOnline.Replace("[", "").Replace("]", ""),
                                                                       data._Variables.static_attribute_LastLogin.Replace("[", "").Replace("]", ""), 
                                                                       data._Variables.static_attribute_LastLogoff.Replace("[", "").Replace("]", ""),
                                                                       data._Variables.static_attribute_Executable.Replace("[", "").Replace("]", "")
                                                                     };
            }

        }

        /// <summary>
        /// Each array holds a column key and its starting value. IsAdmin and IsLocked both start at
        /// "0", which is one of the two entries GetGridColumnsValueLists offers for them.
        /// </summary>
        public System.Collections.Generic.List<string[]> GetGridColumnsDefaultValues()
        {
            System.Collections.Generic.List<string[]> _Result = new System.Collections.Generic.List<string[]>();

            _Result.Add(new string[] { data._Variables.static_attribute_IsAdmin.Replace("[", "").Replace("]", ""), "0" });
            _Result.Add(new string[] { data._Variables.static_attribute_IsLocked.Replace("[", "").Replace("]", ""), "0" });

            return _Result;
        }

        /// <summary>
        /// Pairs Expiry with the placeholder {date} and Password with {password}; the braces are
        /// literal characters in the returned strings.
        /// </summary>
        public System.Collections.Generic.List<string[]> GetGridColumnsTemplates()
        {
            System.Collections.Generic.List<string[]> _Result = new System.Collections.Generic.List<string[]>();

            _Result.Add(new string[] { data._Variables.static_attribute_Expiry.Replace("[", "").Replace("]", ""), "{date}" });
            _Result.Add(new string[] { data._Variables.static_attribute_Password.Replace("[", "").Replace("]", ""), "{password}" });

            return _Result;
        }

        /// <summary>
        /// Each pair holds a column key and its header text from GetText, which receives a resource
        /// key, the language namespace and an English wording as its third argument. The FK_Parent
        /// key goes with the ParentFK attribute, and Description uses the shared global.Description
        /// key rather than a table.Users one.
        /// </summary>
        public System.Collections.Generic.List<string[]> GetGridColumnsTexts()
        {
            System.Collections.Generic.List<string[]> _Result = new System.Collections.Generic.List<string[]>();

            _Result.Add(new string[] { data._Variables.static_attribute_ParentFK.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Users.column.FK_Parent", foundation._Variables.static_LanguageNamespace, "Parent") });
            _Result.Add(new string[] { data._Variables.static_attribute_User.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Users.column.User", foundation._Variables.static_LanguageNamespace, "User") });
            _Result.Add(new string[] { data._Variables.static_attribute_IsAdmin.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Users.column.IsAdmin", foundation._Variables.static_LanguageNamespace, "Administrator") });
            _Result.Add(new string[] { data._Variables.static_attribute_IsLocked.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Users.column.IsLocked", foundation._Variables.static_LanguageNamespace, "Locked") });
            _Result.Add(new string[] { data._Variables.static_attribute_Expiry.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Users.column.Expiry", foundation._Variables.static_LanguageNamespace, "Expiry") });
            _Result.Add(new string[] { data._Variables.static_attribute_Description.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description") });

            return _Result;
        }

        /// <summary>
        /// Limits IsAdmin and IsLocked to the entries 0 and 1. A fresh ValueList is made for the
        /// second column so the two keys do not refer to one shared list object.
        /// </summary>
        public bradavel.windows.controls.grids.collections.ValueListCollection GetGridColumnsValueLists()
        {
            bradavel.windows.controls.grids.collections.ValueListCollection _Result = new bradavel.windows.controls.grids.collections.ValueListCollection();

            Infragistics.Win.ValueList _List = new Infragistics.Win.ValueList();
            _List.ValueListItems.Add("0");
            _List.ValueListItems.Add("1");
            _Result.Add(data._Variables.static_attribute_IsAdmin.Replace("[", "").Replace("]", ""), _List);

            _List = new Infragistics.Win.ValueList();
            _List.ValueListItems.Add("0");
            _List.ValueListItems.Add("1");
            _Result.Add(data._Variables.static_attribute_IsLocked.Replace("[", "").Replace("]", ""), _List);

            return _Result;
        }


        /// <summary>
        /// Builds a three-part name, database.schema.table, from GetDatabase and the static names,
        /// then adds one item per returned row. DISTINCT keeps a key that appears in several rows
        /// from being listed twice, and an empty table gives an empty list.
        /// </summary>
        public Infragistics.Win.ValueList GetSettingsGridValueListKey()
        {
            string _SQL = "";
            Infragistics.Win.ValueList _Result = new Infragistics.Win.ValueList();

            _SQL  = " SELECT DISTINCT [Key] ";
            _SQL += "FROM " + private_clsData.GetDatabase(data._Variables.static_Database) + "." + data._Variables.static_Schema + "." + data._Variables.static_table_Settings + " ";

            foreach (System.Data.DataRow _DataRow in private_clsData.GetDataTable(_SQL).Rows)
            {
                _Result.ValueListItems.Add(_DataRow["Key"].ToString());
            }

            return _Result;
        }

        /// <summary>
        /// The WHERE filter allows only one value, so DISTINCT cuts the result to at most one item,
        /// the stored Type matching 'PlugIn'. If no such row exists, the list is empty.
        /// </summary>
        public Infragistics.Win.ValueList GetPermissionsGridValueListTypes()
        {
            string _SQL = "";
            Infragistics.Win.ValueList _Result = new Infragistics.Win.ValueList();

            _SQL = " SELECT DISTINCT [Type] ";
            _SQL += "FROM " + this.private_clsData.GetDatabase(data._Variables.static_Database) + "." + data._Variables.static_Schema + "." + data._Variables.static_table_Types + " ";
            _SQL += "WHERE [Type] = 'PlugIn' ";

            foreach (System.Data.DataRow _DataRow in private_clsData.GetDataTable(_SQL).Rows)
            {
                _Result.ValueListItems.Add(_DataRow["Type"].ToString());
            }

            return _Result;
        }

        #endregion methods
    }
}
