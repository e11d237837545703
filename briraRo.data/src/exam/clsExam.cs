/*
 * Loads one exam and everything attached to it from the database: the exam row, its pictures,
 * videos, help entries, category, assigned questions and the system settings. It then runs a timed
 * session for a user and can later rebuild a finished session for review. Both constructors end in
 * Initialize, which fills the DataTables that the row-reading properties and the lazy lists depend
 * on. ExamStart charges credits, writes a log row, reads back its session id and starts a
 * one-second timer; the timer handler reports progress through TimerElapsed and, once time is up,
 * calls ExamFinish and raises Finished. ExamAnalyse reads the log tables of a stored session and
 * marks the question and answer objects for display.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Timers;

using briraRo.data;
using briraRo.data.answer;
using briraRo.data.category;
using briraRo.data.help;
using briraRo.data.picture;
using briraRo.data.question;
using briraRo.data.video;
using bradavel.data;
using bradavel.data.settingstable;
using bradavel.foundation.datetime;
using bradavel.languages.foundation;
using bradavel.languages.foundation.translate;
using bradavel.users.data;

namespace briraRo.data.exam
{
    /// <summary>
    /// </summary>
    public class clsExam
    {

        #region Properties

        #region Initial
        /// <summary>
        /// Data access object passed in by both constructors. It runs every query here and is
        /// handed on to each category, question, picture, video and help object built from this
        /// exam.
        /// </summary>
        private clsData         private_clsData;
        #endregion

        #region Internal

        /// <summary>
        /// Primary key of the exam. The int constructor sets it directly and the string constructor
        /// looks it up. Initialize filters every child query by it, so it must be set before
        /// Initialize runs.
        /// </summary>
        private int             private_ExamID          = 0;
        /// <summary>
        /// Set to the local clock by ExamStart. The timer handler subtracts it from the current
        /// time to get the elapsed time.
        /// </summary>
        private DateTime        private_Start;
        /// <summary>
        /// Start plus EstimatedTime, computed in ExamStart; the timer handler counts the remaining
        /// time down to this moment.
        /// </summary>
        private DateTime        private_Finish;
        /// <summary>
        /// Empty until ExamStart reads it back from the new log row, or until ExamAnalyse or the
        /// SessionID setter assigns it. Success, ExamFinish and ExamAnalyse use it to select log
        /// rows.
        /// </summary>
        private string          private_SessionID       = "";
        /// <summary>
        /// Holds a text such as "12 Min." or "-" written by ExamAnalyse; it is not computed on
        /// read.
        /// </summary>
        private string          private_ExamTime        = "";
        /// <summary>
        /// Identity of the exam log row inserted by ExamStart. ExamFinish updates or deletes that
        /// row by this value, and it stays 0 if ExamStart never reached the insert.
        /// </summary>
        private int             private_ExamLogID       = 0;
        /// <summary>
        /// Created only in ExamStart after the session row is confirmed. It is set back to null
        /// when the exam ends.
        /// </summary>
        private Timer           private_Timer;
        /// <summary>
        /// Set once by the first ExamFinish call and never reset. After that, further ExamFinish
        /// calls and any pending timer ticks return at once, so one instance closes one session
        /// only once.
        /// </summary>
        private bool            private_IsFinished      = false;
        #endregion

        #region Object Properties
        /// <summary>
        /// User who is charged and logged. It must be set, through ExamStart, the User setter or
        /// UserDetails, before UserHasEnoughCredits is called.
        /// </summary>
        private clsUser         private_clsUser;
        #endregion

        #region DataTables
        /// <summary>
        /// Result of the exam query in Initialize. Every exam property reads only Rows[0] of it, so
        /// those properties need at least one row matching the ID.
        /// </summary>
        private DataTable       private_DataTable_Exam;
        #endregion

        #region Object Properties

        #region Sub Object
        /// <summary>
        /// Built in Initialize from FK_Category, so it reflects the exam row loaded just before it.
        /// </summary>
        private clsCategory     private_Category;
        #endregion

        #region DataTables
        /// <summary>
        /// Picture rows whose foreign key equals the exam ID; the Pictures list is built from this
        /// table on first access.
        /// </summary>
        private DataTable       private_DataTable_Pictures;
        /// <summary>
        /// Video rows for this exam; source of the lazy Videos list.
        /// </summary>
        private DataTable       private_DataTable_Videos;
        /// <summary>
        /// Help rows for this exam; source of the lazy Helps list.
        /// </summary>
        private DataTable       private_DataTable_Helps;

        /// <summary>
        /// Questions linked to this exam through the assignment table, as loaded by Initialize.
        /// </summary>
        private DataTable       private_DataTable_Questions;
        /// <summary>
        /// View over the question table. The Questions property clears its filter and sorts it by
        /// the "Order" column before reading it.
        /// </summary>
        private DataView        private_DataView_Questions;

        /// <summary>
        /// Replaced by ExamStart, Web_SessionId and ExamAnalyse, each with its own query, so its
        /// content depends on which of them ran last.
        /// </summary>
        private DataTable       private_DataTable_Log_Exams;
        /// <summary>
        /// Created by ExamAnalyse only; it gives indexed access to the session's exam log row.
        /// </summary>
        private DataView        private_DataView_Log_Exams;

        /// <summary>
        /// Question log rows of the session, loaded by ExamAnalyse.
        /// </summary>
        private DataTable       private_DataTable_Log_Questions;
        /// <summary>
        /// ExamAnalyse sets a RowFilter on this view for each question in turn to find that
        /// question's log row.
        /// </summary>
        private DataView        private_DataView_Log_Questions;

        /// <summary>
        /// Answer log rows of the session, loaded by ExamAnalyse.
        /// </summary>
        private DataTable       private_DataTable_Log_Answers;
        /// <summary>
        /// ExamAnalyse filters this view by answer ID; a matching row marks that answer as
        /// selected.
        /// </summary>
        private DataView        private_DataView_Log_Answers;

        /// <summary>
        /// Created last in Initialize. The Exam and Description getters read their translation
        /// settings from it, so they work only after Initialize has finished.
        /// </summary>
        private clsSettingsTable private_clsSettingsTable;
        #endregion

        #region Lists
        /// <summary>
        /// Built on first read of Questions and cached from then on. A later call to Initialize
        /// does not clear it, so the list keeps the questions of the first load.
        /// </summary>
        private List<clsQuestion>   private_Questions;
        /// <summary>
        /// Lazily built and cached like the question list.
        /// </summary>
        private List<clsPicture>    private_Pictures;
        /// <summary>
        /// Lazily built and cached like the question list.
        /// </summary>
        private List<clsVideo>      private_Videos;
        /// <summary>
        /// Lazily built and cached like the question list.
        /// </summary>
        private List<clsHelp>       private_Helps;
        #endregion
        #endregion

        #endregion

        #region Event HandlerS
        /// <summary>
        /// Raised on each timer tick while a subscriber exists, with elapsed and remaining time as
        /// hh:mm:ss text. The flag is true once the remaining time is at or below
        /// EstimatedTimeWarning. The timer has no SynchronizingObject, so handlers run on a
        /// thread-pool thread.
        /// </summary>
        public event clsExam_TimerElapsed_EventHandler  TimerElapsed;
        public delegate void clsExam_TimerElapsed_EventHandler(string _ElapsedTime, string _RemainingTime, bool _WithWarning);

        /// <summary>
        /// Raised only from the timer handler, after ExamFinish(false), when time runs out. A
        /// direct call to ExamFinish does not raise it.
        /// </summary>
        public event clsExam_Finished_EventHandler      Finished;
        public delegate void clsExam_Finished_EventHandler();
        #endregion

        #region Language methods
        /// <summary>
        /// Used in ExamStart to fetch the localized text of the exception thrown when no session
        /// row is found.
        /// </summary>
        clsLanguages            private_clsLanguages    = new clsLanguages();
        #endregion

        #region Translate methods
        /// <summary>
        /// Translator used by the Exam and Description getters. It is called on every read, because
        /// its results are not cached.
        /// </summary>
        clsGoogle               private_clsGoogle       = new clsGoogle();
        #endregion

        #region vb.net methods

        #region 1.0.3707.31473
        /// <summary>
        /// Takes the exam ID as given, then loads everything through Initialize.
        /// </summary>
        public clsExam(clsData _clsData, int _ExamID)
        {
            private_clsData = _clsData;
            private_ExamID = _ExamID;

            Initialize();
        }

        /// <summary>
        /// Resolves the exam by the exact text of its [Exam] column. It takes the first cell of the
        /// lookup result as the ID, then calls Initialize like the other constructor.
        /// </summary>
        public clsExam(clsData _clsData, String _Exam)
        {
            private_clsData = _clsData;

            // exam
            String _SQL = "";

            _SQL = " SELECT [ID] " + Environment.NewLine;
            // Each configured name has its brackets stripped and is then wrapped in brackets
            // again, so a setting such as "[Exams]" or "Exams" both become [Exams]. The same
            // pattern appears throughout this class.
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // SqlQuote doubles any single quote in the name so it stays inside the quoted literal.
            _SQL += "WHERE [Exam] = '" + SqlQuote(_Exam) + "'";

            private_ExamID = Convert.ToInt32(private_clsData.GetValue(_SQL, 0, 0));

            Initialize();
        }
        #endregion
        #endregion

        #region properties

        #region 1.0.99.35232
        /// <summary>
        /// Returns 0 when the exam table is null; otherwise it parses column ID of the first row
        /// through its string form.
        /// </summary>
        public int ID
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToInt32(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_ID.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                    return 0;
            }
        }

        /// <summary>
        /// Foreign key of the category. Initialize reads it to build private_Category.
        /// </summary>
        public int FK_Category
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToInt32(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_FK_Category.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                    return 0;
            }
        }

        public clsCategory Category
        {
            get
            {
                return private_Category;
            }
        }

        /// <summary>
        /// Returns the stored exam name, or a translation of it. It translates only when setting
        /// "AutoTranslateExam" is "1" and "AutoTranslateSourceCulture" differs from the current
        /// culture. An empty translation falls back to the stored text.
        /// </summary>
        public string Exam
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    if (private_clsSettingsTable.GetSetting("AutoTranslateExam") == "1")
                    {
                        if(private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture") != bradavel.languages.foundation._Variables.static_currentCulture)
                        {
                            String _TranslatedText = private_clsGoogle.Translate(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Exam.Replace("[", "").Replace("]", "")].ToString(), private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture"), bradavel.languages.foundation._Variables.static_currentCulture);

                            if (_TranslatedText != "")
                            {
                                return _TranslatedText;
                            }
                            else
                            {
                                return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Exam.Replace("[", "").Replace("]", "")].ToString();
                            }
                        }
                        else
                        {
                            return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Exam.Replace("[", "").Replace("]", "")].ToString();
                        }

                    }
                    else
                    {
                        return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Exam.Replace("[", "").Replace("]", "")].ToString();
                    }
                }
                else
                    return "";
            }
        }


        /// <summary>
        /// Reads the literal column "CountQuestions" rather than a name from _Variables, so the
        /// exam query must return a column with exactly that name.
        /// </summary>
        public int QuestionsCount
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToInt32(private_DataTable_Exam.Rows[0]["CountQuestions"].ToString());
                }
                else
                    return 0;
            }
        }

        /// <summary>
        /// Column value parsed through its string form; a null database value would give an empty
        /// string, which Convert.ToInt32 rejects with a FormatException.
        /// </summary>
        public int CountAnswersToPass
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToInt32(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_CountAnswersToPass.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                    return 0;
            }
        }

        /// <summary>
        /// Expected as "hh:mm:ss", since the three parts below and ExamStart cut it at fixed
        /// positions 0, 3 and 6. It is "00:00:00" when no exam table exists.
        /// </summary>
        public String EstimatedTime
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_EstimatedTime.Replace("[", "").Replace("]", "")].ToString();
                }
                else
                    return "00:00:00";
            }
        }

        public String EstimatedSeconds
        {
            get
            {
                // For "01:30:15" this returns "15"; a text shorter than eight characters makes
                // Substring throw.
                return EstimatedTime.Substring(6, 2);
            }
        }

        public String EstimatedMinutes
        {
            get
            {
                // For "01:30:15" this returns "30".
                return EstimatedTime.Substring(3, 2);
            }
        }

        public String EstimatedHours
        {
            get
            {
                // For "01:30:15" this returns "01".
                return EstimatedTime.Substring(0, 2);
            }
        }

        /// <summary>
        /// Threshold in the same "hh:mm:ss" form. The timer handler compares the remaining time
        /// against it to set the warning flag of TimerElapsed.
        /// </summary>
        public String EstimatedTimeWarning
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_EstimatedTimeWarning.Replace("[", "").Replace("]", "")].ToString();
                }
                else
                    return "00:00:00";
            }
        }

        public String EstimatedSecondsWarning
        {
            get
            {
                return EstimatedTimeWarning.Substring(6, 2);
            }
        }

        public String EstimatedMinutesWarning
        {
            get
            {
                return EstimatedTimeWarning.Substring(3, 2);
            }
        }

        public String EstimatedHoursWarning
        {
            get
            {
                return EstimatedTimeWarning.Substring(0, 2);
            }
        }

        /// <summary>
        /// Number of credits ExamStart subtracts from the user for a non-demo exam.
        /// UserHasEnoughCredits compares the balance against it.
        /// </summary>
        public int CreditCost
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToInt32(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_CreditCost.Replace("[", "").Replace("]", "")].ToString());
                }
                else
                    return 0;
            }
        }

        /// <summary>
        /// When true, ExamStart does not touch the user's credits.
        /// </summary>
        public Boolean IsDemo
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    return Convert.ToBoolean(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_IsDemo.Replace("[", "").Replace("]", "")]);
                }
                else
                    return false;
            }
        }

        /// <summary>
        /// Same translation rules as Exam, applied to the description column.
        /// </summary>
        public string Description
        {
            get
            {
                if (private_DataTable_Exam != null)
                {
                    if (private_clsSettingsTable.GetSetting("AutoTranslateExam") == "1")
                    {
                        if (private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture") != bradavel.languages.foundation._Variables.static_currentCulture)
                        {
                            string _TranslatedText = private_clsGoogle.Translate(private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Description.Replace("[", "").Replace("]", "")].ToString(), private_clsSettingsTable.GetSetting("AutoTranslateSourceCulture"), bradavel.languages.foundation._Variables.static_currentCulture);

                            if (_TranslatedText != "")
                            {
                                return _TranslatedText;
                            }
                            else
                            {
                                return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Description.Replace("[", "").Replace("]", "")].ToString();
                            }
                        }
                        else
                        {
                            return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Description.Replace("[", "").Replace("]", "")].ToString();
                        }
                    }
                    else
                    {
                        return private_DataTable_Exam.Rows[0][_Variables.static_attribute_Exams_Description.Replace("[", "").Replace("]", "")].ToString();
                    }
                }
                else
                    return "";
            }
        }

        /// <summary>
        /// Plain text holder. Setting it by hand redirects Success, ExamFinish and ExamAnalyse to
        /// another session's log rows.
        /// </summary>
        public String SessionID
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

        public String ExamTime
        {
            get
            {
                return private_ExamTime;
            }

            set
            {
                private_ExamTime = value;
            }
        }

        /// <summary>
        /// Looks up the distinct ExamSuccess values of the session in the sessions view and decides
        /// from the first row only: "1" gives true, anything else false. An empty SessionID, or no
        /// row at all, also gives false.
        /// </summary>
        public Boolean Success
        {
            get
            {
                if (SessionID != "")
                {
                    String _SQL = "";

                    _SQL = " SELECT DISTINCT [ExamSuccess] " + Environment.NewLine;
                    _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_log.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_view_GetExamSessions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
                    _SQL += "WHERE [SessionID] = '" + SqlQuote(SessionID) + "'";

                    foreach (DataRow dr in private_clsData.GetDataTable(_SQL).Rows)
                    {
                        if (dr["ExamSuccess"].ToString() == "1")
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

        /// <summary>
        /// On first read, clears the view filter, sorts by "Order" and builds one question object
        /// per row, passing each row's ID. The result is cached, so a filter set on the view later
        /// does not change the list.
        /// </summary>
        public List<clsQuestion> Questions
        {
            get
            {
                if (private_Questions == null)
                {
                    private_Questions = new List<clsQuestion>();

                    private_DataView_Questions.RowFilter = "";
                    private_DataView_Questions.Sort = "Order";
                    foreach (DataRowView _DataRowView in private_DataView_Questions)
                    {
                        private_Questions.Add(new clsQuestion(private_clsData, Convert.ToInt32(_DataRowView[_Variables.static_attribute_Questions_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }

                return private_Questions;
            }
        }

        /// <summary>
        /// Builds one picture object per picture row on first read, in the table's row order, then
        /// returns the cached list.
        /// </summary>
        public List<clsPicture> Pictures
        {
            get
            {
                if (private_Pictures == null)
                {
                    private_Pictures = new List<clsPicture>();

                    foreach (DataRow _DataRow in private_DataTable_Pictures.Rows)
                    {
                        private_Pictures.Add(new clsPicture(private_clsData, Convert.ToInt32(_DataRow[_Variables.static_attribute_Pictures_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }

                return private_Pictures;
            }
        }

        /// <summary>
        /// Builds one video object per video row on first read, then returns the cached list.
        /// </summary>
        public List<clsVideo> Videos
        {
            get
            {
                if (private_Videos == null)
                {
                    private_Videos = new List<clsVideo>();

                    foreach (DataRow _DataRow in private_DataTable_Videos.Rows)
                    {
                        private_Videos.Add(new clsVideo(private_clsData, Convert.ToInt32(_DataRow[_Variables.static_attribute_Videos_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }

                return private_Videos;
            }
        }

        /// <summary>
        /// Builds one help object per help row on first read, then returns the cached list.
        /// </summary>
        public List<clsHelp> Helps
        {
            get
            {
                if (private_Helps == null)
                {
                    private_Helps = new List<clsHelp>();

                    foreach (DataRow _DataRow in private_DataTable_Helps.Rows)
                    {
                        private_Helps.Add(new clsHelp(private_clsData, Convert.ToInt32(_DataRow[_Variables.static_attribute_Help_ID.Replace("[", "").Replace("]", "")].ToString())));
                    }
                }

                return private_Helps;
            }
        }



        /// <summary>
        /// Scans the question list in order and returns the first with a matching ID, or null if
        /// none matches. The first call also triggers the lazy loading of Questions.
        /// </summary>
        public clsQuestion GetQuestion(Int32 _QuestionID)
        {
            foreach (clsQuestion _clsQuestion in Questions)
            {
                if (_clsQuestion.ID == _QuestionID)
                {
                    return _clsQuestion;
                }
            }

            return null;
        }
        #endregion

        #region 1.0.3707.31473

        /// <summary>
        /// Reads the user's "Credits" setting: empty means false, otherwise the parsed number must
        /// be at least CreditCost. With Credits "5" and a cost of 3 the result is true; with "2" it
        /// is false. A non-numeric value throws a FormatException.
        /// </summary>
        public Boolean UserHasEnoughCredits()
        {
            if (private_clsUser.GetSetting("Credits") == "")
            {
                return false;
            }
            else if (Convert.ToInt32(private_clsUser.GetSetting("Credits")) < CreditCost)
            {
                return false;
            }
            else
            {
                return true;
            }
        }
        #endregion

        #region 1.0.3709.32179
        /// <summary>
        /// Finds the exam log row for a given start text, exam ID and user. It returns that row's
        /// SessionID, or an empty string when nothing matches. Unlike other queries here, it uses
        /// the configured names without stripping and re-adding brackets. It also overwrites
        /// private_DataTable_Log_Exams.
        /// </summary>
        public String Web_SessionId(String Startdate, string ExamId, int UserId)
        {
            String _SessionId = string.Empty;
            String _SQL = "";

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_log_Exams_Start + " = '" + SqlQuote(Startdate.ToString()) + "' " + Environment.NewLine;
            _SQL += "AND   " + _Variables.static_attribute_log_Exams_FK_Exam + " = '" + SqlQuote(ExamId.ToString()) + "' " + Environment.NewLine;
            // The user ID is an int, so it is inserted without SqlQuote.
            _SQL += "AND   " + _Variables.static_attribute_log_Answers_FK_User + " = '" + UserId.ToString() + "' " + Environment.NewLine;

            private_DataTable_Log_Exams = private_clsData.GetDataTable(_SQL, _Variables.static_table_Exams);

            if (private_DataTable_Log_Exams.Rows.Count > 0)
            {
                _SessionId = private_DataTable_Log_Exams.Rows[0][_Variables.static_attribute_log_Exams_SessionID.Replace("[", "").Replace("]", "")].ToString();
            }

            return _SessionId;
        }

        /// <summary>
        /// Has the same effect as the User setter.
        /// </summary>
        public void UserDetails(clsUser _clsUser)
        {
            private_clsUser = _clsUser;
        }

        #endregion

        #endregion

        #region methods

        #region 1.0.3707.32998
        /// <summary>
        /// Prepares a value for a single-quoted SQL literal by doubling each quote: "O'Neil"
        /// becomes "O''Neil", and null becomes an empty string.
        /// </summary>
        private static string SqlQuote(string _Value)
        {
            if (_Value == null)
            {
                return "";
            }

            return _Value.Replace("'", "''");
        }

        /// <summary>
        /// Order matters here: the exam row is loaded first because the category is built from
        /// FK_Category of that row, and the settings table comes last. The ID is an int and is
        /// appended to the queries unquoted.
        /// </summary>
        public void Initialize()
        {
            // exam
            String _SQL = "";

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Exams.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            _SQL += "WHERE [ID] = " + private_ExamID.ToString();

            // After this call, FK_Category can be read, which the category construction further
            // down depends on.
            private_DataTable_Exam = private_clsData.GetDataTable(_SQL, _Variables.static_table_Exams.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            // pictures

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Pictures.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // The foreign-key column name is used as configured, without the bracket handling
            // applied to the table name.
            _SQL += "WHERE " + _Variables.static_attribute_Pictures_FK_Exam + " = " + private_ExamID.ToString();

            private_DataTable_Pictures = private_clsData.GetDataTable(_SQL, _Variables.static_table_Pictures.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            // videos

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Videos.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_Videos_FK_Exam + " = " + private_ExamID.ToString();

            private_DataTable_Videos = private_clsData.GetDataTable(_SQL, _Variables.static_table_Videos.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            // help

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Help.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_Help_FK_Exam + " = " + private_ExamID.ToString();

            private_DataTable_Helps = private_clsData.GetDataTable(_SQL, _Variables.static_table_Help.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));

            // category
            private_Category = new clsCategory(private_clsData, FK_Category);

            // questions
            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Questions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            // Selects the questions through the assignment table rather than a key on the question
            // table, so one question can belong to several exams.
            _SQL += "WHERE [ID] IN (SELECT [FK_Question] " + Environment.NewLine;
            _SQL += "               FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_AssignExamsQuestions.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
            _SQL += "               WHERE [FK_Exam] = " + private_ExamID.ToString() + ") ";
            _SQL += "ORDER BY [ORDER] ";

            private_DataTable_Questions = private_clsData.GetDataTable(_SQL, _Variables.static_table_Questions.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", ""));
            // Created here because the Questions property changes this view's Sort and RowFilter.
            private_DataView_Questions = new DataView(private_DataTable_Questions);

            // Setttings

            private_clsSettingsTable = new clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);
        }

        /// <summary>
        /// Starts a timed session. Unless the program's validity date has passed, it charges
        /// credits for non-demo exams, inserts the log row and reads back the new row's ID and
        /// session ID, sets the finish time and starts a one-second timer. It throws if the log row
        /// cannot be read back.
        /// </summary>
        public void ExamStart(clsUser _clsUser, Boolean _IsExercise)
        {
            #region Check valid until
            // Once the current time passes static_ValidUntil, the method returns without a user,
            // session, timer or credit change, and it raises no error.
            if (DateTime.Now > Convert.ToDateTime(briraRo.foundation._Variables.static_ValidUntil))
            {
                return;
            }            
            #endregion

            private_clsUser = _clsUser;
            private_Start = DateTime.Now;

            if (!IsDemo)
            {
                // Subtracts the cost without checking the balance, so callers check
                // UserHasEnoughCredits first. For example, Credits "10" with a cost of 3 is stored
                // as "7". An empty "Credits" setting makes Convert.ToInt32 throw here.
                private_clsUser.SetSetting("Credits", (Convert.ToInt32(private_clsUser.GetSetting("Credits")) - CreditCost).ToString());
            }

            String _SQL = "";

            // INSERT ... SELECT and SELECT @@IDENTITY are sent as one batch. The first cell of the
            // result is the identity value of the new log row, which becomes private_ExamLogID.
            _SQL = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " (" + _Variables.static_attribute_log_Exams_FK_Exam + ", " + Environment.NewLine;
            _SQL += "                                                                                                                                                            " + _Variables.static_attribute_log_Exams_FK_User + ", " + Environment.NewLine;
            _SQL += "                                                                                                                                                            " + _Variables.static_attribute_log_Exams_IsExercise + ", " + Environment.NewLine;
            _SQL += "                                                                                                                                                            " + _Variables.static_attribute_log_Exams_Start + ") " + Environment.NewLine;
            _SQL += "SELECT " + ID.ToString() + ", " + Environment.NewLine;
            _SQL += "       " + private_clsUser.UserID.ToString() + ", " + Environment.NewLine;

            if (_IsExercise)
            {
                _SQL += "       1, " + Environment.NewLine;
            }
            else
            {
                _SQL += "       0, " + Environment.NewLine;
            }

            _SQL += "       '" + new clsDateTime().GetSQLDateTime(private_Start) + "' " + Environment.NewLine;
            _SQL += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

            private_ExamLogID= Convert.ToInt32(private_clsData.GetValue(_SQL, 0, 0).ToString());

            // The insert supplies no SessionID, so the new row is read back by its ID to get the
            // value the database assigned.
            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_log_Exams_ID + " = " + private_ExamLogID.ToString() + Environment.NewLine;

            private_DataTable_Log_Exams = private_clsData.GetDataTable(_SQL, _Variables.static_table_Exams);

            if (private_DataTable_Log_Exams.Rows.Count == 1)
            {
                private_SessionID = private_DataTable_Log_Exams.Rows[0][_Variables.static_attribute_log_Exams_SessionID.Replace("[", "").Replace("]", "")].ToString();

                // Finish time equals the start time plus the three parts of EstimatedTime. A start
                // of 10:00:00 with "00:45:00" finishes at 10:45:00. Each part is parsed with
                // Convert.ToInt16.
                private_Finish = private_Start.Add(new TimeSpan(Convert.ToInt16(EstimatedTime.Substring(0, 2)), Convert.ToInt16(EstimatedTime.Substring(3, 2)), Convert.ToInt16(EstimatedTime.Substring(6, 2))));

                private_Timer = new System.Timers.Timer();
                // Ticks once per second; each tick recomputes the times from the clock rather than
                // counting ticks.
                private_Timer.Interval = 1000;
                private_Timer.Elapsed += new ElapsedEventHandler(private_Timer_Elapsed);
                private_Timer.Start();
            }
            else
            {
                // Reached when the read-back does not return exactly one row. At that point
                // credits are already deducted and the log row was already inserted.
                throw new Exception(private_clsLanguages.GetText("clsExam.ExamStart.Exception.Session", briraRo.foundation._Variables.static_LanguageNamespace, "Session was not created !"));
            }
        }

        /// <summary>
        /// Ends the session at most once. A normal finish stamps the end time on the exam log row
        /// and on every question log row of the session that is still open. A cancel deletes the
        /// session's question and answer log rows and then the exam log row itself.
        /// </summary>
        public void ExamFinish(Boolean _Canceled)
        {
            String _SQL = "";


            // The timer handler and outside callers can both reach this method; the flag lets only
            // the first call act.
            if (private_IsFinished == true)
            {
                return;
            }
            else
            {
                private_IsFinished = true;
            }


            // The timer handler sets private_Timer to null before calling this method, so this
            // branch acts only when an outside caller ends the exam.
            if (private_Timer != null)
            {
                private_Timer.Stop();
                private_Timer = null;
            }


            if (!_Canceled)
            {
                _SQL = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " " + Environment.NewLine;
                _SQL += "SET " + _Variables.static_attribute_log_Exams_End + " = '" + new clsDateTime().GetSQLDateTime(DateTime.Now) + "' " + Environment.NewLine;
                _SQL += "WHERE " + _Variables.static_attribute_log_Exams_ID + " = " + private_ExamLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(_SQL);

                _SQL = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                _SQL += "SET " + _Variables.static_attribute_log_Questions_End + " = '" + new clsDateTime().GetSQLDateTime(DateTime.Now) + "' " + Environment.NewLine;
                _SQL += "WHERE " + _Variables.static_attribute_log_Questions_SessionID + " = '" + SqlQuote(SessionID) + "' " + Environment.NewLine;
                // Only rows with no end time are stamped, so question end times written earlier
                // stay as they are.
                _SQL += "AND   " + _Variables.static_attribute_log_Questions_End + " is null " + Environment.NewLine;

                private_clsData.ExecuteQuery(_SQL);
            }
            else
            {
                // Child log rows are deleted before the exam log row they refer to.
                _SQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
                _SQL += "WHERE " + _Variables.static_attribute_log_Questions_SessionID + " = '" + SqlQuote(private_SessionID.ToString()) + "'" + Environment.NewLine;

                private_clsData.ExecuteQuery(_SQL);

                _SQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
                _SQL += "WHERE " + _Variables.static_attribute_log_Answers_SessionID + " = '" + SqlQuote(private_SessionID.ToString()) + "'" + Environment.NewLine;

                private_clsData.ExecuteQuery(_SQL);

                _SQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " " + Environment.NewLine;
                _SQL += "WHERE " + _Variables.static_attribute_log_Exams_ID + " = " + private_ExamLogID.ToString() + Environment.NewLine;

                private_clsData.ExecuteQuery(_SQL);
            }
        }

        /// <summary>
        /// Runs every second. When a subscriber exists, it formats elapsed and remaining time, ends
        /// the exam if the seconds part has gone negative, and otherwise raises TimerElapsed with
        /// the warning flag. A final clock check ends the exam even without subscribers.
        /// </summary>
        private void private_Timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            if (private_IsFinished == true)
            {
                return;
            }

            if (TimerElapsed != null)
            {
                // Whole seconds since the start, rounded by Convert.ToInt32. Then 3725 seconds
                // gives hours 1, minutes (3725 - 3600) / 60 = 2 and seconds 5, shown as
                // "01:02:05".
                String _ElapsedTime         = Convert.ToInt32((DateTime.Now - private_Start).TotalSeconds).ToString();
                String _ElapsedHours        = (Convert.ToInt32(_ElapsedTime) / 3600).ToString();
                String _ElapsedMinutes      = ((Convert.ToInt32(_ElapsedTime) - (Convert.ToInt32(_ElapsedHours) * 3600)) / 60).ToString();
                _ElapsedTime = (Convert.ToInt32(_ElapsedTime) - ((Convert.ToInt32(_ElapsedHours) * 3600) + (Convert.ToInt32(_ElapsedMinutes) * 60))).ToString();

                // Only single-digit parts get a leading zero, so 100 hours or more show three
                // digits.
                if (_ElapsedHours.Length == 1)
                {
                    _ElapsedHours   = "0" + _ElapsedHours;
                }

                if (_ElapsedMinutes.Length == 1)
                {
                    _ElapsedMinutes = "0" + _ElapsedMinutes;
                }

                if (_ElapsedTime.Length == 1)
                {
                    _ElapsedTime    = "0" + _ElapsedTime;
                }

                String _ElapsedTimeString   = _ElapsedHours + ":" + _ElapsedMinutes + ":" + _ElapsedTime;



                // Same split as the elapsed time, applied to the time left until private_Finish.
                // Past the finish, integer division truncates toward zero, so -3 seconds gives
                // "00:00:-3"; "-3" has two characters and is not padded.
                String _RemainingTime       = Convert.ToInt32((private_Finish - DateTime.Now).TotalSeconds).ToString();
                String _RemainingHours      = (Convert.ToInt32(_RemainingTime) / 3600).ToString();
                String _RemainingMinutes    = ((Convert.ToInt32(_RemainingTime) - (Convert.ToInt32(_RemainingHours) * 3600)) / 60).ToString();
                _RemainingTime              = (Convert.ToInt32(_RemainingTime) - ((Convert.ToInt32(_RemainingHours) * 3600) + (Convert.ToInt32(_RemainingMinutes) * 60))).ToString();

                if (_RemainingHours.Length == 1)
                {
                    _RemainingHours     = "0" + _RemainingHours;
                }

                if (_RemainingMinutes.Length == 1)
                {
                    _RemainingMinutes   = "0" + _RemainingMinutes;
                }

                if (_RemainingTime.Length == 1)
                {
                    _RemainingTime      = "0" + _RemainingTime;
                }

                String _RemainingTimeString = _RemainingHours + ":" + _RemainingMinutes + ":" + _RemainingTime;


                // Only the seconds part is tested. At exactly -60 seconds the parts are "00", "-1"
                // and "00", so this branch is skipped and the clock check at the end of the
                // handler ends the exam instead.
                if (Convert.ToInt16(_RemainingTime) < 0)
                {
                    if (private_Timer != null)
                    {
                        private_Timer.Stop();
                    }

                    private_Timer = null;

                    ExamFinish(false);

                    if (Finished != null)
                    {
                        Finished();
                    }

                    return;
                }

                // Colons are removed and both times are compared as hhmmss numbers. "00:04:59"
                // becomes 459 and a warning of "00:05:00" becomes 500, so the warning flag is
                // true. This works because both times use two-digit fields.
                if (Convert.ToInt32(_RemainingTimeString.Replace(":", "")) <= Convert.ToInt32(EstimatedTimeWarning.Replace(":", "")))
                {
                    TimerElapsed(_ElapsedTimeString, _RemainingTimeString, true);
                }
                else
                {
                    TimerElapsed(_ElapsedTimeString, _RemainingTimeString, false);
                }
            }

            // Runs whether or not anyone subscribes to TimerElapsed, so the exam ends on time even
            // without subscribers. It also covers the cases the seconds check above misses.
            if (DateTime.Now > private_Finish)
            {
                if (private_Timer != null)
                {
                    private_Timer.Stop();
                }

                private_Timer = null;

                ExamFinish(false);

                if (Finished != null)
                {
                    Finished();
                }
            }
        }

        /// <summary>
        /// Rebuilds a stored session for review. It loads the session's exam, question and answer
        /// log rows, sets ExamTime, and then for each question sets IsAnalyse, QuestionTime and
        /// SessionID, and marks logged answers as selected.
        /// </summary>
        public void ExamAnalyse(String _SessionID)
        {
            SessionID = _SessionID;

            // Exam Log Data

            String _SQL = "";

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Exams + " " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_log_Exams_SessionID + " = '" + SqlQuote(SessionID) + "' " + Environment.NewLine;

            private_DataTable_Log_Exams  = private_clsData.GetDataTable(_SQL, _Variables.static_table_Exams);
            private_DataView_Log_Exams   = new DataView(private_DataTable_Log_Exams);

            // If no exam log row matches the session, ExamTime keeps its earlier value.
            if (private_DataView_Log_Exams.Count != 0)
            {
                if (private_DataView_Log_Exams[0][_Variables.static_attribute_log_Exams_Start.Replace("[", "").Replace("]", "")].ToString() != "" && private_DataView_Log_Exams[0][_Variables.static_attribute_log_Exams_End.Replace("[", "").Replace("]", "")].ToString() != "")
                {
                    // Whole minutes from start to end, rounded by Convert.ToInt32 to the nearest
                    // even number on a tie: 150 seconds is 2.5 minutes and gives "2 Min.", 90
                    // seconds gives "2 Min.".
                    ExamTime = Convert.ToInt32((Convert.ToDateTime(private_DataView_Log_Exams[0][_Variables.static_attribute_log_Exams_End.Replace("[", "").Replace("]", "")].ToString()) - Convert.ToDateTime(private_DataView_Log_Exams[0][_Variables.static_attribute_log_Exams_Start.Replace("[", "").Replace("]", "")].ToString())).TotalMinutes).ToString() + " Min.";
                }
                else
                {
                    ExamTime = "-";
                }
            }


            // Questions Log Data

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Questions + " " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_log_Questions_SessionID + " = '" + SqlQuote(SessionID) + "' " + Environment.NewLine;

            private_DataTable_Log_Questions  = private_clsData.GetDataTable(_SQL, _Variables.static_table_Questions);
            private_DataView_Log_Questions   = new DataView(private_DataTable_Log_Questions);


            // Answers Log Data

            _SQL = " SELECT * " + Environment.NewLine;
            _SQL += "FROM " + _Variables.static_Database + "." + _Variables.static_schema_log + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
            _SQL += "WHERE " + _Variables.static_attribute_log_Answers_SessionID + " = '" + SqlQuote(SessionID) + "' " + Environment.NewLine;

            private_DataTable_Log_Answers    = private_clsData.GetDataTable(_SQL, _Variables.static_table_Answers);
            private_DataView_Log_Answers     = new DataView(private_DataTable_Log_Answers);


            // Assign Datatables to object properties

            foreach (clsQuestion _clsQuestion in Questions)
            {
                // Reading Questions here loads the list if needed; the same cached objects are
                // then changed for display.
                _clsQuestion.IsAnalyse = true;

                // Questions Log Data

                private_DataView_Log_Questions.RowFilter = "FK_Question = " + _clsQuestion.ID.ToString();

                // Only the first log row of each question is used. A question with no log row
                // keeps its earlier QuestionTime.
                if (private_DataView_Log_Questions.Count != 0)
                {
                    if (private_DataView_Log_Questions[0][_Variables.static_attribute_log_Questions_Start.Replace("[", "").Replace("]", "")].ToString() != "" && private_DataView_Log_Questions[0][_Variables.static_attribute_log_Questions_End.Replace("[", "").Replace("]", "")].ToString() != "")
                    {
                        _clsQuestion.QuestionTime = Convert.ToInt32((Convert.ToDateTime(private_DataView_Log_Questions[0][_Variables.static_attribute_log_Questions_End.Replace("[", "").Replace("]", "")].ToString()) - Convert.ToDateTime(private_DataView_Log_Questions[0][_Variables.static_attribute_log_Questions_Start.Replace("[", "").Replace("]", "")].ToString())).TotalMinutes).ToString() + " Min.";
                    }
                    else
                    {
                        _clsQuestion.QuestionTime = "-";
                    }
                }

                _clsQuestion.SessionID = SessionID;

                foreach (clsAnswer _clsAnswer in _clsQuestion.Answers)
                {
                    _clsAnswer.SessionID = SessionID;

                    // The filter uses the literal column name "FK_Answer", so the answer log table
                    // must have exactly that column.
                    private_DataView_Log_Answers.RowFilter = "FK_Answer = " + _clsAnswer.ID.ToString();

                    // This branch only ever sets IsSelected to true; answers with no log row keep
                    // whatever value they already have.
                    if (private_DataView_Log_Answers.Count != 0)
                    {
                        _clsAnswer.IsSelected = true;
                    }
                }
            }
        }
        #endregion

        #endregion
    }
}
