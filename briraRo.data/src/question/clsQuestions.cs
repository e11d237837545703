/*
 * Reads and writes exam questions by building T-SQL text and running it through the clsData object
 * given to the constructor. The inbound and outbound lookups return (ID, text) pairs for questions
 * that are, or are not, linked to one exam or chapter, sorted by text. CreateQuestion first checks
 * text uniqueness with Exists. It then inserts the question, reads back the new identity and links
 * the question to an exam through AssignToExam, which skips links that already exist.
 * DeleteQuestion clears a question's exam links, answers and chapter links before deleting the
 * question row. Database, schema, table and column names all come from static members of
 * _Variables.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace briraRo.data.question
{
    /// <summary>
    /// Data-access class for questions: builds T-SQL text against the exam schema and runs it
    /// through the shared clsData instance passed in.
    /// </summary>
    public class clsQuestions
    {
        #region Module Variables ...

        /// <summary>
        /// Set once by the constructor and never replaced, so every method sends its SQL through
        /// the same clsData object and whatever connection it holds.
        /// </summary>
        private bradavel.data.clsData
            private_clsData;

        private bradavel.languages.foundation.clsLanguages
            private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        #endregion

        #region Constructor / Destructor / Init ...

        /// <summary>
        /// The clsData instance is stored, not copied; every query in this class runs through it.
        /// </summary>
        public clsQuestions(bradavel.data.clsData _clsData)
        {
            private_clsData = _clsData;

            Initialize(true);
        }

        #endregion

        #region Functions / Procedures ...

        // Escape a text value for use inside an SQL string literal ...
        private static string EscapeSql(string _Value)
        {
            // Doubling single quotes keeps a value inside its quoted literal. Example: O'Neil
            // becomes O''Neil. Null stays null and concatenates as an empty string.
            return _Value == null ? null : _Value.Replace("'", "''");
        }


        // Get questions inbound ...
        public List<KeyValuePair<int, string>> GetQuestionsInbound(string _Type, int _ID)
        {
            string SQL
                = "";

            // A new list is made on each call, so a caller can change the returned list without
            // affecting later calls.
            List<KeyValuePair<int, string>> ResultList
                = new List<KeyValuePair<int, string>>();

            DataRow DataRow_Questions;

            // The type match ignores case, so "exam" and "Exam" both match. Any type other than
            // EXAM or CHAPTER returns an empty list, and _Type must not be null.
            if (_Type.ToUpper() == "EXAM")
            {
                // Example: GetQuestionsInbound("exam", 7) sends SELECT DISTINCT [ID], [Question]
                // FROM the questions table WHERE [ID] IN (the FK_Question values linked to exam 7)
                // ORDER BY [Question].
                SQL
                    = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;

                // Brackets are stripped from each configured name and added back once, so a name
                // stored as [Questions] or Questions both become [Questions] rather than
                // [[Questions]].
                SQL
                    = SQL
                        + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                // Questions linked to the given exam through the assignment table. DISTINCT means
                // a question linked twice still appears once.
                SQL
                    = SQL
                        + "WHERE [ID] IN (SELECT [FK_Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignExamsQuestions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                // _ID is an int, so ToString yields only digits with an optional minus sign, and
                // the value can go into the text unquoted. The tab and space padding only lines up
                // the generated text, and SQL ignores it.
                SQL
                    = SQL
                        + "\t\t          WHERE [FK_Exam] = " + _ID.ToString() + ") " + Environment.NewLine;

                // Sorting is by question text, so the list comes back in the column's collation
                // order, not in ID order.
                SQL
                    = SQL
                        + "ORDER BY [Question] " + Environment.NewLine;

                // Each row gives the ID in column 0 and the text in column 1, in the same order as
                // the SELECT. The ID goes through ToString and then Convert.ToInt32. A NULL would
                // become an empty string, and Convert.ToInt32 throws FormatException for that.
                foreach (DataRow rowInner in private_clsData.GetDataTable(SQL).Rows)
                {
                    DataRow_Questions = rowInner;

                    // Add ...
                    ResultList
                        .Add(
                            new KeyValuePair<int, string>(
                                    Convert.ToInt32(DataRow_Questions[0].ToString())
                                    , DataRow_Questions[1].ToString()
                                )
                            );
                }
            }
            
            
            // This second check runs even when the first matched. That does no harm only because
            // one value cannot equal both EXAM and CHAPTER.
            if (_Type.ToUpper() == "CHAPTER")
            {
                // Same query shape as the exam branch, but the subquery reads the question-chapter
                // assignment table and filters on [FK_Chapter]. Example: _Type "Chapter" with _ID
                // 4 returns the questions linked to chapter 4.
                SQL
                    = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                SQL
                    = SQL
                        + "WHERE [ID] IN (SELECT [FK_Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignQuestionsChapters.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                SQL
                    = SQL
                        + "\t\t          WHERE [FK_Chapter] = " + _ID.ToString() + ") " + Environment.NewLine;

                SQL
                    = SQL
                        + "ORDER BY [Question] " + Environment.NewLine;

                // This branch appends to the same ResultList, but only one branch can match a
                // given _Type, so exam and chapter results never mix.
                foreach (DataRow rowInner in private_clsData.GetDataTable(SQL).Rows)
                {
                    DataRow_Questions = rowInner;

                    // Add ...
                    ResultList
                        .Add(
                            new KeyValuePair<int, string>(
                                    Convert.ToInt32(DataRow_Questions[0].ToString())
                                    , DataRow_Questions[1].ToString()
                                )
                            );
                }
            }

            return ResultList;
        }


        // Get questions outbound ...
        public List<KeyValuePair<int, string>> GetQuestionsOutbound(string _Type, int _ID)
        {
            string SQL
                = "";

            List<KeyValuePair<int, string>> ResultList
                = new List<KeyValuePair<int, string>>();

            DataRow DataRow_Questions;

            // As in the inbound method, the match ignores case, a null _Type throws at ToUpper,
            // and any other type falls through to an empty list.
            if (_Type.ToUpper() == "EXAM")
            {
                SQL
                   = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                // NOT IN gives the complement of the inbound list for the same ID. If any
                // FK_Question in the subquery is NULL, SQL returns no rows at all.
                SQL
                    = SQL
                        + "WHERE [ID] NOT IN (SELECT [FK_Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "                   FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignExamsQuestions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                // Example: questions 1, 2 and 3 exist and exam 7 links 1 and 3. The subquery
                // yields 1 and 3, so the result holds only question 2. A question linked to other
                // exams but not to exam 7 is still returned.
                SQL
                    = SQL
                        + "\t\t              WHERE [FK_Exam] = " + _ID.ToString() + ") " + Environment.NewLine;

                SQL
                    = SQL
                        + "ORDER BY [Question] " + Environment.NewLine;

                foreach (DataRow rowInner in private_clsData.GetDataTable(SQL).Rows)
                {
                    DataRow_Questions = rowInner;

                    // Add ...
                    ResultList
                        .Add(
                            new KeyValuePair<int, string>(
                                    Convert.ToInt32(DataRow_Questions[0].ToString())
                                    , DataRow_Questions[1].ToString()
                                )
                            );
                }
            }


            if (_Type.ToUpper() == "CHAPTER")
            {
                SQL
                   = " SELECT DISTINCT [ID], [Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                // For chapters, the result holds every question not linked to this _ID. That
                // includes questions linked to other chapters and questions linked to no chapter
                // at all.
                SQL
                    = SQL
                        + "WHERE [ID] NOT IN (SELECT [FK_Question] " + Environment.NewLine;

                SQL
                    = SQL
                        + "                   FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignQuestionsChapters.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

                SQL
                    = SQL
                        + "\t\t              WHERE [FK_Chapter] = " + _ID.ToString() + ") " + Environment.NewLine;

                SQL
                    = SQL
                        + "ORDER BY [Question] " + Environment.NewLine;

                foreach (DataRow rowInner in private_clsData.GetDataTable(SQL).Rows)
                {
                    DataRow_Questions = rowInner;

                    // Add ...
                    ResultList
                        .Add(
                            new KeyValuePair<int, string>(
                                    Convert.ToInt32(DataRow_Questions[0].ToString())
                                    , DataRow_Questions[1].ToString()
                                )
                            );
                }
            }

            return ResultList;
        }


        // Check whether question exists ...
        public bool Exists(string _Question)
        {
            string SQL
               = "";

            // From here on, configured names go into the SQL exactly as stored, with no bracket
            // stripping or adding. They must therefore already be valid identifiers as written,
            // with their own brackets if they need them.
            SQL
               = " SELECT count(*) AS [Count] " + Environment.NewLine;

            SQL
               = SQL
                   + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Questions + " " + Environment.NewLine;

            // The text is compared with = against a quoted literal after EscapeSql. Whether "abc"
            // matches "ABC" depends on the column's collation.
            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_Questions_Question + " = '" + EscapeSql(_Question) + "'" + Environment.NewLine;

            // The count comes back as an object and is compared as text. Any value other than "0"
            // counts as existing, so two rows with the same text still give true.
            if (private_clsData.GetValue(SQL, 0, 0).ToString() == "0")
            {
                return false;
            }
            else
            {
                return true;
            }
        }


        // Initialize ...
        public void Initialize(bool _ForceReload)
        {

        }


        // Create question ...
        public int CreateQuestion(int _ExamID, string _Question, int _Order, string _Description)
        {
            // Creating a question whose text already exists throws, so question text stays unique
            // as long as every insert goes through here.
            if (Exists(_Question))
            {
                throw new Exception("Question '" + _Question + "' already exists !");
            }


            string SQL
               = "";

            int QuestionID;

            // The long runs of spaces only align the column list in the generated text. The
            // columns are listed as question, order, description, and the SELECT below supplies
            // the values in that same order.
            SQL
                = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Questions + " (" + _Variables.static_attribute_Questions_Question + ", " + Environment.NewLine;

            SQL
                = SQL
                   + "                                                                                                                                                                 " + _Variables.static_attribute_Questions_Order + ", " + Environment.NewLine;

            SQL
                = SQL
                   + "                                                                                                                                                                 " + _Variables.static_attribute_Questions_Description + ") " + Environment.NewLine;

            // INSERT ... SELECT and the identity read below are sent as one batch. That lets
            // GetValue return the new ID from the second statement.
            SQL
                = SQL
                   + "SELECT '" + EscapeSql(_Question) + "', " + Environment.NewLine;

            // _Order is an int written unquoted, so zero and negative values pass through
            // unchanged.
            SQL
                = SQL
                   + "       " + _Order.ToString() + ", " + Environment.NewLine;

            // Example: CreateQuestion(2, "Why?", 3, null) sends SELECT 'Why?', 3, ''. The null
            // description escapes to null, which concatenates as empty text, so the row stores an
            // empty string rather than NULL.
            SQL
                = SQL
                   + "       '" + EscapeSql(_Description) + "' " + Environment.NewLine;

            // @@IDENTITY gives the last identity made on this connection in any scope. A trigger
            // on the questions table that inserts into an identity table would return that row's
            // ID instead.
            SQL
               = SQL
                   + "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

            // The identity value goes through ToString and Convert.ToInt32, so a returned 15
            // becomes the int 15. The exam link is made only after this, so the question row
            // already exists when its link refers to it.
            QuestionID
                =
                    Convert.ToInt32(
                        private_clsData
                            .GetValue(SQL, 0, 0)
                            .ToString()
                    );

            // Assign to exam ...
            AssignToExam(QuestionID, _ExamID);


            // The returned ID is the one just linked to _ExamID, and it is the value that
            // RemoveFromExam and DeleteQuestion expect.
            return QuestionID;
        }


        // Assign to exam ...
        public void AssignToExam(string _Question, int _ExamID)
        {
            string SQL
               = "";

            // Finds the question's ID by its exact text, then hands the ID to the int overload.
            // CreateQuestion keeps question text unique, so one ID is expected per text.
            SQL
               = " SELECT [ID] " + Environment.NewLine;

            SQL
               = SQL
                   + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Questions + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_Questions_Question + " = '" + EscapeSql(_Question) + "'" + Environment.NewLine;

            // The ID is converted the same way as the identity read in CreateQuestion. The count
            // check in the int overload then decides whether a row is inserted.
            AssignToExam(Convert.ToInt32(private_clsData.GetValue(SQL, 0, 0).ToString()), _ExamID);
        }

        /// <summary>
        /// Inserts the link only when no link exists yet, so calling this twice does not create a
        /// duplicate pair. The check and the insert are separate statements.
        /// </summary>
        public void AssignToExam(int _QuestionID, int _ExamID)
        {
            string SQL
               = "";

            SQL
               = " SELECT count(*) AS [Count] " + Environment.NewLine;

            SQL
               = SQL
                   + "FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignExamsQuestions + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_AssignExamsQuestions_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            SQL
               = SQL
                   + "AND   " + _Variables.static_attribute_AssignExamsQuestions_FK_Exam + " = " + _ExamID.ToString() + " " + Environment.NewLine;

            // Example: if question 15 is already linked to exam 2, the count is 1 and no insert
            // runs. A first call for question 15 and exam 3 gives 0 and inserts the pair (15, 3).
            if (private_clsData.GetValue(SQL, 0, 0).ToString() == "0")
            {
                SQL
                    = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignExamsQuestions + " (" + _Variables.static_attribute_AssignExamsQuestions_FK_Question + ", " + _Variables.static_attribute_AssignExamsQuestions_FK_Exam + ") " + Environment.NewLine;

                SQL
                    = SQL
                       + "SELECT " + _QuestionID.ToString() + ", " + _ExamID.ToString() + " " + Environment.NewLine;

                private_clsData.ExecuteQuery(SQL);
            }
        }


        // Remove from exam ...
        public void RemoveFromExam(int _QuestionID, int _ExamID)
        {
            string SQL
               = "";

            // Deletes only this one pair. The question row, its answers and its links to other
            // exams and chapters stay. If no such link exists, the DELETE matches zero rows and
            // nothing changes.
            SQL
                = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignExamsQuestions + " " + Environment.NewLine;
            
            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_AssignExamsQuestions_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            SQL
               = SQL
                   + "AND   " + _Variables.static_attribute_AssignExamsQuestions_FK_Exam + " = " + _ExamID.ToString() + " " + Environment.NewLine;

            private_clsData.ExecuteQuery(SQL);
        }


        // Delete question ...
        public void DeleteQuestion(int _QuestionID)
        {
            // The rows that point at the question are cleared first, in this order: exam links,
            // answers, chapter links. The question row is deleted last. If foreign keys from those
            // tables exist, deleting the question first would be refused.
            string SQL
               = "";

            // Remove from exam ...
            SQL
                = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignExamsQuestions + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_AssignExamsQuestions_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            // Each ExecuteQuery call runs on its own and no transaction is opened here. If a later
            // statement fails, the deletes that already ran stay done.
            private_clsData.ExecuteQuery(SQL);
            

            // Delete all answers ...
            SQL
                = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Answers + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_Answers_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            private_clsData.ExecuteQuery(SQL);

            // Remove from chapters ...
            SQL
                = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_AssignQuestionsChapters + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_AssignQuestionsChapters_FK_Question + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            private_clsData.ExecuteQuery(SQL);

            // Delete question ...
            SQL
                = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Questions + " " + Environment.NewLine;

            SQL
               = SQL
                   + "WHERE " + _Variables.static_attribute_Questions_ID + " = " + _QuestionID.ToString() + " " + Environment.NewLine;

            // The question is matched on its ID column. A _QuestionID with no row changes nothing,
            // because all four statements then match no rows.
            private_clsData.ExecuteQuery(SQL);
        }
        #endregion
    }
}
