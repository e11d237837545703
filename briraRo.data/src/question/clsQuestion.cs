/*
 * Loads one exam question when constructed, along with its chapters, pictures, videos, help
 * entries and answers, and records in a log table how a session works through it. Initialize runs
 * every query up front and keeps the raw DataTables. The Answers, Pictures, Videos and Helps
 * properties turn rows into objects on first access and cache them. Question and Description text
 * can be machine-translated when the settings table enables it. QuestionStart inserts a log row
 * and keeps its identity, which the IsMarked setter and QuestionEnd then update, so QuestionStart
 * has to come first; IsAnalyse makes IsMarked read a session's stored flag instead.
 */
using System;
using System.Collections.Generic;
using System.Data;

using bradavel.data;
using bradavel.data.settingstable;
using bradavel.users.data;
using bradavel.network;
using bradavel.foundation;
using bradavel.foundation.datetime;
using bradavel.languages.foundation;
using bradavel.languages.foundation.translate;

using briraRo.foundation;

using briraRo.data;
using briraRo.data.question;
using briraRo.data.answer;
using briraRo.data.picture;
using briraRo.data.video;
using briraRo.data.help;

namespace briraRo.data.question
{
    public class clsQuestion
    {
        /// <summary>
        /// Used only to look up the localized message for the exception thrown when QuestionStart
        /// cannot read back its log row.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// Translation client used by Question and Description when auto-translation is switched on
        /// in the settings table.
        /// </summary>
        private clsGoogle private_clsGoogle = new clsGoogle();

        /// <summary>
        /// Key of the exam question; every query in Initialize filters on it.
        /// </summary>
        private int private_QuestionID = 0;
        private clsData private_clsData;
        private string private_SessionID = "";
        private DateTime private_Start;
        private DateTime private_Finish;
        private string private_QuestionTime = "";
        /// <summary>
        /// Identity of the log row created by QuestionStart. Zero means no row exists yet, and both
        /// QuestionStart and QuestionEnd branch on that.
        /// </summary>
        private int private_QuestionLogID = 0; 
        private bool private_IsMarked = false;

        private clsUser private_clsUser;
        
        /// <summary>
        /// Holds the single row selected by ID; ID, Order, Question and Description all read
        /// Rows[0] of it.
        /// </summary>
        private DataTable private_DataTable_Question = null;
        private DataTable private_DataTable_Chapters = null;
        private DataTable private_DataTable_Pictures = null;
        private DataTable private_DataTable_Videos = null;
        private DataTable private_DataTable_Helps = null;
        private DataTable private_DataTable_Answers = null;
        /// <summary>
        /// View over the answers table that the Answers property sorts by the Order column before
        /// building objects.
        /// </summary>
        private DataView private_DataView_Answers = null;

        /// <summary>
        /// Log row reloaded after QuestionStart and QuestionEnd; a null value here also tells
        /// QuestionStart that no log exists yet.
        /// </summary>
        private DataTable private_DataTable_Log_Questions = null;
        
        private bool private_IsAnalyse = false;
        
        /// <summary>
        /// Settings source created at the end of Initialize; Question and Description read the
        /// translation switches from it.
        /// </summary>
        private clsSettingsTable private_clsSettingsTable = null;

        /// <summary>
        /// Lazily built caches; each stays null until its property is first read and is then reused
        /// without reloading.
        /// </summary>
        private List<clsAnswer> private_Answers = null;
        private List<clsPicture> private_Pictures = null;
        private List<briraRo.data.video.clsVideo> private_Videos = null;
        private List<clsHelp> private_Helps = null;


        /// <summary>
        /// Construction loads all data at once through Initialize, so the database must be
        /// reachable here and not only on later property reads.
        /// </summary>
        public clsQuestion(clsData _clsData, int _QuestionID)
        {
            private_clsData = _clsData;
            private_QuestionID = _QuestionID;
            Initialize();
        }

        /// <summary>
        /// Doubles each single quote so a session id stays inside one quoted SQL literal, for
        /// example "a'b" becomes "a''b"; null passes through unchanged.
        /// </summary>
        private static string EscapeSql(string _Value)
        {
            return _Value == null ? null : _Value.Replace("'", "''");
        }

        public int ID
        {
            get
            {
                if (private_DataTable_Question != null)
                {
                    // Column names in _Variables may carry square brackets for SQL use, so they
                    // are stripped before indexing the DataRow; this assumes the question query
                    // returned at least one row.
                    return Convert.ToInt32(private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_ID.Replace("[", "").Replace("]", "")].ToString());
                }
                return 0;
            }
        }

