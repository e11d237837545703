/*
 * Represents one stored answer to a question. The constructor runs Initialize, which loads the
 * answer row and its picture, video and help rows into DataTables and builds a settings table. The
 * read-only properties then read those tables, and Pictures, Videos and Helps are built from them
 * on first access and kept. Selecting an answer writes a row into the log answers table and
 * remembers its identity in private_AnswerLogID. A later AnswerSeleted, AnswerDeleted or
 * Web_AnswerSeleted on the same instance first deletes that row, and every select and delete path
 * ends by calling Question.QuestionEnd with the current session and user.
 */
using System;
using System.Data;
using System.Collections.Generic;

using bradavel.data;
using bradavel.data.settingstable;
using bradavel.users.data;
using bradavel.languages.foundation;
using bradavel.languages.foundation.translate;

using briraRo.data.picture;
using briraRo.data.video;
using briraRo.data.help;
using briraRo.data.question;


namespace briraRo.data.answer
{
    public class clsAnswer
    {
        /// <summary>
        /// The translator is used only by the Answer getter, and only when the auto-translate
        /// setting is on.
        /// </summary>
        private clsGoogle private_clsGoogle = new clsGoogle();

        private clsData private_clsData;
        private clsUser private_clsUser;
        private clsQuestion private_Question;

        /// <summary>
        /// Holds the answer's row. Every getter that reads it uses Rows[0], so Initialize must have
        /// found a row with the given ID or those getters throw.
        /// </summary>
        private DataTable private_DataTable_Answer;
        private DataTable private_DataTable_Pictures;
        private DataTable private_DataTable_Videos;
        private DataTable private_DataTable_Helps;
        /// <summary>
        /// Reloaded after each insert in the select paths and by GetAnswerLogId, which reads the
        /// log ID from its first row.
        /// </summary>
        private DataTable private_DataTable_Log_Answers;

        /// <summary>
        /// Built at the end of Initialize, which the constructor calls, so it exists before any
        /// property can be read.
        /// </summary>
        private clsSettingsTable private_clsSettingsTable;

        private List<clsPicture> private_Pictures;
        private List<clsVideo> private_Videos;
        private List<clsHelp> private_Helps;

        private int private_AnswerID = 0;
        private string private_SessionID = "";
        /// <summary>
        /// ID of the log row written by the last selection through this instance, 0 when there is
        /// none. A nonzero value makes the select and delete paths delete that row first.
        /// </summary>
        private int private_AnswerLogID = 0;
        private bool private_IsSelected = false;

        //**********************************************************
        //	Konstruktoren
        //**********************************************************

        public clsAnswer(clsData _clsData, int _AnswerID, clsQuestion _Question)
        {
            // The data object, answer ID and question are stored before Initialize runs, because
            // Initialize builds its queries from the ID and runs them through the data object.
            private_clsData = _clsData;

            private_AnswerID = _AnswerID;
            private_Question = _Question;

            Initialize();
        }

        //**********************************************************
        //	Properties
        //**********************************************************

        public int ID
        {
            get
            {
                if ((private_DataTable_Answer != null))
                {
                    // Column constants may carry SQL square brackets, and stripping them gives the
                    // DataTable column name, for example "[ID]" becomes "ID". The value comes from
                    // the loaded row, and the insert paths use it rather than the constructor
                    // argument.
                    return Convert.ToInt32((private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_ID.Replace("[", "").Replace("]", "")]).ToString());
                }
                else return 0;
            }
        }

        public clsQuestion Question
        {
            get
            {
                return private_Question;
            }
            set
            {
                private_Question = value;
            }
        }

