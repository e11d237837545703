/*
 * Supplies the answer grid with its column setup: which columns to hide, the default values for
 * new rows, localized header texts and the allowed values of the IsCorrect column. Every column
 * name comes from a bracketed attribute constant with the square brackets stripped, so the grid
 * always gets bare column names. The constructor keeps the data object and builds a settings table
 * on the configured database's sys schema. Each getter builds a fresh list on every call.
 */
using System.Collections.Generic;
using bradavel.foundation;
using bradavel.languages.foundation;
using bradavel.data;
using bradavel.data.settingstable;
using System.Data.SqlClient;
using System;
using System.Windows.Forms;
using bradavel.windows.controls.grids.collections;
using Infragistics.Win;

namespace briraRo.windows.answer
{
    public class clsAnswers
	{
		private clsData private_clsData = null;
		private clsSettingsTable private_clsSettingsTable = null;
        private clsLanguages private_clsLanguages = new clsLanguages();
		public clsAnswers(clsData _clsData)
		{
			this.private_clsData = _clsData;
			this.private_clsSettingsTable = new clsSettingsTable(this.private_clsData, data._Variables.static_Database, data._Variables.static_schema_sys, data._Variables.static_table_Settings, true);
		}
		public List<string> GetGridColumnsHidden()
		{
			List<string> listOfColumnsHidden = new List<string>();
			// Stripping both brackets turns a quoted name such as "[X]" into "X", the form the
			// grid uses for its column keys.
			listOfColumnsHidden.Add(briraRo.data._Variables.static_attribute_Answers_ID.Replace("[", "").Replace("]", ""));
			// The question foreign key is hidden but still filled, because
			// GetGridColumnsDefaultValues supplies it for new rows.
			listOfColumnsHidden.Add(briraRo.data._Variables.static_attribute_Answers_FK_Question.Replace("[", "").Replace("]", ""));
			return listOfColumnsHidden;
		}
        /// <summary>
        /// Each entry is a pair of column name and default text; for _QuestionID 7 the foreign key
        /// default is "7", which ties new answer rows to that question, while IsCorrect and Order
        /// start at "0".
        /// </summary>
        public List<string[]> GetGridColumnsDefaultValues(int _QuestionID)
		{
            List<string[]> listOfColumnsDefaultValues = new List<string[]>();
            listOfColumnsDefaultValues.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_IsCorrect.Replace("[", "").Replace("]", ""), "0" });
            listOfColumnsDefaultValues.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_Order.Replace("[", "").Replace("]", ""), "0" });
            listOfColumnsDefaultValues.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_FK_Question.Replace("[", "").Replace("]", ""), _QuestionID.ToString() });
            return listOfColumnsDefaultValues;
        }
        public List<string[]> GetGridColumnsTexts()
        {
            List<string[]> listOfColumnsTexts = new List<string[]>();
            // GetText gets a key, a language namespace and an English text; the answer-specific
            // keys use the application's namespace, while Order and Description reuse the shared
            // "global." keys of the bradavel namespace.
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_Answer.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Answers.column.Answer", briraRo.foundation._Variables.static_LanguageNamespace, "Answer") });
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_IsCorrect.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Answers.column.IsCorrect", briraRo.foundation._Variables.static_LanguageNamespace, "Correct Answer") });
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_Order.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") });
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Answers_Description.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description") });
            return listOfColumnsTexts;
        }
        /// <summary>
        /// The value list is keyed by the bare IsCorrect column name and offers only "0" and "1",
        /// matching that column's default of "0".
        /// </summary>
        public ValueListCollection GetGridColumnsValueLists()
		{
            ValueListCollection listOfColumnsValueLists = new ValueListCollection();

            // combo IsCorrect
            ValueList valueList_IsCorrect = new ValueList();
            valueList_IsCorrect.ValueListItems.Add("0");
            valueList_IsCorrect.ValueListItems.Add("1");
            listOfColumnsValueLists.Add(briraRo.data._Variables.static_attribute_Answers_IsCorrect.Replace("[", "").Replace("]", ""), valueList_IsCorrect);

            return listOfColumnsValueLists;
		}
	}
}