        public int Order
        {
            get
            {
                if (private_DataTable_Question != null)
                {
                    return Convert.ToInt32(private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Order.Replace("[", "").Replace("]", "")].ToString());
                }
                return 0;
            }
        }


        public string Question
        {

            get
            {
                if (private_DataTable_Question != null)
                {
                    // Translation runs only when the setting is exactly "1" and the configured
                    // source culture differs from the current UI culture. For example, source "de"
                    // and current "en" translates, while source "en" and current "en" returns the
                    // stored text.
                    if (private_clsSettingsTable.GetSetting("AutoTranslateQuestions") == "1")
                    {
                        if (private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture") != bradavel.languages.foundation._Variables.static_currentCulture)
                        {
                            // A new translation request is made on every read of this property
                            // because the result is not cached.
                            string s = private_clsGoogle.Translate(private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Question.Replace("[", "").Replace("]", "")].ToString(), private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture"), bradavel.languages.foundation._Variables.static_currentCulture);

                            // An empty translation result falls back to the untranslated database
                            // text, so callers always receive some text while the question row is
                            // loaded.
                            if (s != "")
                            {
                                return s;
                            }
                            else
                            {
                                return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Question.Replace("[", "").Replace("]", "")].ToString();
                            }
                        }
                        else
                        {
                            return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Question.Replace("[", "").Replace("]", "")].ToString();
                        }
                    }
                    else
                    {
                        return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Question.Replace("[", "").Replace("]", "")].ToString();
                    }
                }
                
                // An empty string is returned only when no question table was loaded.
                return "";
            }
        }

        public bool HasMultipleAnswers
        {

            get
            {
                if (private_DataTable_Question != null)
                {
                    // Reading Answers here builds the answer list if it does not exist yet.
                    if (Answers == null)
                    {
                        return false;
                    }
                    else if (Answers.Count == 0)
                    {
                        return false;
                    }
                    else
                    {
                        // Counts the answers flagged correct. For example, two correct answers out
                        // of four gives i = 2 and so true, while exactly one gives false.
                        int i = 0;
                        foreach (clsAnswer answer in Answers)
                        {
                            if (answer.IsCorrect)
                            {
                                i++;
                            }
                        }
                        if (i > 1)
                        {
                            return true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                }
                return false;
            }
        }

        public string Description
        {

            get
            {
                if (private_DataTable_Question != null)
                {
                    if (private_clsSettingsTable.GetSetting("AutoTranslateQuestions") == "1")
                    {
                        // Same translation rules as Question: the switch must be "1" and the
                        // source culture must differ from the current culture, and an empty result
                        // falls back to the stored description.
                        if (private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture") != bradavel.languages.foundation._Variables.static_currentCulture)
                        {
                            string s = private_clsGoogle.Translate(private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Description.Replace("[", "").Replace("]", "")].ToString(), private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture"), bradavel.languages.foundation._Variables.static_currentCulture);

                            if (s != "")
                            {
                                return s;
                            }
                            else
                            {
                                return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Description.Replace("[", "").Replace("]", "")].ToString();
                            }
                        }
                        else
                        {
                            return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Description.Replace("[", "").Replace("]", "")].ToString();
                        }
                    }
                    else
                    {
                        return private_DataTable_Question.Rows[0][_Variables.static_attribute_Questions_Description.Replace("[", "").Replace("]", "")].ToString();
                    }
                }
                return "";
            }
        }

        public string Chapters
        {
            get
            {
                // Joins the chapter names with the separator and then trims the trailing one. With
                // chapters "A" and "B" and separator ", ", the loop builds "A, B, " and the trim
                // leaves "A, B"; with no chapters the result is "".
                string str = "";

                if (private_DataTable_Chapters != null)
                {
                    foreach (DataRow dr in private_DataTable_Chapters.Rows)
                    {
                        str += dr["Chapter"].ToString() + _Variables.static_ChapterSeperator;
                    }
                    if (str.Length > _Variables.static_ChapterSeperator.Length)
                    {
                        str = str.Substring(0, str.Length - _Variables.static_ChapterSeperator.Length);
                    }
                }
                return str;
            }
        }

        public string SessionID
        {
            get
            {
                return private_SessionID;
            }
            set
            {
                private_SessionID = value;
            }
        }

        public string QuestionTime
        {
            get
            {
                return private_QuestionTime;
            }
            set
            {
                private_QuestionTime = value;
            }
        }

        public clsUser User
        {
            get
            {
                return private_clsUser;
            }
            set
            {
                private_clsUser = value;
            }
        }

        public bool IsMarked
        {
            get
            {
                
                // Outside analyse mode the flag kept in memory is the source of truth, because the
                // setter and the log calls keep it current.
                if (!IsAnalyse)
                {
                    return private_IsMarked;
                }
                else
                {
                    // In analyse mode the flag is read back from the log table for this session
                    // and question, which lets a finished session be reviewed.
                    string strQuery = "";
                    
                    strQuery = " SELECT [IsMarked] " + Environment.NewLine;
                    strQuery += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                    strQuery += "WHERE " + _Variables.static_attribute_log_Questions_SessionID + " = '" + EscapeSql(SessionID) + "' " + Environment.NewLine;
                    strQuery += "AND   " + _Variables.static_attribute_log_Questions_FK_Question + " = " + ID.ToString() + " " + Environment.NewLine;

                    try
                    {
                        // Only a stored value whose text is "1" counts as marked; any other value,
                        // or any error while querying, yields false.
                        if (private_clsData.GetValue(strQuery, 0, 0).ToString() == "1")
                        {
                            private_IsMarked = true;
                        }
                        else
                        {
                            private_IsMarked = false;
                        }
                    }
                    catch
                    {
                        private_IsMarked = false;
                    }

                    return private_IsMarked;
                }
            }
            set
            {
                string strQuery = "";
                // The memory flag is always updated, but the database is written only outside
                // analyse mode, so reviewing a session never changes its log.
                private_IsMarked = value;
                if (!IsAnalyse)
                {
                    strQuery = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                    if (private_IsMarked)
                    {
                        strQuery += "SET " + _Variables.static_attribute_log_Questions_IsMarked + " = 1 " + Environment.NewLine;
                    }
                    else
                    {
                        strQuery += "SET " + _Variables.static_attribute_log_Questions_IsMarked + " = 0 " + Environment.NewLine;
                    }
                    // Targets the log row created by QuestionStart; before that call the stored id
                    // is still 0.
                    strQuery += "WHERE " + _Variables.static_attribute_log_Questions_ID + " = " + private_QuestionLogID + " " + Environment.NewLine;

                    private_clsData.ExecuteQuery(strQuery);
                }
            }
        }

        public bool IsAnsweredCorrect
        {
            get
            {
                // Without a session nothing has been answered, so the result is false.
                if (SessionID != "")
                {
                    // Every answer must have its selection match its correctness. For example,
                    // with A and C correct and only A selected, C fails the check and the result
                    // is false; with a session set but no answers at all, the loop never runs and
                    // the result is true.
                    foreach (clsAnswer clsAnswer in Answers)
                    {
                        if (clsAnswer.IsCorrect != clsAnswer.IsSelected)
                        {
                            return false;
                        }
                    }
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Switches IsMarked between the in-memory flag with database writes and a read-only lookup
        /// of the stored flag.
        /// </summary>
        public bool IsAnalyse
        {
            get
            {
                return private_IsAnalyse;
            }
            set
            {
                private_IsAnalyse = value;
            }
        }

        public List<clsAnswer> Answers
        {
            get
            {
                if (private_Answers == null)
                {
                    private_Answers = new List<clsAnswer>();
                    // Clears any filter on the shared view so that every answer row of this
                    // question is included before sorting by the Order column.
                    private_DataView_Answers.RowFilter = "";
                    private_DataView_Answers.Sort = "Order";
                    foreach (DataRowView ddr in private_DataView_Answers)
                    {
                        // Each answer gets this question as its parent, so answer objects can
                        // reach the question they belong to.
                        private_Answers.Add(new clsAnswer(private_clsData, Convert.ToInt32(ddr[_Variables.static_attribute_Answers_ID.Replace("[", "").Replace("]", "")].ToString()),this));
                    }
                }
                return private_Answers;
            }
        }

        public List<clsPicture> Pictures
        {
            get
            {
                if (private_Pictures == null)
                {
                    private_Pictures = new List<clsPicture>();
                    // Creates one object per row id; the object then loads its own data from the
                    // id. An empty table gives an empty list, not null.
                    foreach (DataRow dr in private_DataTable_Pictures.Rows)
                    {
                        private_Pictures.Add(new clsPicture(private_clsData,Convert.ToInt32(dr[_Variables.static_attribute_Pictures_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Pictures;
            }
        }

        public List<clsVideo> Videos
        {
            get
            {
                if (private_Videos == null)
                {
                    private_Videos = new List<clsVideo>();
                    foreach (DataRow dr in private_DataTable_Videos.Rows)
                    {
                        private_Videos.Add(new clsVideo(private_clsData, Convert.ToInt32(dr[_Variables.static_attribute_Videos_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Videos;
            }
        }

        public List<clsHelp> Helps
        {
            get
            {
                if (private_Helps == null)
                {
                    private_Helps = new List<clsHelp>();
                    foreach (DataRow dr in private_DataTable_Helps.Rows)
                    {
                        private_Helps.Add(new clsHelp(private_clsData, Convert.ToInt32(dr[_Variables.static_attribute_Help_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Helps;
            }
        }

        /// <summary>
        /// Loads the question, chapters, pictures, videos, help entries and answers in that order,
        /// then creates the settings table. Calling it again replaces the DataTables but does not
        /// clear lists that the lazy properties have already built.
        /// </summary>
        public void Initialize()
        {
            //Load Question
            // ==============
            string strQuery = "";

            strQuery = " SELECT * " + Environment.NewLine;
            // Brackets are stripped and then added again, so "[exam]" and "exam" both become
            // "[exam]" in the query.
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            strQuery += "WHERE [ID]     = " + private_QuestionID.ToString() + " ";

            private_DataTable_Question = private_clsData.GetDataTable(strQuery, _Variables.static_table_Questions.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            //Load Chapters
            // ==============
            strQuery = " SELECT c.* " + Environment.NewLine;
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Chapters.Replace("[", "").Replace("]", "") + "] c " + Environment.NewLine;
            strQuery += "INNER JOIN [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignQuestionsChapters.Replace("[", "").Replace("]", "") + "] a " + Environment.NewLine;
            // Chapters link to the question only through the assignment table, so the join keeps
            // the chapters assigned to this question.
            strQuery += "ON c.[ID] = a.[FK_Chapter] ";
            strQuery += "WHERE a.[FK_Question]  = " + private_QuestionID.ToString() + " ";

            private_DataTable_Chapters = private_clsData.GetDataTable(strQuery, _Variables.static_table_Chapters.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            //Load Pictures
            // ==============
            strQuery = " SELECT * " + Environment.NewLine;
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Pictures.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // Unlike the FROM clause, the filter column is inserted exactly as stored in
            // _Variables.
            strQuery += "WHERE " + _Variables.static_attribute_Pictures_FK_Question + " = " + private_QuestionID.ToString();

            private_DataTable_Pictures = private_clsData.GetDataTable(strQuery, _Variables.static_table_Pictures.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            //Load Videos
            // ==============
            strQuery = " SELECT * " + Environment.NewLine;
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Videos.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            strQuery += "WHERE " + _Variables.static_attribute_Videos_FK_Question + " = " + private_QuestionID.ToString();

            private_DataTable_Videos = private_clsData.GetDataTable(strQuery, _Variables.static_table_Videos.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            //Load Help
            // ==============
            strQuery = " SELECT * " + Environment.NewLine;
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Help.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            strQuery += "WHERE " + _Variables.static_attribute_Help_FK_Question + " = " + private_QuestionID.ToString();

            private_DataTable_Helps = private_clsData.GetDataTable(strQuery, _Variables.static_table_Help.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            //Load Answers
            // ==============
            strQuery = " SELECT * " + Environment.NewLine;
            strQuery += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Answers.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // The query already sorts by order, and the Answers property sorts the view by Order
            // again when it builds the list.
            strQuery += "WHERE [FK_Question]     = " + private_QuestionID.ToString() + " ";
            strQuery += "ORDER BY [ORDER] ";

            private_DataTable_Answers = private_clsData.GetDataTable(strQuery, _Variables.static_table_Answers.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));
            // The view is built once here; the Answers property relies on it being set before its
            // first read.
            private_DataView_Answers = new DataView(private_DataTable_Answers);


            //Create SETTING Part
            // =====================

            private_clsSettingsTable = new clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);

        }

        /// <summary>
        /// Stores the session and user, then creates a log row only if none exists yet, so a
        /// repeated call keeps the first start time and row; the user must not be null because its
        /// UserID is read.
        /// </summary>
        public void QuestionStart(string _SessionID,clsUser _clsUser)
        {
            string strQuery = "";

            private_SessionID = _SessionID;
            private_clsUser = _clsUser;

            if (private_QuestionLogID == 0 || private_DataTable_Log_Questions == null)
            {
                strQuery = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " (" + _Variables.static_attribute_log_Questions_SessionID + ", " + Environment.NewLine;
                strQuery += "                                                                                                                                                                " + _Variables.static_attribute_log_Questions_FK_Question + ", " + Environment.NewLine;
                strQuery += "                                                                                                                                                                " + _Variables.static_attribute_log_Questions_FK_User + ", " + Environment.NewLine;
                strQuery += "                                                                                                                                                                " + _Variables.static_attribute_log_Questions_IsMarked + ", " + Environment.NewLine;
                strQuery += "                                                                                                                                                                " + _Variables.static_attribute_log_Questions_Start + ") " + Environment.NewLine;
                strQuery += "SELECT '" + EscapeSql(_SessionID) + "', " + Environment.NewLine;
                strQuery += "       " + ID.ToString() + ", " + Environment.NewLine;
                strQuery += "       " + private_clsUser.UserID.ToString() + ", " + Environment.NewLine;

                // In analyse mode this reads the stored flag back from the database, otherwise it
                // uses the flag in memory.
                if (IsMarked)
                {
                    strQuery += "       1, " + Environment.NewLine;
                }
                else
                {
                    strQuery += "       0, " + Environment.NewLine;
                }

                strQuery += "       '" + new clsDateTime().GetSQLDateTime(DateTime.Now) + "' " + Environment.NewLine;
                // The insert and the identity lookup run in one batch, so GetValue at cell (0, 0)
                // returns the id of the row just inserted.
                strQuery += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

                private_QuestionLogID = Convert.ToInt32(private_clsData.GetValue(strQuery, 0, 0).ToString());

                strQuery = " SELECT * " + Environment.NewLine;
                strQuery += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                strQuery += "WHERE " + _Variables.static_attribute_log_Questions_ID + " = " + private_QuestionLogID.ToString() + Environment.NewLine;

                // Reloads the new row so the start time is taken from what the database stored
                // rather than from the local clock value.
                private_DataTable_Log_Questions = private_clsData.GetDataTable(strQuery, _Variables.static_table_Questions);
                // Exactly one row is expected for the new id; otherwise a localized exception is
                // thrown, falling back to the built-in English text.
                if (private_DataTable_Log_Questions.Rows.Count == 1)
                {
                    private_Start = Convert.ToDateTime(private_DataTable_Log_Questions.Rows[0][_Variables.static_attribute_log_Questions_Start.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                {
                    throw new Exception(private_clsLanguages.GetText("clsQuestion.QuestionStart.Exception", briraRo.foundation._Variables.static_LanguageNamespace, "Unable to create Question log !"));
                }
            }
        }

        /// <summary>
        /// Updates the log only when QuestionStart has created a row; otherwise it just stores the
        /// session and user.
        /// </summary>
        public void QuestionEnd(string _SessionID,clsUser _clsUser)
        {
            string strQuery = "";

            private_SessionID = _SessionID;
            private_clsUser = _clsUser;

            if (private_QuestionLogID != 0 && private_DataTable_Log_Questions != null)
            {
                strQuery = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                // Writes the end time and the current mark flag together, so the logged mark
                // matches its state at the moment the question is left.
                strQuery += "SET " + _Variables.static_attribute_log_Questions_End + " =  '" + new clsDateTime().GetSQLDateTime(DateTime.Now) + "', " + Environment.NewLine;

                if (IsMarked)
                {
                    strQuery += "  " + _Variables.static_attribute_log_Questions_IsMarked + " = 1 " + Environment.NewLine;
                }
                else
                {
                    strQuery += "  " + _Variables.static_attribute_log_Questions_IsMarked + " = 0 " + Environment.NewLine;

                }
                strQuery += "WHERE " + _Variables.static_attribute_log_Questions_ID + " = " + private_QuestionLogID + " " + Environment.NewLine;

                private_clsData.ExecuteQuery(strQuery);

                strQuery = " SELECT * " + Environment.NewLine;
                strQuery += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                strQuery += "WHERE " + _Variables.static_attribute_log_Questions_ID + " = " + private_QuestionLogID.ToString() + Environment.NewLine;

                // Reloads the row so the kept log table reflects the end time just written.
                private_DataTable_Log_Questions = private_clsData.GetDataTable(strQuery, _Variables.static_table_Questions);
                
            }
        }
    }
}
