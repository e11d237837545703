/*
 * Reads and writes exams, their group assignments and logged exam sessions by building SQL text
 * and running it through the shared clsData instance. Every method builds its query by string
 * concatenation: identifiers come from _Variables, string arguments are passed through EscapeSql,
 * and integers are inserted directly. The read methods return either simple (ID, name) lists, a
 * single DataTable, or a DataSet with primary keys and parent-child relations for hierarchical
 * grids. Initialize caches a groups, exams, questions and answers DataSet in return_GridDataSet,
 * and the constructor forces it to load at once. The write methods check for existing rows before
 * they insert.
 */
using System;
using System.Collections.Generic;
using System.Data;

using briraRo.foundation;
using briraRo.data.group;
using bradavel.data;
using bradavel.languages.foundation;

namespace briraRo.data.exam {
	/// <summary>
	/// Wraps one clsData connection, so every query issued by an instance runs through the object
	/// passed to the constructor.
	/// </summary>
	public class clsExams {
        /// <summary>
        /// Runs every query through GetDataTable, GetValue or ExecuteQuery and is set once by the
        /// constructor.
        /// </summary>
        private clsData private_clsData;
        public DataTable return_DataTableExams;
        public DataView return_DataViewExams;
        public DataTable return_DataTableQuestions;
        public DataView return_DataViewQuestions;
        public DataTable return_DataTableAnswers;
        public DataView return_DataViewAnswers;
        /// <summary>
        /// Holds the cached groups, exams, questions and answers DataSet built by Initialize. A
        /// reload assigns a new DataSet object here, so a caller that kept the old reference still
        /// sees the old data.
        /// </summary>
        public DataSet return_GridDataSet;
        private clsLanguages private_clsLanguages = new clsLanguages();


        /// <summary>
        /// Construction is not cheap: Initialize(true) runs the groups query plus three joined
        /// queries before the object is usable, and any database error surfaces from the
        /// constructor.
        /// </summary>
        public clsExams(clsData _clsData) {
            private_clsData = _clsData;
            Initialize(true);
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a '...' SQL literal, for example
        /// O'Brien becomes O''Brien. A null input returns null, and concatenating null into the
        /// query gives an empty literal '' rather than NULL.
        /// </summary>
        private static string EscapeSql(string _Value) {
            return _Value == null ? null : _Value.Replace("'", "''");
        }

        #region Exams
        /// <summary>
        /// Returns (ID, name) pairs for every exam whose category foreign key equals _CategoryID,
        /// in the order the database returns them. An unknown category gives an empty list.
        /// </summary>
        public List<KeyValuePair<int, string>> GetExams(int _CategoryID) {
            string AQuery = "";
            List<KeyValuePair<int, string>> r_ID_exam = new List<KeyValuePair<int, string>>();
            // Columns are read back by position, with dr[0] as the ID and dr[1] as the name, so
            // the two selected columns must stay in this order.
            AQuery = " SELECT e." + _Variables.static_attribute_Exams_ID + ", " + Environment.NewLine;
            AQuery += "       e." + _Variables.static_attribute_Exams_Exam + " " + Environment.NewLine;
            // Any brackets in the configured database, schema and table names are stripped and
            // then put back, so "exam" and "[exam]" both become [exam]. This gives a valid
            // three-part name whether or not the configuration already bracketed them.
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] e " + Environment.NewLine;
            // The int category ID is inserted as text. An int can only produce digits and a minus
            // sign, so no quoting is needed.
            AQuery += "WHERE e." + _Variables.static_attribute_Exams_FK_Category + " = " + _CategoryID.ToString();

            // Each ID goes through ToString and then Convert.ToInt32. A DBNull ID becomes "" and
            // would throw a FormatException, so the ID column must never be null.
            foreach (DataRow dr in private_clsData.GetDataTable(AQuery).Rows)
                r_ID_exam.Add(new KeyValuePair<int, string>(Convert.ToInt32(dr[0].ToString()), dr[1].ToString()));

            return r_ID_exam;
        }

