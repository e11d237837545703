/*
 * Builds Infragistics ValueList objects: one from the member names of the GridTemplates enum, and
 * one from the data-types table read through the current data connection in bradavel.data.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using bradavel.windows.enums;

namespace bradavel.windows.valuelists
{
    public class clsValueLists
    {
        #region constructors

            public clsValueLists()
            {
            }

        #endregion

        #region methods

            /// <summary>
            /// Each member name, wrapped in braces like "{Name}", is both the value and the display
            /// text; an enum with no members yields null, not an empty list.
            /// </summary>
            public ValueList GetGridTemplates()
            {
                ValueList VLgridTemplates = new ValueList();

                foreach (clsEnums.GridTemplates ev in Enum.GetValues(typeof(clsEnums.GridTemplates)))
                {
                    VLgridTemplates.ValueListItems.Add("{" + ev.ToString() + "}", "{" + ev.ToString() + "}");
                }

                if (VLgridTemplates.ValueListItems.Count == 0)
                {
                    return null;
                }
                else
                {
                    return VLgridTemplates;
                }

            }

            /// <summary>
            /// Returns null when there is no current data connection, while an empty table yields
            /// an empty ValueList.
            /// </summary>
            public ValueList GetDataTypes()
            {
                if (bradavel.data._Variables.current_clsData == null)
                {
                    return null;
                }

                string sSQL = "";
                ValueList ValueLists = new ValueList();

                sSQL = " SELECT " + bradavel.data._Variables.static_attribute_DataTypes_ID + ", " + bradavel.data._Variables.static_attribute_DataTypes_DataType + " " + Environment.NewLine;
                // Database, schema and table names lose any brackets and are re-wrapped, so names
                // stored with or without brackets give the same single-bracketed FROM clause.
                sSQL = sSQL + "FROM [" + bradavel.data._Variables.current_clsData.GetDatabase(bradavel.data._Variables.static_Database).Replace("[", "").Replace("]", "") + "].[" + bradavel.data._Variables.static_Schema_sys.Replace("[", "").Replace("]", "") + "].[" + bradavel.data._Variables.static_table_DataTypes.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                foreach (System.Data.DataRow row in bradavel.data._Variables.current_clsData.GetDataTable(sSQL).Rows)
                {
                    // Columns are looked up by name without brackets; the ID becomes the integer
                    // value and DataType the display text, and an ID that Convert.ToInt32 cannot
                    // parse throws FormatException.
                    ValueLists.ValueListItems.Add(Convert.ToInt32(row[bradavel.data._Variables.static_attribute_DataTypes_ID.Replace("[", "").Replace("]", "")].ToString()), row[bradavel.data._Variables.static_attribute_DataTypes_DataType.Replace("[", "").Replace("]", "")].ToString());
                }

                return ValueLists;
             }

        #endregion
    }
}
