/*
 * Builds T-SQL text that reads categories, their vectors and their exams, and runs it through the
 * shared data object's GetDataTable, returning the rows as a dictionary, a list or a DataTable.
 * Every database, schema, table and function name comes from _Variables. Each name is stripped of
 * square brackets and wrapped in a single new pair, so it is quoted the same way whether or not it
 * was configured with brackets. Nothing is cached, so each property read or method call runs a new
 * query. The overloads that take a clsUser narrow the rows for non-admin users and return
 * everything for admins.
 */
using System;
using System.Collections.Generic;
using bradavel.foundation;
using bradavel.languages.foundation;
using bradavel.users.data;
using System.Data;

namespace briraRo.data.category
{
    public class clsCategories
    {
        /// <summary>
        /// Set by the constructor and used by every query, so it must be non-null before any
        /// property or method is called.
        /// </summary>
        private bradavel.data.clsData private_clsData = null;
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new clsLanguages();

        public clsCategories(bradavel.data.clsData _clsData)
        {
            this.private_clsData = _clsData;
            Initialize(true);
        }

        /// <summary>
        /// Each read runs the query again and builds a new dictionary from only the rows whose
        /// Bottom column equals 1.
        /// </summary>
        public Dictionary<int, string> CategoriesDictionary
        {
            get
            {
                string text = "";
                Dictionary<int, string> dict = new Dictionary<int, string>();

                // The columns are read by position in the loop below, so ID must stay first and
                // Vector second in this SELECT.
                text =  " SELECT " + _Variables.static_attribute_GetCategoriesVectors_ID + ", " + System.Environment.NewLine;
                text += "       " + _Variables.static_attribute_GetCategoriesVectors_Vector + " " + System.Environment.NewLine;
                // The bracket stripping and rewrapping turns both "[exam]" and "exam" into
                // "[exam]", so a configured name never ends up as "[[exam]]".
                text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "]('" + _Variables.static_VectorSeperator + "', 0) " + System.Environment.NewLine;
                text += "WHERE " + _Variables.static_attribute_GetCategoriesVectors_Bottom + " = 1";

                foreach (DataRow dr in this.private_clsData.GetDataTable(text).Rows)
                {
                    // Dictionary.Add throws ArgumentException if two rows share an ID.
                    // Convert.ToInt32 throws FormatException on non-numeric text, and a NULL ID
                    // reaches it as an empty string, which also throws.
                    dict.Add(Convert.ToInt32(dr[0].ToString()), dr[1].ToString());
                }

                return dict;
            }
        }

        /// <summary>
        /// Runs the same query as CategoriesDictionary but collects the pairs into a list.
        /// Duplicate IDs are kept, and the pairs stay in the order the database returns them, since
        /// the query has no ORDER BY.
        /// </summary>
        public List<KeyValuePair<int, string>> CategoriesList
        {
            get
            {
                string text = "";
                List<KeyValuePair<int, string>> dict = new List<KeyValuePair<int, string>>();

                text = " SELECT " + _Variables.static_attribute_GetCategoriesVectors_ID + ", " + System.Environment.NewLine;
                text += "       " + _Variables.static_attribute_GetCategoriesVectors_Vector + " " + System.Environment.NewLine;
                text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "]('" + _Variables.static_VectorSeperator + "', 0) " + System.Environment.NewLine;
                text += "WHERE " + _Variables.static_attribute_GetCategoriesVectors_Bottom + " = 1";

                foreach (DataRow dr in this.private_clsData.GetDataTable(text).Rows)
                {
                    dict.Add(new KeyValuePair<int, string>(Convert.ToInt32(dr[0].ToString()), dr[1].ToString()));
                }

                return dict;
            }
        }

        /// <summary>
        /// The inner join drops any category that has no matching row from the vector function.
        /// Rows are sorted by the vector text, and the result table is named after the categories
        /// table.
        /// </summary>
        public DataTable GetCategories()
        {
            string text = "";

            text =  " SELECT c.[ID]        AS [CategoryID], " + System.Environment.NewLine;
            text += "       c.[Category]  AS [Category], " + System.Environment.NewLine;
            text += "       cv.[Vector]   AS [CategoryVector] " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Categories.Replace("[", "").Replace("]", "") + "] c " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "] ('" + _Variables.static_VectorSeperator + "', 0) cv " + System.Environment.NewLine;
            text += "ON c.[ID] = cv.[ID] " + System.Environment.NewLine;
            text += "ORDER BY cv.[Vector] " + System.Environment.NewLine;

            return this.private_clsData.GetDataTable(text, _Variables.static_table_Categories);
        }

        /// <summary>
        /// Returns every column from the vector function, sorted by Vector. Unlike
        /// CategoriesDictionary, it does not filter on the Bottom column.
        /// </summary>
        public DataTable GetCategoriesVectors()
        {
            string text = "";

            text =  " SELECT * " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "]('" + _Variables.static_VectorSeperator + "', 0) " + System.Environment.NewLine;
            text += "ORDER BY [Vector] " + System.Environment.NewLine;

            return this.private_clsData.GetDataTable(text, _Variables.static_function_GetCategoriesVectors);
        }