        /// <summary>
        /// Returns true when at least one exam row has exactly this name, and false only when the
        /// count is zero.
        /// </summary>
        public bool Exists(string _Exam) {
            string AQuery = "";
            AQuery = " SELECT count(*) AS [Count] " + Environment.NewLine;
            AQuery += "FROM " + _Variables.static_Database + "." +
                _Variables.static_schema_exam + "." +
                _Variables.static_table_Exams + " " + Environment.NewLine;
            // Unlike GetExams, this query uses the configured names without stripping brackets, so
            // they must already be valid SQL identifiers as stored.
            AQuery += "WHERE " + _Variables.static_attribute_Exams_Exam + " = '" + EscapeSql(_Exam) + "'" + Environment.NewLine;

            // count(*) always returns one row, so cell (0,0) always exists. Any count other than
            // "0", such as "2" for duplicate names, counts as existing.
            if (private_clsData.GetValue(AQuery, 0, 0).ToString() == "0")
                return false;
            else
                return true;
        }

        /// <summary>
        /// Lists one user's logged exam sessions from the session log view, newest first. The
        /// returned table is named after the exams table name.
        /// </summary>
        public DataTable GetUserExams(int _UserID) {
            string AQuery = "";
            // DISTINCT collapses the view's per-question and per-answer rows to one row per
            // combination of these five columns.
            AQuery = " SELECT DISTINCT [ExamID], " + Environment.NewLine;
            AQuery += "                [Exam], " + Environment.NewLine;
            AQuery += "                [StartExam], " + Environment.NewLine;
            AQuery += "                [IsExercise], " + Environment.NewLine;
            AQuery += "                [ExamSuccess] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // Only the numeric user ID is filtered on. An unknown ID yields an empty table, not an
            // error.
            AQuery += "WHERE [UserID] = " + _UserID.ToString() + " ";
            AQuery += "ORDER BY [StartExam] DESC ";
            return private_clsData.GetDataTable(AQuery, _Variables.static_table_Exams);
        }

        /// <summary>
        /// Returns (ID, name) pairs for exams that have an assignment row for _GroupID. DISTINCT
        /// keeps each exam once even if it was assigned to the group more than once.
        /// </summary>
        public List<KeyValuePair<int, string>> GetExamsInbound(int _GroupID) {
            string AQuery = "";
            List<KeyValuePair<int, string>> r_ID_exam = new List<KeyValuePair<int, string>>();
            AQuery = " SELECT DISTINCT [ID], [Exam] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // The subquery collects every exam ID assigned to the group, and IN keeps only the
            // exams found there.
            AQuery += "WHERE [ID] IN (SELECT [FK_Exam] " + Environment.NewLine;
            AQuery += "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_table_AssignExamsGroups.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            AQuery += "\t\t          WHERE [FK_Group] = " + _GroupID.ToString() + ") " + Environment.NewLine;
            foreach (DataRow dr in private_clsData.GetDataTable(AQuery).Rows)
                r_ID_exam.Add(new KeyValuePair<int, string>(Convert.ToInt32(dr[0].ToString()), dr[1].ToString()));

            return r_ID_exam;
        }

        /// <summary>
        /// Complement of GetExamsInbound: returns the exams with no assignment row for _GroupID,
        /// including exams assigned to no group at all. Together the two lists give the assigned
        /// and unassigned sides of one group.
        /// </summary>
        public List<KeyValuePair<int, string>> GetExamsOutbound(int _GroupID) {
            string AQuery = "";
            List<KeyValuePair<int, string>> r_ID_exam = new List<KeyValuePair<int, string>>();
            AQuery = " SELECT DISTINCT [ID], [Exam] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // NOT IN over the same subquery that GetExamsInbound uses, so an exam appears in
            // exactly one of the two lists for a given group as long as FK_Exam values are not
            // NULL.
            AQuery += "WHERE [ID] NOT IN (SELECT [FK_Exam] " + Environment.NewLine;
            AQuery += "                   FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_table_AssignExamsGroups.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            AQuery += "\t\t              WHERE [FK_Group] = " + _GroupID.ToString() + ") " + Environment.NewLine;
            foreach (DataRow dr in private_clsData.GetDataTable(AQuery).Rows)
                r_ID_exam.Add(new KeyValuePair<int, string>(Convert.ToInt32(dr[0].ToString()), dr[1].ToString()));

