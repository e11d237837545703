/*
 * Loads a parent record, its detail rows, detail key definitions, data types and per-culture key
 * texts and allowed values through input_clsData into DataTables, each paired with a DataView, and
 * answers lookups by detail key name or ID against them. Callers set the database, schema, table
 * and column fields and input_clsData, then call Initialize before any lookup. The lookup methods
 * set RowFilter on the shared views, so a filter stays in place until a later call replaces or
 * clears it. SaveData writes the detail rows back and deletes the parent's stored details that no
 * longer appear in the table.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace bradavel.data.detailtables
{
    public class clsDetailTables
    {
        #region public Tables/Views
        /// <summary>
        /// Each table is filled by Initialize and wrapped by the DataView beneath it; GetDetails
        /// and the key lookups change these views' RowFilter, so code reading a view directly sees
        /// whatever filter the last lookup left.
        /// </summary>
        public DataTable return_DataTable_DataTypes = null;
        public DataView return_DataView_DataTypes = null;

        public DataTable return_DataTable_Parent = null;
        public DataView return_DataView_Parent = null;

        public DataTable return_DataTable_Details = null;
        public DataView return_DataView_Details = null;
        
        public DataTable return_DataTable_DetailKeys = null;
        public DataView return_DataView_DetailKeys = null;

        public DataTable return_DataTable_DetailKeyTexts = null;
        public DataView return_DataView_DetailKeyTexts = null;

        public DataTable return_DataTable_DetailKeyValues = null;
        public DataView return_DataView_DetailKeyValues = null;

        /// <summary>
        /// Runs every query and write in this class, so it must be set, by a constructor or
        /// directly, before Initialize, SaveData or Reload_Details_Table.
        /// </summary>
        public clsData input_clsData = null;
        #endregion public Tables/Views





        /// <summary>
        /// Set only at the end of Initialize, after every table load has returned.
        /// </summary>
        public bool return_IsInitialized = false;

        /// <summary>
        /// Selects which rows of the texts and values tables Initialize loads; the constructors
        /// overwrite this default.
        /// </summary>
        public string input_Culture = System.Globalization.CultureInfo.CurrentCulture.Name;
        /// <summary>
        /// With 0 the parent query loads every parent row and SaveData skips its delete step, while
        /// the details query still filters on FK_Parent = 0.
        /// </summary>
        public int input_ParentID = 0;

        /// <summary>
        /// Joined as database.schema.table in every query and also substituted for the {database}
        /// placeholder in dynamic value queries.
        /// </summary>
        public string input_Database = "";

        /// <summary>
        /// Applies to the Details, DetailKeys, DetailKeyTexts and DetailKeyValues tables; data
        /// types and parent have their own schema fields.
        /// </summary>
        public string input_Schema = "";

        public string input_DataTypes_Schema = "";
        /// <summary>
        /// Column names carry square brackets for SQL; wherever one is used as a DataTable column
        /// or in a RowFilter the brackets are stripped, so each should be written as [Name].
        /// </summary>
        public string input_DataTypes_Table = "[DataTypes]";
        public string input_DataTypes_Column_ID = "[ID]";
        public string input_DataTypes_Column_DataType = "[DataType]";
        public string input_DataTypes_Column_Description = "[Description]";


        public string input_Parent_Schema = "";
        public string input_Parent_Table = "";
        public string input_Parent_Column_ID = "[ID]";
        public string input_Parent_Column_Text = "";
        public string input_Parent_Column_Description = "[Description]";



        /// <summary>
        /// A key may own several detail rows for one parent; GetDetailValue joins their values.
        /// </summary>
        public string input_Details_Table = "[Details]";
        public string input_Details_Column_ID = "[ID]";
        public string input_Details_Column_FK_Parent = "[FK_Parent]";
        public string input_Details_Column_FK_DetailKey = "[FK_DetailKey]";
        public string input_Details_Column_Value = "[Value]";
        public string input_Details_Column_Filter01 = "[Filter01]";
        public string input_Details_Column_Filter02 = "[Filter02]";
        public string input_Details_Column_Filter03 = "[Filter03]";
        public string input_Details_Column_Filter04 = "[Filter04]";
        public string input_Details_Column_Filter05 = "[Filter05]";
        public string input_Details_Column_Order = "[Order]";
        public string input_Details_Column_Description = "[Description]";


        public string input_DetailKeys_Table = "[DetailKeys]";
        public string input_DetailKeys_Column_ID = "[ID]";
        public string input_DetailKeys_Column_FK_DataType = "[FK_DataType]";
        public string input_DetailKeys_Column_Key = "[Key]";
        public string input_DetailKeys_Column_Order = "[Order]";
        public string input_DetailKeys_Column_Template = "[Template]";
        public string input_DetailKeys_Column_IsMandatory = "[IsMandatory]";
        public string input_DetailKeys_Column_IsMultiple = "[IsMultiple]";
        public string input_DetailKeys_Column_IsMultiline = "[IsMultiline]";
        public string input_DetailKeys_Column_IsShown = "[IsShown]";
        public string input_DetailKeys_Column_IsLocked = "[IsLocked]";
        public string input_DetailKeys_Column_DefaultValue = "[DefaultValue]";
        public string input_DetailKeys_Column_Description = "[Description]";


        public string input_DetailKeyTexts_Table = "[DetailKeyTexts]";
        public string input_DetailKeyTexts_Column_ID = "[ID]";
        public string input_DetailKeyTexts_Column_FK_DetailKey = "[FK_DetailKey]";
        public string input_DetailKeyTexts_Column_CultureInfo = "[CultureInfo]";
        public string input_DetailKeyTexts_Column_Text = "[Text]";

        public string input_DetailKeyValues_Table = "[DetailKeyValues]";
        public string input_DetailKeyValues_Column_ID = "[ID]";
        public string input_DetailKeyValues_Column_FK_DetailKey = "[FK_DetailKey]";
        public string input_DetailKeyValues_Column_CultureInfo = "[CultureInfo]";
        public string input_DetailKeyValues_Column_Value = "[Value]";
        public string input_DetailKeyValues_Column_Key = "[Key]";

        /// <summary>
        /// Leaves input_clsData null, so it must be assigned before Initialize.
        /// </summary>
        public clsDetailTables(string _Culture)
        {
            input_Culture = _Culture;
        }

        public clsDetailTables(clsData _clsData, string _Culture)
        {
            input_clsData = _clsData;
            input_Culture = _Culture;
        }


        /// <summary>
        /// Also fixes the parent whose record and detail rows Initialize and Reload_Details_Table
        /// load.
        /// </summary>
        public clsDetailTables(clsData _clsData, string _Culture, int _ParentID)
        {
            input_clsData = _clsData;
            input_Culture = _Culture;
            input_ParentID = _ParentID;
        }


        /// <summary>
        /// Loads each table only when it is still null or _ForceReload is true, so repeated calls
        /// without the flag keep existing tables and their views.
        /// </summary>
        public void Initialize(bool _ForceReload)
        {
            string l_SQL = "";
            // Doubles single quotes so the culture can sit inside an SQL string literal; a null
            // culture becomes an empty string.
            string l_Culture = (input_Culture ?? "").Replace("'", "''");



            #region DataTypes

            if (return_DataTable_DataTypes == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_DataTypes_Schema + "." + input_DataTypes_Table + " " + Environment.NewLine;
                return_DataTable_DataTypes = input_clsData.GetDataTable(l_SQL, input_DataTypes_Table);
                return_DataView_DataTypes = new DataView(return_DataTable_DataTypes);
            }
            #endregion DataTypes

            #region Parent

            if (return_DataTable_Parent == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Parent_Schema + "." + input_Parent_Table + " " + Environment.NewLine;

                // Without a parent ID every parent row is loaded, and GetParentValue reads only
                // the first.
                if (input_ParentID != 0)
                    l_SQL = l_SQL + "WHERE " + input_Parent_Column_ID + " = " + input_ParentID +" " +  Environment.NewLine;


                return_DataTable_Parent = input_clsData.GetDataTable(l_SQL, input_Parent_Table);
                return_DataView_Parent = new DataView(return_DataTable_Parent);
            }
            #endregion Parent



            #region Details

            if (return_DataTable_Details == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_Details_Table + " " + Environment.NewLine;
                l_SQL = l_SQL + "WHERE " + input_Details_Column_FK_Parent + " = " + input_ParentID + " " + Environment.NewLine;
                // Orders rows by the Order column so the view and the tables copied from it keep
                // that order.
                l_SQL = l_SQL + "ORDER BY " + input_Details_Column_Order + " " + Environment.NewLine;
                return_DataTable_Details = input_clsData.GetDataTable(l_SQL, input_Details_Table, true);
                return_DataView_Details = new DataView(return_DataTable_Details);
            }
            #endregion Details

            #region DetailKeys

            if (return_DataTable_DetailKeys == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_DetailKeys_Table + " " + Environment.NewLine;
                l_SQL = l_SQL + "ORDER BY " + input_DetailKeys_Column_Order + " " + Environment.NewLine;
                return_DataTable_DetailKeys = input_clsData.GetDataTable(l_SQL, input_DetailKeys_Table);
                return_DataView_DetailKeys = new DataView(return_DataTable_DetailKeys);
            }
            #endregion DetailKeys

            #region DetailKeyTexts

            if (return_DataTable_DetailKeyTexts == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_DetailKeyTexts_Table + " " + Environment.NewLine;
                // Only texts for the current culture are loaded, so GetDetailKeyText finds nothing
                // for keys lacking a text in it.
                l_SQL = l_SQL + "WHERE " + input_DetailKeyTexts_Column_CultureInfo + " = '" + l_Culture + "' " + Environment.NewLine;
                return_DataTable_DetailKeyTexts = input_clsData.GetDataTable(l_SQL, input_DetailKeyTexts_Table);
                return_DataView_DetailKeyTexts = new DataView(return_DataTable_DetailKeyTexts);
            }
            #endregion DetailKeyTexts


            #region DetailKeyValues

            if (return_DataTable_DetailKeyValues == null || _ForceReload)
            {
                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_DetailKeyValues_Table + " " + Environment.NewLine;
                l_SQL = l_SQL + "WHERE " + input_DetailKeyValues_Column_CultureInfo + "     = '" + l_Culture + "' " + Environment.NewLine;
                // Loads the fixed values, that is rows whose Value does not start with {SELECT;
                // rows that do hold a query producing values and are handled below.
                l_SQL = l_SQL + "AND   LEFT(" + input_DetailKeyValues_Column_Value + ", 7) != '{SELECT' " + Environment.NewLine;
                return_DataTable_DetailKeyValues = input_clsData.GetDataTable(l_SQL, input_DetailKeyValues_Table);                
                // l_max starts at the largest loaded ID so generated rows get IDs above it; with
                // IDs up to 40, generated rows get 41, 42 and so on, and with no fixed rows they
                // start at 1.
                int l_max = 0;

                if (return_DataTable_DetailKeyValues.Rows.Count > 0)
                    l_max = Convert.ToInt32(return_DataTable_DetailKeyValues.Compute("max(" + input_DetailKeyValues_Column_ID.Replace("[", "").Replace("]","") + ")",string.Empty));

                l_SQL = " SELECT * " + Environment.NewLine;
                l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_DetailKeyValues_Table + " " + Environment.NewLine;
                l_SQL = l_SQL + "WHERE LEFT(" + input_DetailKeyValues_Column_Value + ", 7) = '{SELECT' " + Environment.NewLine;
                // These query rows are selected without a culture condition.
                DataTable DataTable_dynamic = input_clsData.GetDataTable(l_SQL);

                foreach (DataRow dr in DataTable_dynamic.Rows)
                {
                    // Builds the runnable query: with database Db, "{SELECT Name FROM
                    // {database}.dbo.Items}" becomes "SELECT Name FROM Db.dbo.Items"; every brace
                    // in the text is removed, not just the outer pair.
                    string t_SQL = dr[input_DetailKeyValues_Column_Value.Replace("[","").Replace("]","")].ToString().Replace("{database}", input_Database).Replace("{", "").Replace("}", "");
                    DataTable dt = input_clsData.GetDataTable(t_SQL);

                    foreach (DataRow drvalue in dt.Rows)
                    {
                        l_max = l_max + 1;
                        // The first column of each result row becomes both Value and Key; the
                        // positional values must match the table's column order, and the added
                        // rows exist only in memory, not in the database.
                        return_DataTable_DetailKeyValues.Rows.Add(l_max, dr[input_DetailKeyValues_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ToString(), input_Culture, drvalue[0].ToString(), drvalue[0].ToString());
                    }
                }
                return_DataView_DetailKeyValues = new DataView(return_DataTable_DetailKeyValues);
            }
            #endregion DetailKeyValues



            return_IsInitialized = true;

        }



        /// <summary>
        /// Writes the details table through WriteDataTableToSQL and replaces it with the returned
        /// table, so the ID list below is read from that table.
        /// </summary>
        public void SaveData()
        {
            string l_SQL = "";


            DataTable dt = input_clsData.WriteDataTableToSQL(return_DataTable_Details, input_Database, input_Schema, input_Details_Table, false, false, false, null);

            return_DataTable_Details = dt;
            return_DataView_Details = new DataView(return_DataTable_Details);

            string l_IDS = "";

            // Rows marked deleted are left out of the kept IDs; reading their fields would throw.
            foreach (DataRow dr in return_DataTable_Details.Rows)
            {
                if (dr.RowState != DataRowState.Deleted)
                {
                    l_IDS = l_IDS + dr[input_Details_Column_ID.Replace("[","").Replace ("]","")].ToString() + ",";
                }
            }

            // With no remaining row the method returns here, so the delete step runs only when at
            // least one row is kept.
            if (l_IDS == "")
                return;

            // Drops the trailing comma, turning "5,7,9," into "5,7,9".
            l_IDS = l_IDS.Substring(0,l_IDS.Length - 1);

            // Removes the parent's stored details whose IDs are not among the kept rows; skipped
            // when no parent ID is set.
            if (input_ParentID != 0)
            {
                l_SQL = " DELETE FROM " + input_Database + "." + input_Schema + "." + input_Details_Table + " " + Environment.NewLine;
                l_SQL = l_SQL + "WHERE " + input_Details_Column_FK_Parent + " = " + input_ParentID + " " + Environment.NewLine;
                l_SQL = l_SQL + "AND   " + input_Details_Column_ID + " NOT IN (" + l_IDS + ") " + Environment.NewLine;
                input_clsData.ExecuteQuery(l_SQL);
            }
        }


        /// <summary>
        /// Reloads only the details for the current parent, replacing table and view
        /// unconditionally; this query has no ORDER BY, unlike the one in Initialize.
        /// </summary>
        public void Reload_Details_Table()
        {
            string l_SQL = "";

            l_SQL = " SELECT * " + Environment.NewLine;
            l_SQL = l_SQL + "FROM " + input_Database + "." + input_Schema + "." + input_Details_Table + " " + Environment.NewLine;
            l_SQL = l_SQL + "WHERE " + input_Details_Column_FK_Parent + " = " + input_ParentID + " " + Environment.NewLine;
            return_DataTable_Details = input_clsData.GetDataTable(l_SQL, input_Details_Table, true);
            return_DataView_Details = new DataView(return_DataTable_Details);
        }



        public DataTable GetDetails(int _DetailKeyID)
        {
            // Returns a copy of the matching rows; the filter stays on the shared details view
            // afterwards.
            return_DataView_Details.RowFilter = input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "") + " = " + _DetailKeyID.ToString() ;
            return return_DataView_Details.ToTable();
        }

        public DataTable GetDetails(string _DetailKey)
        {
            // Quotes in the key name are doubled for the filter literal; an unknown key yields an
            // empty table with the details' columns, and with several matches the first key row is
            // used.
            return_DataView_DetailKeys.RowFilter = input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "") + " = '" + (_DetailKey ?? "").Replace("'", "''") + "'";
            if (return_DataView_DetailKeys.Count == 0)
                return return_DataTable_Details.Clone();
            return_DataView_Details.RowFilter = input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "") + " = " + return_DataView_DetailKeys[0][input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
            return return_DataView_Details.ToTable();
        }

        /// <summary>
        /// Returns the single value for a key, or with several rows joins the values with the split
        /// delimiter, e.g. "a" and "b" with ";" give "a;b"; an unknown key or no detail rows give
        /// an empty string.
        /// </summary>
        public string GetDetailValue(string _DetailKey)
        {
            return_DataView_DetailKeys.RowFilter = input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "") + " = '" + (_DetailKey ?? "").Replace("'", "''") + "'";
            if (return_DataView_DetailKeys.Count == 0)
                return "";
            return_DataView_Details.RowFilter = input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "") + " = " + return_DataView_DetailKeys[0][input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
            if (return_DataView_Details.Count == 1)
            {
                return return_DataView_Details[0][input_Details_Column_Value.Replace("[", "").Replace("]", "")].ToString();
            }
            else if (return_DataView_Details.Count > 1)
            {
                string l_rs = "";

                foreach (DataRowView drv in return_DataView_Details)
                {
                    l_rs = l_rs + drv[input_Details_Column_Value.Replace("[", "").Replace("]", "")].ToString() + foundation._Variables.static_SplitDelimiter;
                }

                // Removes the last character, the delimiter appended after the final value.
                return l_rs.Substring(0,l_rs.Length - 1);
            }

            return "";
        }


        /// <summary>
        /// Reads the named column of the first row in the parent view; the name is used as given,
        /// without bracket stripping, and with no parent row indexing [0] throws.
        /// </summary>
        public string GetParentValue(string _Attribute)
        {
            return return_DataView_Parent[0][_Attribute].ToString(); 
        }

        /// <summary>
        /// Returns the loaded table itself, so changes by the caller affect the stored data types.
        /// </summary>
        public DataTable GetDataTypes()
        {
            return return_DataTable_DataTypes;
        }

        /// <summary>
        /// Returns the ID only when exactly one key row matches; none or several give 0, which the
        /// other lookups use as their not-found value.
        /// </summary>
        public int GetDetailKeyID(string _DetailKey)
        {
            return_DataView_DetailKeys.RowFilter = input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "") + " = '" + (_DetailKey ?? "").Replace("'", "''") + "'";
            if (return_DataView_DetailKeys.Count == 1)
            {
                return Convert.ToInt32(return_DataView_DetailKeys[0][input_DetailKeys_Column_ID.Replace("[","").Replace ("]","")].ToString());
            }
            else
            {
                return 0;
            }            
        }


        /// <summary>
        /// Reverse of GetDetailKeyID: the key name for exactly one matching ID, otherwise an empty
        /// string.
        /// </summary>
        public string GetDetailKey(int _DetailKeyID)
        {
            return_DataView_DetailKeys.RowFilter = input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + _DetailKeyID.ToString();
            if (return_DataView_DetailKeys.Count == 1)
            {
                return return_DataView_DetailKeys[0][input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "")].ToString();
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Scans the details table directly rather than the view, so any RowFilter has no effect;
        /// IDs are compared as strings, and true means at least one row for the key has a non-empty
        /// value.
        /// </summary>
        public bool IsDetailsValueFilled(string _DetailKey)
        {
            int l_DetailKeyID = GetDetailKeyID(_DetailKey);

            if (l_DetailKeyID != 0)
            {
                foreach (DataRow dr in return_DataTable_Details.Rows)
                {
                    if (dr[input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ToString() == l_DetailKeyID.ToString())
                    {
                        if (dr[input_Details_Column_Value.Replace("[", "").Replace("]", "")].ToString() != "")
                        {
                            return true;
                        }
                    }
                }

                return false;
            }
            else
            {
                return false;
            }
            

        }


        /// <summary>
        /// An unknown key gives ID 0, so the filter matches rows whose key reference is 0; a text
        /// is returned only when exactly one row matches, and the filter is cleared afterwards.
        /// </summary>
        public string GetDetailKeyText(string _DetailKey)
        {
            int l_DetailKeyID = GetDetailKeyID(_DetailKey);
            string l_rs = "";
            // This filter names the column FK_DetailKey literally instead of using
            // input_DetailKeyTexts_Column_FK_DetailKey.
            return_DataView_DetailKeyTexts.RowFilter = "FK_DetailKey = " + l_DetailKeyID.ToString();
            if (return_DataView_DetailKeyTexts.Count == 1)
            {
                l_rs = return_DataView_DetailKeyTexts[0][input_DetailKeyTexts_Column_Text.Replace("[", "").Replace("]", "")].ToString();
            }

            return_DataView_DetailKeyTexts.RowFilter = "";
            return l_rs;
        }

        /// <summary>
        /// Returns both the stored fixed values and those generated from query rows in Initialize,
        /// in view order; an unknown key is looked up as ID 0.
        /// </summary>
        public List<string> GetDetailKeyValues(string _DetailKey)
        {
            int l_DetailKeyID = GetDetailKeyID(_DetailKey);

            List<string> l_return = new List<string>();
            return_DataView_DetailKeyValues.RowFilter = input_DetailKeyValues_Column_FK_DetailKey.Replace("[", "").Replace("]", "") + " = " + l_DetailKeyID.ToString();


            foreach (DataRowView drv in return_DataView_DetailKeyValues)
            {
                l_return.Add(drv[input_DetailKeyValues_Column_Value.Replace("[", "").Replace("]", "")].ToString());
            }

            return_DataView_DetailKeyTexts.RowFilter = "";
            return l_return;
        }

    }
}