        /// <summary>
        /// Returns one row per exam together with its category and vector, for every user. Because
        /// both joins are inner joins, categories without exams or without a vector row are left
        /// out.
        /// </summary>
        public DataTable GetCategoriesExams()
        {
            string text = "";

            text =  " SELECT c.[ID]        AS [CategoryID], " + System.Environment.NewLine;
            text += "       e.[ID]        AS [ExamID], " + System.Environment.NewLine;
            text += "       c.[Category]  AS [Category], " + System.Environment.NewLine;
            text += "       cv.[Vector]   AS [CategoryVector], " + System.Environment.NewLine;
            text += "       e.[Exam]      AS [Exam] " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Categories.Replace("[", "").Replace("]", "") + "] c " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "] ('" + _Variables.static_VectorSeperator + "', 0) cv " + System.Environment.NewLine;
            text += "ON c.[ID] = cv.[ID] " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] e " + System.Environment.NewLine;
            text += "ON c.[ID] = e.[FK_Category] " + System.Environment.NewLine;
            text += "ORDER BY cv.[Vector] " + System.Environment.NewLine;

            return this.private_clsData.GetDataTable(text, "CategoriesExams");
        }

        /// <summary>
        /// Same joins as the overload without parameters. The WHERE clause is added only for
        /// non-admin users, so admins get every exam.
        /// </summary>
        public DataTable GetCategoriesExams(clsUser _clsUser)
        {
            string text = "";

            text =  " SELECT c.[ID]        AS [CategoryID], " + System.Environment.NewLine;
            text += "       e.[ID]        AS [ExamID], " + System.Environment.NewLine;
            text += "       c.[Category]  AS [Category], " + System.Environment.NewLine;
            text += "       cv.[Vector]   AS [CategoryVector], " + System.Environment.NewLine;
            text += "       e.[Exam]      AS [Exam] " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Categories.Replace("[", "").Replace("]", "") + "] c " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "] ('" + _Variables.static_VectorSeperator + "', 0) cv " + System.Environment.NewLine;
            text += "ON c.[ID] = cv.[ID] " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] e " + System.Environment.NewLine;
            text += "ON c.[ID] = e.[FK_Category] " + System.Environment.NewLine;

            // A non-admin user sees an exam if it is assigned to any group the user belongs to, or
            // if it is marked IsDemo. The OR lets demo exams through even when the user has no
            // group.
            if (_clsUser.IsAdmin == false)
            {
                //only registered users
	            text += "WHERE e.[ID] IN (SELECT [FK_Exam] " + System.Environment.NewLine;
                text += "                 FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignExamsGroups.Replace("[", "").Replace("]", "") + "] aeg " + System.Environment.NewLine;
                text += "                 INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignGroupsUsers.Replace("[", "").Replace("]", "") + "] agu " + System.Environment.NewLine;
                text += "                 ON aeg.[FK_Group] = agu.[FK_Group] " + System.Environment.NewLine;
                // The user's numeric ID is written into the SQL text as its ToString value.
                text += "                 WHERE agu.[FK_User] = " + _clsUser.UserID.ToString() + ") " + System.Environment.NewLine;
                text += "OR    e.[IsDemo] = 1 " + System.Environment.NewLine;
            }

            // The ORDER BY is appended after the optional WHERE, so the clause order stays valid
            // on both paths.
            text += "ORDER BY cv.[Vector] " + System.Environment.NewLine;

            return this.private_clsData.GetDataTable(text, "CategoriesExams");
        }

        /// <summary>
        /// Returns each exam's ID together with one combined string of its category vector and exam
        /// name. For example, with a separator of "/", vector "A/B" and exam "X" give "A/B/X".
        /// </summary>
        public DataTable GetCategoriesExamsList(clsUser _clsUser)
        {
            string text = "";

            // DISTINCT removes identical (ExamID, CategoryExamVector) pairs that the joins could
            // repeat.
            text =  " SELECT DISTINCT e.[ID]                                                                           AS [ExamID], " + System.Environment.NewLine;
            text += "                cv.[Vector] + '" + _Variables.static_VectorSeperator + "' + e.[Exam]  AS [CategoryExamVector] " + System.Environment.NewLine;
            text += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Categories.Replace("[", "").Replace("]", "") + "] c " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_function_GetCategoriesVectors.Replace("[", "").Replace("]", "") + "] ('" + _Variables.static_VectorSeperator + "', 0) cv " + System.Environment.NewLine;
            text += "ON c.[ID] = cv.[ID] " + System.Environment.NewLine;
            text += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] e " + System.Environment.NewLine;
            text += "ON c.[ID] = e.[FK_Category] " + System.Environment.NewLine;

            // Unlike GetCategoriesExams, this filter checks a direct category-to-user assignment
            // table instead of group membership, and it still lets IsDemo exams through.
            if (_clsUser.IsAdmin == false)
            {
                //only registered users
                text += "WHERE c.[ID] IN (SELECT [FK_Category] " + System.Environment.NewLine;
                text += "                 FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignCategoriesUsers.Replace("[", "").Replace("]", "") + "] " + System.Environment.NewLine;
                text += "                 WHERE [FK_User] = " + _clsUser.UserID.ToString() + ") " + System.Environment.NewLine;
                text += "OR    e.[IsDemo] = 1 " + System.Environment.NewLine;
            }

            // Sorts by the second selected column, CategoryExamVector, so renaming that alias does
            // not affect the order. Adding a column before it would.
            text += "ORDER BY 2 " + System.Environment.NewLine;

            // Unlike the other methods, no table name is passed to GetDataTable here.
            return this.private_clsData.GetDataTable(text);
        }

        /// <summary>
        /// Has no body, so the constructor's call loads nothing.
        /// </summary>
        public void Initialize(bool _ForceReload)
        {
        }

    }
}