            return r_ID_exam;
        }

        /// <summary>
        /// Builds a three-level Exams, Questions and Answers DataSet from the session log view for
        /// grid drill-down. Admins get every user's sessions, and everyone else gets only their
        /// own. All three tables read the same view with the same filter, which is what lets the
        /// relations below find a parent for every child row.
        /// </summary>
        public DataSet GetMyExams(int _UserID, string _User, bool _UserIsAdmin) {
            string AQuery = "";
            DataSet r_GridDataSet = new DataSet("MyExams");

            // DISTINCT over exam-level columns reduces the view's many rows per session to one row
            // per session, user and exam. This holds only if these columns do not vary within a
            // session.
            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            // A correlated subquery looks up the user's name for each row. It must match at most
            // one user row, because a scalar subquery that returns several rows makes SQL Server
            // fail the whole query.
            AQuery += "                (SELECT [User] FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + 
                                                                bradavel.users.data._Variables.static_Schema.Replace("[", "").Replace("]", "") + "].[" + 
                                                                bradavel.users.data._Variables.static_table_Users.Replace("[", "").Replace("]", "") + "] WHERE [ID] = q.[UserID]) AS [User], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Exam], " + Environment.NewLine;
            AQuery += "                [ExamDescription], " + Environment.NewLine;
            AQuery += "                [ExamEstimatedTime], " + Environment.NewLine;
            AQuery += "                [ExamEstimatedTimeWarning], " + Environment.NewLine;
            AQuery += "                [IsDemo], " + Environment.NewLine;
            AQuery += "                [CreditCost], " + Environment.NewLine;
            AQuery += "                [CountAnswersToPass], " + Environment.NewLine;
            AQuery += "                [IsExercise], " + Environment.NewLine;
            AQuery += "                [StartExam], " + Environment.NewLine;
            AQuery += "                [EndExam], " + Environment.NewLine;
            AQuery += "                [ExamRunTime], " + Environment.NewLine;
            AQuery += "                [ExamSuccess] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] q " + Environment.NewLine;
            // Leaving out the WHERE for admins is the only difference between the two roles. The
            // questions and answers queries below repeat the same condition so the three tables
            // stay consistent.
            if (!_UserIsAdmin)
                AQuery += "WHERE [UserID] = " + _UserID.ToString() + " " + Environment.NewLine;
            AQuery += "ORDER BY [StartExam] DESC ";
            // The table is named "Exams" here, and the primary key and relation code below looks
            // it up by that literal name.
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Exams"));


            // Same view at question level: DISTINCT yields one row per session, user, exam and
            // question, which the Questions primary key below relies on.
            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            AQuery += "                [QuestionID], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Question], " + Environment.NewLine;
            AQuery += "                [QuestionDescription], " + Environment.NewLine;
            AQuery += "                [QuestionOrder], " + Environment.NewLine;
            AQuery += "                [IsMarked], " + Environment.NewLine;
            AQuery += "                [StartQuestion], " + Environment.NewLine;
            AQuery += "                [EndQuestion], " + Environment.NewLine;
            AQuery += "                [QuestionRunTime], " + Environment.NewLine;
            AQuery += "                [CorrectQuestion] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // The filter must match the exams query, or question rows could appear without a
            // parent exam row and the relation below would throw.
            if (!_UserIsAdmin)
                AQuery += "WHERE [UserID] = " + _UserID.ToString();
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Questions"));



            // Answer-level rows come from the same view, one per session, user, exam, question and
            // answer after DISTINCT.
            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            AQuery += "                [QuestionID], " + Environment.NewLine;
            AQuery += "                [AnswerID], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Answer], " + Environment.NewLine;
            AQuery += "                [AnswerDescription], " + Environment.NewLine;
            AQuery += "                [AnswerOrder], " + Environment.NewLine;
            AQuery += "                [IsCorrect], " + Environment.NewLine;
            AQuery += "                [CorrectAnswer] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            if (!_UserIsAdmin)
                AQuery += "WHERE [UserID] = " + _UserID.ToString();
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Answers"));


            // Setting a primary key throws an ArgumentException if two rows share the key. Each
            // session, user and exam triple must therefore produce exactly one distinct exam-level
            // row.
            r_GridDataSet.Tables["Exams"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Exams"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Exams"].Columns["UserID"],
                                            r_GridDataSet.Tables["Exams"].Columns["ExamID"], };

            // The question key adds QuestionID to the exam key, so one session's exam can hold
            // many questions but each question only once.
            r_GridDataSet.Tables["Questions"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                            r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                            r_GridDataSet.Tables["Questions"].Columns["QuestionID"], };

            // The answer key extends the question key with AnswerID, mirroring the exam, question
            // and answer nesting.
            r_GridDataSet.Tables["Answers"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Answers"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Answers"].Columns["UserID"],
                                            r_GridDataSet.Tables["Answers"].Columns["ExamID"],
                                            r_GridDataSet.Tables["Answers"].Columns["QuestionID"],
                                            r_GridDataSet.Tables["Answers"].Columns["AnswerID"], };


            // Links exams to questions on the full three-column exam key. By default Relations.Add
            // also creates a foreign key constraint, so every question row must have a matching
            // exam row or this call throws.
            r_GridDataSet.Relations.Add(new DataColumn[] {
                                        r_GridDataSet.Tables["Exams"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Exams"].Columns["UserID"],
                                        r_GridDataSet.Tables["Exams"].Columns["ExamID"],
                                            }, new DataColumn[] {
                                        r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                        r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                            });
            // Links questions to answers on the four-column question key. The relations get
            // generated names because none is passed, so callers navigate them by index or by the
            // tables involved.
            r_GridDataSet.Relations.Add(new DataColumn[] {
                                        r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                        r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                        r_GridDataSet.Tables["Questions"].Columns["QuestionID"],
                                            }, new DataColumn[] {
                                        r_GridDataSet.Tables["Answers"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Answers"].Columns["UserID"],
                                        r_GridDataSet.Tables["Answers"].Columns["ExamID"],
                                        r_GridDataSet.Tables["Answers"].Columns["QuestionID"],
                                            });

            // The returned DataSet is new on every call and is not stored in return_GridDataSet.
            return r_GridDataSet;
        }

        /// <summary>
        /// Same three-level structure as the user overload, but restricted to one session ID and
        /// with no admin check.
        /// </summary>
        public DataSet GetMyExams(string _SessionID) {
            string AQuery = "";
            DataSet r_GridDataSet = new DataSet("MyExams");

            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            AQuery += "                (SELECT [User] FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + 
                                                                bradavel.users.data._Variables.static_Schema.Replace("[", "").Replace("]", "") + "].[" + 
                                                                bradavel.users.data._Variables.static_table_Users.Replace("[", "").Replace("]", "") + "] WHERE [ID] = q.[UserID]) AS [User], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Exam], " + Environment.NewLine;
            AQuery += "                [ExamDescription], " + Environment.NewLine;
            AQuery += "                [ExamEstimatedTime], " + Environment.NewLine;
            AQuery += "                [ExamEstimatedTimeWarning], " + Environment.NewLine;
            AQuery += "                [IsDemo], " + Environment.NewLine;
            AQuery += "                [CreditCost], " + Environment.NewLine;
            AQuery += "                [CountAnswersToPass], " + Environment.NewLine;
            AQuery += "                [IsExercise], " + Environment.NewLine;
            AQuery += "                [StartExam], " + Environment.NewLine;
            AQuery += "                [EndExam], " + Environment.NewLine;
            AQuery += "                [ExamRunTime], " + Environment.NewLine;
            AQuery += "                [ExamSuccess] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] q " + Environment.NewLine;
            // The session ID is a string, so it is escaped and quoted. A null ID becomes '' and
            // matches only sessions whose ID is an empty string.
            AQuery += "WHERE [SessionID] = '" + EscapeSql(_SessionID) + "' " + Environment.NewLine;
            AQuery += "ORDER BY [StartExam] DESC ";
            // The same filter is repeated on all three queries so that every question and answer
            // row has its parent in this DataSet.
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Exams"));


            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            AQuery += "                [QuestionID], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Question], " + Environment.NewLine;
            AQuery += "                [QuestionDescription], " + Environment.NewLine;
            AQuery += "                [QuestionOrder], " + Environment.NewLine;
            AQuery += "                [IsMarked], " + Environment.NewLine;
            AQuery += "                [StartQuestion], " + Environment.NewLine;
            AQuery += "                [EndQuestion], " + Environment.NewLine;
            AQuery += "                [QuestionRunTime], " + Environment.NewLine;
            AQuery += "                [CorrectQuestion] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            AQuery += "WHERE [SessionID] = '" + EscapeSql(_SessionID) + "' " + Environment.NewLine;
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Questions"));


            AQuery = " SELECT DISTINCT [SessionID], " + Environment.NewLine;
            AQuery += "                [UserID], " + Environment.NewLine;
            AQuery += "                [QuestionID], " + Environment.NewLine;
            AQuery += "                [AnswerID], " + Environment.NewLine;
            AQuery += "                [ExamID], " + Environment.NewLine;
            AQuery += "                [Answer], " + Environment.NewLine;
            AQuery += "                [AnswerDescription], " + Environment.NewLine;
            AQuery += "                [AnswerOrder], " + Environment.NewLine;
            AQuery += "                [IsCorrect], " + Environment.NewLine;
            AQuery += "                [CorrectAnswer] " + Environment.NewLine;
            AQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" +
                _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            AQuery += "WHERE [SessionID] = '" + EscapeSql(_SessionID) + "' " + Environment.NewLine;
            r_GridDataSet.Tables.Add(private_clsData.GetDataTable(AQuery, "Answers"));


            // The keys and relations repeat the user overload's, so grid code can handle either
            // result the same way.
            r_GridDataSet.Tables["Exams"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Exams"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Exams"].Columns["UserID"],
                                            r_GridDataSet.Tables["Exams"].Columns["ExamID"], };

            r_GridDataSet.Tables["Questions"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                            r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                            r_GridDataSet.Tables["Questions"].Columns["QuestionID"], };

            r_GridDataSet.Tables["Answers"].PrimaryKey = new DataColumn [] {
                                            r_GridDataSet.Tables["Answers"].Columns["SessionID"],
                                            r_GridDataSet.Tables["Answers"].Columns["UserID"],
                                            r_GridDataSet.Tables["Answers"].Columns["ExamID"],
                                            r_GridDataSet.Tables["Answers"].Columns["QuestionID"],
                                            r_GridDataSet.Tables["Answers"].Columns["AnswerID"], };


            // The same constraint rule holds: every question row needs its exam row, which the
            // shared session filter provides.
            r_GridDataSet.Relations.Add(new DataColumn[] {
                                        r_GridDataSet.Tables["Exams"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Exams"].Columns["UserID"],
                                        r_GridDataSet.Tables["Exams"].Columns["ExamID"],
                                            }, new DataColumn[] {
                                        r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                        r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                            });
            r_GridDataSet.Relations.Add(new DataColumn[] {
                                        r_GridDataSet.Tables["Questions"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Questions"].Columns["UserID"],
                                        r_GridDataSet.Tables["Questions"].Columns["ExamID"],
                                        r_GridDataSet.Tables["Questions"].Columns["QuestionID"],
                                            }, new DataColumn[] {
                                        r_GridDataSet.Tables["Answers"].Columns["SessionID"],
                                        r_GridDataSet.Tables["Answers"].Columns["UserID"],
                                        r_GridDataSet.Tables["Answers"].Columns["ExamID"],
                                        r_GridDataSet.Tables["Answers"].Columns["QuestionID"],
                                            });

            return r_GridDataSet;
        }

        /// <summary>
        /// Builds the cached groups, exams, questions and answers DataSet. If a DataSet already
        /// exists and _ForceReload is false, nothing is queried and the cached one is kept.
        /// </summary>
        public void Initialize(bool _ForceReload) {
            string AQuery = "";
            // The null check makes the first call load even when _ForceReload is false.
            if ((return_GridDataSet == null) || _ForceReload) {
                // A fresh DataSet is built and assigned before it is filled, so while the queries
                // run, return_GridDataSet already points at a partly filled set.
                return_GridDataSet = new DataSet();
                // The groups table comes from clsGroups. It must be named with
                // static_function_GetGroupsVectors and have an ID column, because the key and
                // relation code below looks it up that way, and a missing table or column throws.
                return_GridDataSet.Tables.Add(
                    new clsGroups(private_clsData).GetGroupsVectors());

                // One row per exam per group it is assigned to, because of the inner join. Exams
                // with no group assignment are left out of the cache entirely.
                AQuery = " SELECT DISTINCT e.*, " + Environment.NewLine;
                AQuery += "                aeg.[FK_Group] " + Environment.NewLine;
                AQuery += "FROM " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Exams + " e " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_AssignExamsGroups + " aeg " + Environment.NewLine;
                AQuery += "ON e.[ID] = aeg.[FK_Exam] " + Environment.NewLine;
                return_GridDataSet.Tables.Add(
                    private_clsData.GetDataTable(AQuery, _Variables.static_table_Exams));

                // A question appears once for every group its exam is assigned to. If exam 5 is in
                // groups 1 and 2 and has 3 questions, this yields 6 rows, which is why FK_Group
                // and FK_Exam are part of the key.
                AQuery = " SELECT q.*, " + Environment.NewLine;
                AQuery += "       aeg.[FK_Group], " + Environment.NewLine;
                AQuery += "\t\t  e.[ID] AS [FK_Exam] " + Environment.NewLine;
                AQuery += "FROM " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Exams + " e " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_AssignExamsGroups + " aeg " + Environment.NewLine;
                AQuery += "ON e.[ID] = aeg.[FK_Exam] " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_AssignExamsQuestions + " aeq " + Environment.NewLine;
                AQuery += "ON e.[ID] = aeq.[FK_Exam] " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Questions + " q " + Environment.NewLine;
                AQuery += "ON aeq.[FK_Question] = q.[ID] " + Environment.NewLine;
                // Sorts by the question's Order column, with NULL treated as 0. Orders NULL, 2, 1
                // therefore come out as NULL, 1, 2, and the DataTable keeps this row order.
                AQuery += "ORDER BY CONVERT(int, ISNULL(q.[Order], 0)) " + Environment.NewLine;
                return_GridDataSet.Tables.Add(
                    private_clsData.GetDataTable(AQuery, _Variables.static_table_Questions));

                // Answers are fanned out the same way through exam, group and question joins, so
                // one answer row repeats for each group its exam belongs to.
                AQuery = " SELECT a.*, " + Environment.NewLine;
                AQuery += "       aeg.[FK_Group], " + Environment.NewLine;
                AQuery += "\t\t  e.[ID] AS [FK_Exam] " + Environment.NewLine;
                AQuery += "FROM " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Exams + " e " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_AssignExamsGroups + " aeg " + Environment.NewLine;
                AQuery += "ON e.[ID] = aeg.[FK_Exam] " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_AssignExamsQuestions + " aeq " + Environment.NewLine;
                AQuery += "ON e.[ID] = aeq.[FK_Exam] " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Questions + " q " + Environment.NewLine;
                AQuery += "ON aeq.[FK_Question] = q.[ID] " + Environment.NewLine;
                AQuery += "INNER JOIN " + _Variables.static_Database +
                                "." + _Variables.static_schema_exam +
                                "." + _Variables.static_table_Answers + " a " + Environment.NewLine;
                AQuery += "ON q.[ID] = a.[FK_Question] " + Environment.NewLine;
                // Sorts answers by Order, with NULL as 0, the same way as the questions.
                AQuery += "ORDER BY CONVERT(int, ISNULL(a.[Order], 0)) " + Environment.NewLine;
                return_GridDataSet.Tables.Add(
                    private_clsData.GetDataTable(AQuery, _Variables.static_table_Answers));

                // The groups key is the single ID column, which the group-to-exam relation uses as
                // its parent column.
                return_GridDataSet.Tables[_Variables.static_function_GetGroupsVectors].PrimaryKey = new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_function_GetGroupsVectors].Columns["ID"]
                    };

                // An exam alone is not unique here because of the group fan-out, so the key pairs
                // ID with FK_Group. A duplicate assignment row for the same pair would make this
                // throw.
                return_GridDataSet.Tables[_Variables.static_table_Exams].PrimaryKey = new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Exams].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Exams].Columns["FK_Group"]
                    };

                // A question row is unique per exam and group. The same question assigned twice to
                // one exam would break this key.
                return_GridDataSet.Tables[_Variables.static_table_Questions].PrimaryKey = new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Exam"],
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Group"]
                    };

                // An answer row is unique by its own ID, question, exam and group.
                return_GridDataSet.Tables[_Variables.static_table_Answers].PrimaryKey = new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Question"],
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Exam"],
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Group"]
                    };

                // This relation also adds a foreign key constraint, so every FK_Group on an exam
                // row must exist in the groups table or Relations.Add throws.
                return_GridDataSet.Relations.Add(
                        return_GridDataSet.Tables[_Variables.static_function_GetGroupsVectors].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Exams].Columns["FK_Group"]);

                // Exam-to-question relation on (ID, FK_Group) against (FK_Exam, FK_Group).
                // Questions therefore hang under the exam row of the same group.
                return_GridDataSet.Relations.Add(new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Exams].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Exams].Columns["FK_Group"]
                    }, new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Exam"],
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Group"]
                    });

                // Question-to-answer relation on the three-part question key. The joins above
                // guarantee that a matching parent row exists for each answer.
                return_GridDataSet.Relations.Add(new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["ID"],
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Exam"],
                        return_GridDataSet.Tables[_Variables.static_table_Questions].Columns["FK_Group"]
                    }, new DataColumn[] {
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Question"],
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Exam"],
                        return_GridDataSet.Tables[_Variables.static_table_Answers].Columns["FK_Group"]
                    });
            }
        }

        #endregion
        #region Exam
        /// <summary>
        /// Inserts a new exam, assigns it to _GroupID and returns its new ID. A name that already
        /// exists raises an exception before anything is written.
        /// </summary>
        public int CreateExam(int _CategoryID, int _GroupID, string _Exam, int _CountAnswersToPass, string _EstimatedTime, string _EstimatedTimeWarning, int _CreditCost, int _IsDemo, string _Description) {
            // The check matches the exact name through Exists, and its exception message includes
            // the name.
            if (Exists(_Exam))
                throw new Exception("Exam '" + _Exam + "' already exists !");

            string AQuery = "";
            int r_ID_exam;

            AQuery = " INSERT INTO " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_Exams + " (" + _Variables.static_attribute_Exams_FK_Category + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_Exam + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_CountAnswersToPass + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_EstimatedTime + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_EstimatedTimeWarning + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_CreditCost + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_IsDemo + ", " + Environment.NewLine;
            AQuery += "                                                                                                                                                             " + _Variables.static_attribute_Exams_Description + ") " + Environment.NewLine;
            // INSERT ... SELECT with literal values inserts one row. Integers go in unquoted and
            // strings are escaped and quoted, so a null description is stored as '' rather than
            // NULL.
            AQuery += "SELECT " + _CategoryID + ", " + Environment.NewLine;
            AQuery += "       '" + EscapeSql(_Exam) + "', " + Environment.NewLine;
            AQuery += "       " + _CountAnswersToPass + ", " + Environment.NewLine;
            AQuery += "       '" + EscapeSql(_EstimatedTime) + "', " + Environment.NewLine;
            AQuery += "       '" + EscapeSql(_EstimatedTimeWarning) + "', " + Environment.NewLine;
            AQuery += "       " + _CreditCost + ", " + Environment.NewLine;
            AQuery += "       " + _IsDemo + ", " + Environment.NewLine;
            AQuery += "       '" + EscapeSql(_Description) + "' " + Environment.NewLine;
            // The identity query runs in the same batch right after the insert. Its single value
            // becomes cell (0,0) of the result that GetValue reads.
            AQuery += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;
            // The identity value is converted through its string form into an int.
            r_ID_exam = Convert.ToInt32(private_clsData.GetValue(AQuery, 0, 0).ToString());

            // The group assignment is a separate statement after the insert. If it fails, the exam
            // row already exists without that assignment.
            AddToGroup(r_ID_exam, _GroupID);

            return r_ID_exam;
        }

        /// <summary>
        /// Assigns an exam, found by its name, to a group. If the pair is already assigned, nothing
        /// is inserted.
        /// </summary>
        public void AddToGroup(string _Exam, int _GroupID) {
            string AQuery = "";

            AQuery = " SELECT [ID] " + Environment.NewLine;
            AQuery += "FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_Exams + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_Exams_Exam + " = '" + EscapeSql(_Exam) + "'" + Environment.NewLine;
            // Takes the ID from the first returned row. With duplicate names, which exam is picked
            // depends on the database's row order, since there is no ORDER BY.
            int AID_exam = Convert.ToInt32(private_clsData.GetValue(AQuery, 0, 0).ToString());

            AQuery = " SELECT count(*) AS [Count] " + Environment.NewLine;
            AQuery += "FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_AssignExamsGroups + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_AssignExamsGroups_FK_Exam + " = " + AID_exam + " " + Environment.NewLine;
            AQuery += "AND   " + _Variables.static_attribute_AssignExamsGroups_FK_Group + " = " + _GroupID + " " + Environment.NewLine;
            // Inserts only when the count is "0", so calling this twice with the same exam and
            // group leaves a single assignment row.
            if (private_clsData.GetValue(AQuery, 0, 0).ToString() == "0") {
                AQuery = " INSERT INTO " + _Variables.static_Database +
                         "." + _Variables.static_schema_exam +
                         "." + _Variables.static_table_AssignExamsGroups + " (" +
                                _Variables.static_attribute_AssignExamsGroups_FK_Exam + ", " +
                                _Variables.static_attribute_AssignExamsGroups_FK_Group + ") " + Environment.NewLine;
                AQuery += "SELECT " + AID_exam + ", " + _GroupID + " " + Environment.NewLine;
                private_clsData.ExecuteQuery(AQuery);
            }
        }
        /// <summary>
        /// Same check-then-insert assignment as the name overload, but with the exam ID given
        /// directly. CreateExam uses this one.
        /// </summary>
        public void AddToGroup(int _ExamID, int _GroupID) {
            string AQuery = "";

            AQuery = " SELECT count(*) AS [Count] " + Environment.NewLine;
            AQuery += "FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_AssignExamsGroups + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_AssignExamsGroups_FK_Exam + " = " + _ExamID + " " + Environment.NewLine;
            AQuery += "AND   " + _Variables.static_attribute_AssignExamsGroups_FK_Group + " = " + _GroupID + " " + Environment.NewLine;
            // The count is zero only when this exam and group pair is missing. Only then is the
            // assignment row added, which keeps assignments free of duplicates.
            if (private_clsData.GetValue(AQuery, 0, 0).ToString() == "0") {
                AQuery = " INSERT INTO " + _Variables.static_Database +
                         "." + _Variables.static_schema_exam +
                         "." + _Variables.static_table_AssignExamsGroups + " (" +
                                _Variables.static_attribute_AssignExamsGroups_FK_Exam + ", " +
                                _Variables.static_attribute_AssignExamsGroups_FK_Group + ") " + Environment.NewLine;
                AQuery += "SELECT " + _ExamID + ", " + _GroupID + " " + Environment.NewLine;
                private_clsData.ExecuteQuery(AQuery);
            }
        }

        /// <summary>
        /// Deletes the assignment rows for this exam and group pair. If there are none, the delete
        /// affects no rows and raises no error.
        /// </summary>
        public void RemoveFromGroup(int _ExamID, int _GroupID) {
            string AQuery = "";
            AQuery = " DELETE FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_AssignExamsGroups + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_AssignExamsGroups_FK_Exam + " = " + _ExamID + " " + Environment.NewLine;
            AQuery += "AND   " + _Variables.static_attribute_AssignExamsGroups_FK_Group + " = " + _GroupID + " " + Environment.NewLine;
            private_clsData.ExecuteQuery(AQuery);
        }

        /// <summary>
        /// Removes the exam's group assignments first and then the exam row itself, as two separate
        /// statements.
        /// </summary>
        public void DeleteExam(int _ExamID) {
            string AQuery = "";
            AQuery = " DELETE FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_AssignExamsGroups + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_AssignExamsGroups_FK_Exam + " = " + _ExamID + " " + Environment.NewLine;
            private_clsData.ExecuteQuery(AQuery);

            // This runs after the assignment delete, so no group assignment row is left pointing
            // at the removed exam ID.
            AQuery = " DELETE FROM " + _Variables.static_Database +
                     "." + _Variables.static_schema_exam +
                     "." + _Variables.static_table_Exams + " " + Environment.NewLine;
            AQuery += "WHERE " + _Variables.static_attribute_Exams_ID + " = " + _ExamID + " " + Environment.NewLine;
            private_clsData.ExecuteQuery(AQuery);
        }
        #endregion
    }
}
