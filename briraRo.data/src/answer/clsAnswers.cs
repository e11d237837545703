/*
 * Creates and deletes rows in the answers table of the exam schema through the clsData object
 * given to the constructor. CreateAnswer inserts a row and returns its new identity, and clsAnswer
 * can load an answer by that ID. DeleteAnswer removes a row by ID.
 */
using System;
using System.Data;
using bradavel.data;
using bradavel.languages.foundation;

using briraRo.data.picture;
using briraRo.data.video;
using briraRo.data.help;

namespace briraRo.data.answer
{
    public class clsAnswers
    {
        //**********************************************************
        //	Klassen-Attribute
        //**********************************************************

        private clsData private_clsData;

        private clsLanguages private_clsLanguages = new clsLanguages();

        //**********************************************************
        //	Konstruktoren
        //**********************************************************

        public clsAnswers(clsData _clsData)
        {
            private_clsData = _clsData;
            // Initialize has an empty body, so construction only stores the data object.
            Initialize(true);
        }

        #region Methoden

        //**********************************************************
        //	Methode Initialize
        //**********************************************************
        public void Initialize(bool _ForceReload)
        {
        }

        //**********************************************************
        //	Methode CreateAnswer
        //**********************************************************
        public int CreateAnswer(int _QuestionID, string _Answer, int _Order, int _IsCorrect, string _Description)
        {
            // _IsCorrect is written as a number, and clsAnswer.IsCorrect treats only a stored "1"
            // as correct. Text values have single quotes doubled and null turned into an empty
            // string before they go into the literal.
            string strSQL = "";

            strSQL = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Answers + " (" + _Variables.static_attribute_Answers_FK_Question + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                               " + _Variables.static_attribute_Answers_Answer + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                               " + _Variables.static_attribute_Answers_Order + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                               " + _Variables.static_attribute_Answers_IsCorrect + ", " + Environment.NewLine;
            strSQL += "                                                                                                                                                               " + _Variables.static_attribute_Answers_Description + ") " + Environment.NewLine;

            strSQL += "SELECT " + _QuestionID.ToString() + ", " + Environment.NewLine;
            strSQL += "       '" + (_Answer ?? "").Replace("'", "''") + "', " + Environment.NewLine;
            strSQL += "       " + _Order.ToString() + ", " + Environment.NewLine;
            strSQL += "       " + _IsCorrect.ToString() + ", " + Environment.NewLine;
            strSQL += "       '" + (_Description ?? "").Replace("'", "''") + "' " + Environment.NewLine;

            // The identity query shares the batch with the insert, so the value GetValue returns
            // is taken as the new answer ID.
            strSQL += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;

            int iID = Convert.ToInt32((private_clsData.GetValue(strSQL, 0, 0)).ToString());

            return iID;
        }

        //**********************************************************
        //	Methode DeleteAnswer
        //**********************************************************
        public void DeleteAnswer(int _AnswerID)
        {
            string strSQL = "";

            // Only the answer row itself is deleted here. The code issues no delete for the
            // picture, video, help or log rows that refer to it.
            strSQL = " DELETE FROM " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Answers + " " + Environment.NewLine;
            strSQL += "WHERE " + _Variables.static_attribute_Answers_ID + " = " + _AnswerID.ToString() + " " + Environment.NewLine;

            private_clsData.ExecuteQuery(strSQL);
        }
        #endregion Methoden
    }
}
