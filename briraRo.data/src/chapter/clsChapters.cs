/*
 * Reads and edits chapters and their question assignments in a database. Every method builds a SQL
 * string from names held in _Variables and runs it through the shared clsData object. Initialize
 * caches the chapters and their assigned questions in one DataSet, linked by a relation. The
 * constructor fills that cache at once. The add, remove and delete methods change only the
 * database, so the cache stays stale until Initialize(true) runs again.
 */
using bradavel.data;
using System;
using System.Collections.Generic;
using System.Data;

namespace briraRo.data.chapter
{
    public class clsChapters
    {
        #region Constructor/Destructor

        /// <summary>
        /// Stores the data access object before loading, because Initialize needs it to run its
        /// queries.
        /// </summary>
        public clsChapters(clsData _clsData)
        {
            private_clsData = _clsData;
            // load the list
            Initialize(true);
        }
        #endregion

        #region Methods
        /// <summary>
        /// returns the questions already assigned to a single chapter
        /// </summary>
        /// <param name="_ChapterID"></param>
        /// <returns></returns>
        public List<KeyValuePair<int, string>> GetQuestionsInbound(int _ChapterID)
        {
            // Returns the id and text of each question linked to the chapter through the
            // assignment table, with the order left to the database.
            string strQuery = "";
            List<KeyValuePair<int, string>> _result = new List<KeyValuePair<int, string>>();

            // get the questions already assigned to the selected chapter
            // get what is already assigned
            strQuery = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;
            // Brackets are stripped from each configured name and then added back, so "Exam" and
            // "[Exam]" both become "[Exam]".
            strQuery = strQuery + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] ";
            strQuery = strQuery + Environment.NewLine;
            strQuery = strQuery + "WHERE [ID] IN (SELECT [FK_Question] " + Environment.NewLine;
            strQuery = strQuery + "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_table_AssignQuestionsChapters.Replace("[", "").Replace("]", "") + "] ";
            strQuery = strQuery + Environment.NewLine;
            // The subquery collects the question ids assigned to this chapter, and the outer query
            // keeps the questions whose id is among them.
            strQuery = strQuery + "\t\t          WHERE [FK_Chapter] = " + _ChapterID.ToString() + ") ";
            strQuery = strQuery + Environment.NewLine;

            foreach (DataRow row in private_clsData.GetDataTable(strQuery).Rows)
            {
                // Each row's first column is converted to the int key via its string form, and the
                // second column becomes the value.
                _result.Add(new KeyValuePair<int, string>(Convert.ToInt32(row[0].ToString()), row[1].ToString()));
            }