        public int Order
        {
            get
            {
                if ((private_DataTable_Answer != null))
                {
                    return Convert.ToInt32((private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_Order.Replace("[", "").Replace("]", "")]).ToString());
                }
                else return 0;
            }
        }

        public string Answer
        {
            get
            {
                if ((private_DataTable_Answer != null))
                {
                    // Translation is tried only when the AutoTranslateAnswers setting is "1" and
                    // the source culture setting differs from the current culture. In every other
                    // case the stored text is returned unchanged.
                    if (private_clsSettingsTable.GetSetting("AutoTranslateAnswers") == "1")
                    {
                        if (private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture") != bradavel.languages.foundation._Variables.static_currentCulture)
                        {
                            string strTranslated = private_clsGoogle.Translate((private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_Answer.Replace("[", "").Replace("]", "")]).ToString(), private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture"), bradavel.languages.foundation._Variables.static_currentCulture);
                            // An empty translation result falls back to the stored text instead of
                            // returning an empty answer.
                            if (strTranslated != "")
                            {
                                return strTranslated;
                            }
                            else
                            {
                                return (private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_Answer.Replace("[", "").Replace("]", "")]).ToString();
                            }
                        }
                        else
                        {
                            return (private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_Answer.Replace("[", "").Replace("]", "")]).ToString();
                        }
                    }
                    else
                    {
                        return (private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_Answer.Replace("[", "").Replace("]", "")]).ToString();
                    }
                }
                else return "";
            }
        }

        public bool IsCorrect
        {
            get
            {
                if ((private_DataTable_Answer != null))
                {
                    // Only the text "1" counts as correct. Any other value, including an empty
                    // cell, gives false.
                    if ((private_DataTable_Answer.Rows[0][_Variables.static_attribute_Answers_IsCorrect.Replace("[", "").Replace("]", "")]).ToString() == "1")
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else return false;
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

        public List<clsPicture> Pictures
        {
            get
            {
                // Built once on first read from the picture rows loaded by Initialize, one
                // clsPicture per row ID. A later Initialize call refreshes the table but not a
                // list that is already built.
                if (private_Pictures == null)
                {
                    private_Pictures = new List<clsPicture>();
                    foreach (DataRow DR in private_DataTable_Pictures.Rows)
                    {
                        private_Pictures.Add(new clsPicture(private_clsData, Convert.ToInt32(DR[_Variables.static_attribute_Pictures_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Pictures;
            }
        }

        public List<clsVideo> Videos
        {
            get
            {
                // Same lazy build as Pictures, one clsVideo per video row, kept after the first
                // read.
                if (private_Videos == null)
                {
                    private_Videos = new List<clsVideo>();
                    foreach (DataRow DR in private_DataTable_Videos.Rows)
                    {
                        private_Videos.Add(new clsVideo(private_clsData, Convert.ToInt32(DR[_Variables.static_attribute_Videos_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Videos;
            }
        }

        public List<clsHelp> Helps
        {
            get
            {
                // Same lazy build as Pictures, one clsHelp per help row, kept after the first
                // read.
                if (private_Helps == null)
                {
                    private_Helps = new List<clsHelp>();
                    foreach (DataRow DR in private_DataTable_Helps.Rows)
                    {
                        private_Helps.Add(new clsHelp(private_clsData, Convert.ToInt32(DR[_Variables.static_attribute_Help_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }
                return private_Helps;
            }
        }

        public bool IsSelected
        {
            get
            {
                return private_IsSelected;
            }
            set
            {
                private_IsSelected = value;
            }
        }

        //**********************************************************
        //	Methode Initialize
        //**********************************************************
        public void Initialize()
        {
            #region Answer

            string strSQL_Answer = "";

            strSQL_Answer = " SELECT * " + Environment.NewLine;
            // Each name has its brackets stripped and is then wrapped again, so "[Answers]" and
            // "Answers" both end up as "[Answers]", bracketed exactly once.
            strSQL_Answer += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Answers.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // The key column is written literally as [ID] and filtered by the answer ID given to
            // the constructor.
            strSQL_Answer += "WHERE [ID]     = " + private_AnswerID.ToString() + " ";

            private_DataTable_Answer = private_clsData.GetDataTable(strSQL_Answer, _Variables.static_table_Answers.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            #endregion Answer

            #region Pictures

            string strSQL_Pictures = "";

            strSQL_Pictures = " SELECT * " + Environment.NewLine;
            strSQL_Pictures += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Pictures.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            // The foreign key constant is inserted as it stands, without bracket stripping, so it
            // must already form a valid column reference by itself.
            strSQL_Pictures += "WHERE " + _Variables.static_attribute_Pictures_FK_Answer + " = " + private_AnswerID.ToString();

            private_DataTable_Pictures = private_clsData.GetDataTable(strSQL_Pictures, _Variables.static_table_Pictures.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            #endregion Pictures

            #region Videos

            string strSQL_Videos = "";

            strSQL_Videos = " SELECT * " + Environment.NewLine;
            strSQL_Videos += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Videos.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            strSQL_Videos += "WHERE " + _Variables.static_attribute_Videos_FK_Answer + " = " + private_AnswerID.ToString();

            private_DataTable_Videos = private_clsData.GetDataTable(strSQL_Videos, _Variables.static_table_Videos.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            #endregion Videos

            #region Helps

            string strSQL_Helps = "";

            strSQL_Helps = " SELECT * " + Environment.NewLine;
            strSQL_Helps += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Help.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            strSQL_Helps += "WHERE " + _Variables.static_attribute_Help_FK_Answer + " = " + private_AnswerID.ToString();

            private_DataTable_Helps = private_clsData.GetDataTable(strSQL_Helps, _Variables.static_table_Help.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            #endregion Helps

            // The settings come from the schema in static_schema_sys rather than the exam schema,
            // and the Answer getter needs them for its translation settings.
            private_clsSettingsTable = new clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);
        }

        //**********************************************************
        //	Weitere Methoden
        //**********************************************************

        public void AnswerSeleted()
        {
            string strSQL = "";

            // Session and user are taken from the owning question, so Question must be set and its
            // User non-null, because the insert below reads UserID.
            private_SessionID = Question.SessionID;
            private_clsUser = Question.User;

            IsSelected = true;

            // Alte ID löschen...
            if (private_AnswerLogID != 0)
            {
                // Removing the earlier log row means repeated selection through this instance
                // replaces that row instead of adding another one.
                strSQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
                strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(strSQL);
            }

            // Neu eintragen
            strSQL = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " (" + _Variables.static_attribute_log_Answers_SessionID + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                              " + _Variables.static_attribute_log_Answers_FK_Answer + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                              " + _Variables.static_attribute_log_Answers_FK_User + ") " + Environment.NewLine;

            // SessionID is the property, which returns the private_SessionID just set. Quotes are
            // doubled so the value stays inside the literal, and null becomes an empty string.
            strSQL += "SELECT '" + (SessionID ?? "").Replace("'", "''") + "', " + Environment.NewLine;
            // ID reads the loaded answer row, not private_AnswerID.
            strSQL += "       " + ID.ToString() + ", " + Environment.NewLine;
            strSQL += "       " + private_clsUser.UserID.ToString() + " " + Environment.NewLine;

            // The identity query runs in the same batch as the insert, so the value GetValue
            // returns is taken as the new log row's ID.
            strSQL += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

            // Kept so the next AnswerSeleted, AnswerDeleted or Web_AnswerSeleted on this instance
            // can delete this row.
            private_AnswerLogID = Convert.ToInt32((private_clsData.GetValue(strSQL, 0, 0)).ToString());

            // Datatable neu
            strSQL = " SELECT * " + Environment.NewLine;
            strSQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
            strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

            // The log table is reloaded so it holds just the row written above.
            private_DataTable_Log_Answers = private_clsData.GetDataTable(strSQL, _Variables.static_table_Answers);

            // QuestionEnd runs only after the log row is written, so it sees the new selection.
            Question.QuestionEnd(private_SessionID, private_clsUser);
        }

        public void AnswerDeleted()
        {
            string strSQL = "";

            // Mirrors AnswerSeleted without the insert. It clears the selection, deletes the
            // remembered log row if there is one, and still ends the question with the question's
            // session and user.
            private_SessionID = Question.SessionID;
            private_clsUser = Question.User;

            IsSelected = false;

            // Alte ID löschen...
            if (private_AnswerLogID != 0)
            {
                strSQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
                strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(strSQL);
            }
            Question.QuestionEnd(private_SessionID, private_clsUser);
        }

        public int GetAnswerLogId(string AnswerID, string _SessionID, clsUser _clsUser)
        {
            string strSQL = "";
            // Returns 0 when no log row matches. If several rows match, the ID of the first
            // returned row is used.
            int iReturn = 0;

            //Datatable neu
            private_SessionID = _SessionID;
            // Overwriting the stored session and user means later calls on this instance use the
            // values passed here. The ID found is returned but not kept in private_AnswerLogID.
            private_clsUser = _clsUser;

            strSQL = " SELECT * " + Environment.NewLine;
            strSQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
            // The answer ID arrives as a string and is compared as a quoted literal with its
            // quotes doubled. The user ID is quoted as well.
            strSQL += "WHERE " + _Variables.static_attribute_log_Answers_FK_Answer + " = '" + AnswerID.ToString().Replace("'", "''") + "'" + Environment.NewLine;
            strSQL += "AND   " + _Variables.static_attribute_log_Answers_SessionID + " = '" + private_SessionID.ToString().Replace("'", "''") + "' " + Environment.NewLine;
            strSQL += "AND   " + _Variables.static_attribute_log_Answers_FK_User + " = '" + private_clsUser.UserID.ToString() + "' " + Environment.NewLine;

            private_DataTable_Log_Answers = private_clsData.GetDataTable(strSQL, _Variables.static_table_Answers);
            if (private_DataTable_Log_Answers.Rows.Count > 0)
            {
                iReturn = Convert.ToInt32((private_DataTable_Log_Answers.Rows[0][_Variables.static_attribute_log_Answers_ID.Replace("[", "").Replace("]", "")]).ToString());
            }

            return iReturn;
        }

        /// <summary>
        /// Same steps as AnswerSeleted, except the session and user come from the caller instead of
        /// the question. QuestionEnd also receives those caller values.
        /// </summary>
        public void Web_AnswerSeleted(string _SessionID, clsUser _clsUser)
        {
            string strSQL = "";

            private_SessionID = _SessionID;
            private_clsUser = _clsUser;

            IsSelected = true;

            // Alte ID löschen...
            if (private_AnswerLogID != 0)
            {
                strSQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
                strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(strSQL);
            }

            // Neu eintragen
            strSQL = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " (" + _Variables.static_attribute_log_Answers_SessionID + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                              " + _Variables.static_attribute_log_Answers_FK_Answer + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                              " + _Variables.static_attribute_log_Answers_FK_User + ") " + Environment.NewLine;

            strSQL += "SELECT '" + (SessionID ?? "").Replace("'", "''") + "', " + Environment.NewLine;
            strSQL += "       " + ID.ToString() + ", " + Environment.NewLine;
            strSQL += "       " + private_clsUser.UserID.ToString() + " " + Environment.NewLine;

            strSQL += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

            private_AnswerLogID = Convert.ToInt32((private_clsData.GetValue(strSQL, 0, 0)).ToString());

            // Datatable neu
            strSQL = " SELECT * " + Environment.NewLine;
            strSQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
            strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

            private_DataTable_Log_Answers = private_clsData.GetDataTable(strSQL, _Variables.static_table_Answers);

            Question.QuestionEnd(private_SessionID, private_clsUser);
        }

        /// <summary>
        /// Deletes the log row whose ID is passed in, for example one returned by GetAnswerLogId,
        /// and stores that ID. Passing 0 skips the delete but still clears the selection and calls
        /// QuestionEnd.
        /// </summary>
        public void Web_AnswerDeleted(int AnswerLogId)
        {
            string strSQL = "";
            private_AnswerLogID = AnswerLogId;
            private_SessionID = Question.SessionID;
            private_clsUser = Question.User;

            IsSelected = false;

            // Alte ID löschen...
            if (private_AnswerLogID != 0)
            {
                strSQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
                strSQL += "WHERE " + _Variables.static_attribute_log_Answers_ID + " = " + private_AnswerLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(strSQL);
            }
            Question.QuestionEnd(private_SessionID, private_clsUser);
        }
    }
}
