/*
 * Loads one category by ID when constructed and exposes that category's fields and its exams.
 * Initialize runs two queries: one reads the category's row from the vector function, and one
 * reads the rows from the exams table whose category key matches. It then throws unless exactly
 * one category row came back. Every property reads from that single cached row. Column names are
 * taken from the configured attribute names with square brackets removed, because DataTable
 * columns hold bare names while the SQL uses the bracketed form.
 */
using System;
using bradavel.data;
using bradavel.foundation;
using bradavel.languages.foundation;
using System.Data;

namespace briraRo.data.category
{
    public class clsCategory
    {
        /// <summary>
        /// Set before Initialize runs, which is what lets the constructor load data straight away.
        /// </summary>
        private bradavel.data.clsData private_clsData = null;
        /// <summary>
        /// Holds exactly one row once construction succeeds; every property reads Rows[0] of it.
        /// </summary>
        private DataTable private_DataTableCategory = null;
        private DataTable private_DataTableExams = null;
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// The category ID that both queries in Initialize filter on.
        /// </summary>
        private int private_ID = 0;

        public clsCategory(bradavel.data.clsData _clsData, int _CategoryID)
        {
            this.private_clsData = _clsData;
            this.private_ID = _CategoryID;
            Initialize(true);
        }

        public string Vector
        {
            get
            {
                // The brackets are removed here because the DataTable column is named without
                // them. Looking up "[Vector]" would throw ArgumentException for an unknown column.
                return private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_Vector.Replace("[", "").Replace("]", "")].ToString();
            }
        }

        public string VectorText
        {
            get
            {
                return private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_VectorText.Replace("[", "").Replace("]", "")].ToString();
            }
        }

        public int VectorLevel
        {
            get
            {
                // Convert.ToInt32 of the text throws FormatException when the column is NULL,
                // because DBNull turns into an empty string. The same applies to ID, FK_ID and
                // Order.
                return Convert.ToInt32(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_VectorLevel.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public int ID
        {
            get
            {
                return Convert.ToInt32(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_ID.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public int FK_ID
        {
            get
            {
                return Convert.ToInt32(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_FK_ID.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public string Description
        {
            get
            {
                return private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_Description.Replace("[", "").Replace("]", "")].ToString();
            }
        }

        public bool IsLocked
        {
            get
            {
                // Convert.ToBoolean on a string accepts only "True" or "False" (in any case). Text
                // such as "1", or the empty string from a NULL, throws FormatException. The same
                // holds for IsEnabled and Bottom.
                return Convert.ToBoolean(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_IsLocked.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public bool IsEnabled
        {
            get
            {
                return Convert.ToBoolean(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_IsEnabled.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public int Order
        {
            get
            {
                return Convert.ToInt32(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_Order.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        public bool Bottom
        {
            get
            {
                return Convert.ToBoolean(private_DataTableCategory.Rows[0][_Variables.static_attribute_GetCategoriesVectors_Bottom.Replace("[", "").Replace("]", "")].ToString());
            }
        }

        /// <summary>
        /// Reads the exams table cached by Initialize rather than querying again. It is false both
        /// when that table is null and when it has no rows.
        /// </summary>
        public bool HasExams
        {
            get
            {
                if (private_DataTableExams == null)
                {
                    return false;
                }

                if (private_DataTableExams.Rows.Count == 0)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Returns the cached table itself, so changes a caller makes to it are seen by HasExams
        /// and by later calls.
        /// </summary>
        public DataTable GetExams()
        {
            return private_DataTableExams;
        }

        /// <summary>
        /// Each call re-runs both queries and replaces both cached tables.
        /// </summary>
        public void Initialize(bool _ForceReload)
        {
            string text = "";

            text =  " SELECT * " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "] ('" + _Variables.static_VectorSeperator + "', 0) " + System.Environment.NewLine;
            // The attribute name is used with its brackets here because it is SQL text. The
            // properties strip the brackets for DataTable lookups.
            text += "WHERE " + _Variables.static_attribute_GetCategoriesVectors_ID + " = " + this.private_ID.ToString() + " " + System.Environment.NewLine;

            this.private_DataTableCategory = this.private_clsData.GetDataTable(text, _Variables.static_function_GetCategoriesVectors);

            text =  " SELECT * " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] " + System.Environment.NewLine;
            // This query runs before the category checks below, so it is executed even for an ID
            // that has no category row.
            text += "WHERE " + _Variables.static_attribute_Exams_FK_Category + " = " + this.private_ID.ToString() + " " + System.Environment.NewLine;
            this.private_DataTableExams = this.private_clsData.GetDataTable(text, _Variables.static_table_Exams);

            if (this.private_DataTableCategory == null)
            {
                throw (new Exception("no data"));
            }

            // Both zero rows and more than one row are rejected, which guarantees that the Rows[0]
            // reads in the properties see the one matching category.
            if (private_DataTableCategory.Rows.Count != 1)
            {
                throw (new Exception("no rows"));
            }

        }
    }
}