            return _result;
        }

        /// <summary>
        /// Returns the complement of GetQuestionsInbound: the questions not yet linked to the
        /// chapter. For chapter 3, with questions 1, 2 and 4 where only 2 is assigned, this gives 1
        /// and 4.
        /// </summary>
        public List<KeyValuePair<int, string>> GetQuestionsOutbound(int _ChapterID)
        {
            string strQuery = "";
            List<KeyValuePair<int, string>> _result = new List<KeyValuePair<int, string>>();

            // get what is not yet assigned
            strQuery = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;
            strQuery = strQuery + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] ";
            strQuery = strQuery + Environment.NewLine;
            // NOT IN keeps the questions whose id is absent from the chapter's assignment rows.
            strQuery = strQuery + "WHERE [ID] NOT IN (SELECT [FK_Question] " + Environment.NewLine;
            strQuery = strQuery + "                   FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].";
            strQuery = strQuery + "[" + _Variables.static_table_AssignQuestionsChapters.Replace("[", "").Replace("]", "") + "] ";
            strQuery = strQuery + Environment.NewLine;
            strQuery = strQuery + "\t\t              WHERE [FK_Chapter] = " + _ChapterID.ToString() + ") ";
            strQuery = strQuery + Environment.NewLine;

            foreach (DataRow row in private_clsData.GetDataTable(strQuery).Rows)
            {
                _result.Add(new KeyValuePair<int, string>(Convert.ToInt32(row[0].ToString()), row[1].ToString()));
            }


            return _result;
        }

        /// <summary>
        /// Loads up the list
        /// </summary>
        public void Initialize(bool _ForceReload)
        {
            // The work runs only when nothing is cached yet or a reload is forced, so
            // Initialize(false) is cheap after the first load.
            string strQuery = "";

            // A new DataSet replaces the old one rather than clearing it, so callers holding the
            // previous reference keep the old data.
            if (this.return_GridChaptersAndQuestions == null || _ForceReload)
            {
                // reload the list
                this.return_GridChaptersAndQuestions = new DataSet();

                #region script

                strQuery = " SELECT [ID], " + Environment.NewLine;
                strQuery = strQuery + "       [Chapter], " + Environment.NewLine;
                strQuery = strQuery + "       [Description] " + Environment.NewLine;
                // Unlike the question queries above, these names are used exactly as configured,
                // with no bracket handling.
                strQuery = strQuery + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Chapters + " " + Environment.NewLine;
                strQuery = strQuery + "ORDER BY [Chapter] " + Environment.NewLine;

                // Tables 116 to 119 look the table up by the configured chapter table name, so
                // that same name is passed here.
                this.return_GridChaptersAndQuestions.Tables.Add(this.private_clsData.GetDataTable(strQuery, _Variables.static_table_Chapters));


                // get the questions assigned to the chapters
                strQuery = " SELECT DISTINCT q.*, " + Environment.NewLine;
                strQuery = strQuery + "                aqc.[FK_Chapter] " + Environment.NewLine;
                strQuery = strQuery + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Questions + " q " + Environment.NewLine;
                strQuery = strQuery + "INNER JOIN " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " aqc " + Environment.NewLine;
                strQuery = strQuery + "ON q.[ID] = aqc.[FK_Question] " + Environment.NewLine;
                strQuery = strQuery + "ORDER BY q.[Question] " + Environment.NewLine;

                this.return_GridChaptersAndQuestions.Tables.Add(this.private_clsData.GetDataTable(strQuery, _Variables.static_table_Questions));

                // Chapter ids are unique, so ID alone is the key.
                this.return_GridChaptersAndQuestions.Tables[_Variables.static_table_Chapters].PrimaryKey = new DataColumn[] { return_GridChaptersAndQuestions.Tables[_Variables.static_table_Chapters].Columns["ID"] };
                // The key must include FK_Chapter, because the same question ID repeats across
                // chapters. With ID alone, a question assigned to chapters 1 and 2 would be a
                // duplicate key and setting the key would throw.
                this.return_GridChaptersAndQuestions.Tables[_Variables.static_table_Questions].PrimaryKey = new DataColumn[] { return_GridChaptersAndQuestions.Tables[_Variables.static_table_Questions].Columns["ID"], return_GridChaptersAndQuestions.Tables[_Variables.static_table_Questions].Columns["FK_Chapter"] };

                // Parent chapters link to child question rows on FK_Chapter, so a grid can nest
                // questions under their chapter. By default the relation adds a foreign key
                // constraint, so an assignment that points to a missing chapter id makes this call
                // throw.
                this.return_GridChaptersAndQuestions.Relations.Add(this.return_GridChaptersAndQuestions.Tables[_Variables.static_table_Chapters].Columns["ID"], this.return_GridChaptersAndQuestions.Tables[_Variables.static_table_Questions].Columns["FK_Chapter"]);
                #endregion
            }
        }

        /// <summary>
        /// Assigns a question to a chapter unless it is already assigned
        /// </summary>
        /// <param name="_QuestionID"></param>
        /// <param name="_ChapterID"></param>
        public void AddQuestionToChapter(int _QuestionID, int _ChapterID)
        {
            // Checks first and inserts only when needed, so calling this twice with the same pair
            // still leaves one assignment row.
            string strQuery = "";

            #region script

            // check for existing
            strQuery = " SELECT count(*) AS [Count] " + Environment.NewLine;
            strQuery = strQuery + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " " + Environment.NewLine;
            strQuery = strQuery + "WHERE " + _Variables.static_attribute_AssignQuestionsChapters_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;
            strQuery = strQuery + "AND   " + _Variables.static_attribute_AssignQuestionsChapters_FK_Chapter + " = " + _ChapterID.ToString() + " " + Environment.NewLine;
            // The count is read as row 0, column 0 and compared as text. For question 5 and
            // chapter 3 already linked, the count is "1" and nothing is inserted.
            if (private_clsData.GetValue(strQuery, 0, 0).ToString() == "0")
            {
                // INSERT ... SELECT with literal values adds exactly one row.
                strQuery = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " (" + _Variables.static_attribute_AssignQuestionsChapters_FK_Question + ", " + _Variables.static_attribute_AssignQuestionsChapters_FK_Chapter + ") " + Environment.NewLine;
                strQuery = strQuery + "SELECT " + _QuestionID.ToString() + ", " + _ChapterID.ToString() + " " + Environment.NewLine;

                this.private_clsData.ExecuteQuery(strQuery);
            }

            #endregion
        }


        /// <summary>
        /// Removes the assignment of a question to a chapter
        /// </summary>
        /// <param name="_QuestionID"></param>
        /// <param name="_ChapterID"></param>
        public void RemoveQuestionFromChapter(int _QuestionID, int _ChapterID)
        {
            // Deletes every assignment row matching both ids. If none match, nothing changes and
            // no error is raised.
            string strQuery = "";

            #region script

            strQuery = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " " + Environment.NewLine;
            strQuery = strQuery + "WHERE " + _Variables.static_attribute_AssignQuestionsChapters_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;
            strQuery = strQuery + "AND   " + _Variables.static_attribute_AssignQuestionsChapters_FK_Chapter + " = " + _ChapterID.ToString() + " " + Environment.NewLine;

            this.private_clsData.ExecuteQuery(strQuery);

            #endregion
        }

        /// <summary>
        /// Deletes the Chapter and all it's realtionships
        /// </summary>
        /// <param name="_ChapterID"></param>
        public void DeleteChapter(int _ChapterID)
        {
            // Removes the chapter's assignment rows and then the chapter row. The questions
            // themselves stay in the question table.
            string strQuery = "";

            #region script

            // Deleting the assignments first leaves no assignment pointing at a chapter id that no
            // longer exists.
            strQuery = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " " + Environment.NewLine;
            strQuery = strQuery + "WHERE " + _Variables.static_attribute_AssignQuestionsChapters_FK_Chapter + " = " + _ChapterID.ToString() + " " + Environment.NewLine;

            this.private_clsData.ExecuteQuery(strQuery);

            // The chapter is matched on the configured chapter id column.
            strQuery = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Chapters + " " + Environment.NewLine;
            strQuery = strQuery + "WHERE " + _Variables.static_attribute_Chapters_ID + " = " + _ChapterID.ToString() + " " + Environment.NewLine;

            this.private_clsData.ExecuteQuery(strQuery);

            #endregion
        }

        #endregion

        #region Property

        /// <summary>
        /// Holds the chapters table, the assigned questions table and the relation between them. It
        /// is null only before the first Initialize.
        /// </summary>
        public DataSet return_GridChaptersAndQuestions;

        #endregion

        #region private_variables

        /// <summary>
        /// The shared data access object, set once in the constructor and used by every query in
        /// the class.
        /// </summary>
        private clsData private_clsData;

        #endregion

    }
}
