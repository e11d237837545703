/*
 * Loads one row describing a process from the GetProcessVectors table-valued function and exposes
 * its columns as typed read-only properties. The constructor stores the data object and process
 * id, then calls Initialize, which builds the query from _Variables names and keeps the returned
 * DataTable. Each getter reads row 0 again on every access, looks up the column by its
 * bracket-stripped name, turns the value into text and converts it with Convert. Calling
 * Initialize again reloads the row.
 */
using System;
using bradavel.data;
using System.Data;

namespace bradavel.processing.data.process
{
    public class clsProcess
    {
        /// <summary>
        /// Resolves the database name and runs the query that fills the table below.
        /// </summary>
        private clsData private_clsData;
        /// <summary>
        /// Stays null if Initialize has not assigned it; Vector through Description fall back to ""
        /// or 0 when null, while IsLocked, IsEnabled, Order and Bottom index it directly. Every
        /// getter needs at least one row, because Rows[0] throws on an empty table.
        /// </summary>
        private DataTable private_DataTable_ProcessVectors;
        /// <summary>
        /// Written straight into the WHERE clause; as an int it formats to digits only, for example
        /// 5 gives "WHERE [ID] = 5".
        /// </summary>
        private int private_ProcessID = 0;

        public clsProcess(clsData _clsData, int _ProcessID)
        {
            this.private_clsData = _clsData;
            this.private_ProcessID = _ProcessID;
            // The query runs here, so constructing the object reaches the database.
            this.Initialize();
        }

        public string Vector
        {
            get {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    // "[Vector]" becomes the key "Vector" after both Replace calls.
                    return private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_Vector.Replace("[", "").Replace("]", "")].ToString();
                }
                else return "";
            }
        }

        public string VectorText
        {
            get
            {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    return private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_VectorText.Replace("[", "").Replace("]", "")].ToString();
                }
                else return "";
            }
        }

        public int VectorLevel
        {
            get
            {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    // A database NULL reads as DBNull, whose text is "", so NULL yields 0 rather
                    // than reaching Convert.ToInt32; "3" yields 3.
                    if (private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_VectorLevel.Replace("[", "").Replace("]", "")].ToString() != "")
                    {
                        return Convert.ToInt32(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_VectorLevel.Replace("[", "").Replace("]", "")].ToString());
                    }
                }
                return 0;
            }
        }

        public int ID
        {
            get {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    // Unlike FK_ID and VectorLevel there is no empty check, so a NULL here makes
                    // Convert.ToInt32("") throw FormatException.
                    return Convert.ToInt32(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_ID.Replace("[", "").Replace("]", "")].ToString());
                }
                else return 0;
            }
        }

        public int FK_ID
        {
            get
            {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    // Same empty-text guard as VectorLevel: a NULL FK_ID comes back as 0.
                    if (private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_FK_ID.Replace("[", "").Replace("]", "")].ToString() != "")
                    {
                        return Convert.ToInt32(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_FK_ID.Replace("[", "").Replace("]", "")].ToString());
                    }
                }
                return 0;
            }
        }


        public string Description
        {
            get
            {
                if (this.private_DataTable_ProcessVectors != null)
                {
                    return private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_Description.Replace("[", "").Replace("]", "")].ToString();
                }
                else return "";
            }
        }

        public bool IsLocked
        {
            get
            {
                // Convert.ToBoolean parses the text "True" or "False" in any case; other text such
                // as "1" throws FormatException.
                return Convert.ToBoolean(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_IsLocked.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public bool IsEnabled
        {
            get
            {
                return Convert.ToBoolean(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_IsEnabled.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public int Order
        {
            get
            {
                // Converted through its text like the other integers, with no guard for NULL.
                return Convert.ToInt32(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_Order.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public bool Bottom
        {
            get
            {
                return Convert.ToBoolean(private_DataTable_ProcessVectors.Rows[0][_Variables.static_attribute_GetProcessVectors_Bottom.Replace("[", "").Replace("]", "")].ToString());
            }
        }


        /// <summary>
        /// With GetDatabase returning D, the text becomes "SELECT * FROM
        /// D.[_processing].[GetProcessVectors] ('.', 0) WHERE [ID] = 5", and the table is requested
        /// under the names GetProcessVectors and _processing.
        /// </summary>
        public void Initialize()
        {
            string vcSQL = "";
            vcSQL = " SELECT * " + Environment.NewLine;
            vcSQL = vcSQL + "FROM " + this.private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_function_GetProcessVectors + " ('" + _Variables.static_VectorSeperator + "', 0) " + Environment.NewLine;
            // The row is chosen by filtering the function's result set on its ID column.
            vcSQL = vcSQL + "WHERE [ID] = " + (this.private_ProcessID).ToString() ;
            this.private_DataTable_ProcessVectors = this.private_clsData.GetDataTable(vcSQL, _Variables.static_function_GetProcessVectors.Replace("[", "").Replace("]", ""), _Variables.static_Schema.Replace("[", "").Replace("]", ""));
        }

    }
}
