/*
 * Supplies the column settings for an editable grid of exam records: which columns to hide,
 * default values for new rows, display templates, localized captions and drop-down value lists.
 * Each method builds its list from scratch on every call, so a caller can fetch a fresh set at any
 * time. Column keys are the exam attribute names with any square brackets stripped. The settings
 * table opened in the constructor is read on each call to GetGridColumnsDefaultValues, and
 * GetGridColumnsValueLists queries the categories through the shared clsData.
 */
using Infragistics.Win;
using System;
using System.Collections.Generic;
using System.Data;
using bradavel.data;
using bradavel.data.settingstable;
using bradavel.foundation;
using bradavel.windows.controls.grids.collections;
using bradavel.languages.foundation;
using briraRo.data;
using briraRo.data.category;

namespace briraRo.windows.exam
{
	public class clsExams
	{
		private clsData private_clsData;
		/// <summary>
		/// Created once per instance in the constructor. GetGridColumnsDefaultValues reads the
		/// default credit cost from it.
		/// </summary>
		private clsSettingsTable private_clsSettingsTable;
		private clsLanguages private_clsLanguages = new clsLanguages();

		public clsExams(clsData _clsData)
		{
			private_clsData = _clsData;

			private_clsSettingsTable = new clsSettingsTable(private_clsData, briraRo.data._Variables.static_Database, briraRo.data._Variables.static_schema_sys, briraRo.data._Variables.static_table_Settings, true);
		}

		public List<string> GetGridColumnsHidden()
		{
			List<string> Result = new List<string>();

			// The brackets are removed so the key matches the grid column name. For example,
			// "[ID]" becomes "ID". Every method in this class applies the same stripping.
			Result.Add(briraRo.data._Variables.static_attribute_Exams_ID.Replace("[", "").Replace("]", ""));

			return Result;
		}

		public List<string[]> GetGridColumnsDefaultValues()
		{
			List<string[]> Result = new List<string[]>();

			// Each entry is a pair of column key and default value. IsDemo and IsExercise start as
			// "0".
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_IsDemo.Replace("[", "").Replace("]", ""), "0" });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_IsExercise.Replace("[", "").Replace("]", ""), "0" });
			// The setting is read on every call, so a changed DefaultCreditCost applies to the
			// next grid that is set up.
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_CreditCost.Replace("[", "").Replace("]", ""), private_clsSettingsTable.GetSetting("DefaultCreditCost") });

			return Result;
		}

		public List<string[]> GetGridColumnsTemplates()
		{
			List<string[]> Result = new List<string[]>();

			// Both time columns share the same "{time}" template string.
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_EstimatedTime.Replace("[", "").Replace("]", ""), "{time}" });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_EstimatedTimeWarning.Replace("[", "").Replace("]", ""), "{time}" });

			return Result;
		}

		public List<string[]> GetGridColumnsTexts()
		{
			List<string[]> Result = new List<string[]>();

			// Each entry is a pair of column key and caption, with the caption looked up under a
			// table.Exams.column key in the briraRo language namespace.
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_FK_Category.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.FK_Category", briraRo.foundation._Variables.static_LanguageNamespace, "Category") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_Exam.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.Exam", briraRo.foundation._Variables.static_LanguageNamespace, "Exam") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_CountAnswersToPass.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.CountAnswersToPass", briraRo.foundation._Variables.static_LanguageNamespace, "Count answers to pass") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_EstimatedTime.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.EstimatedTime", briraRo.foundation._Variables.static_LanguageNamespace, "Estimated time") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_EstimatedTimeWarning.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.EstimatedTimeWarning", briraRo.foundation._Variables.static_LanguageNamespace, "Estimated time warning") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_CreditCost.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.CreditCost", briraRo.foundation._Variables.static_LanguageNamespace, "Credit cost") });
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_IsDemo.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Exams.column.IsDemo", briraRo.foundation._Variables.static_LanguageNamespace, "Demo exam") });
			// Unlike the captions above, Description uses the global key in the shared bradavel
			// language namespace.
			Result.Add(new string[] { briraRo.data._Variables.static_attribute_Exams_Description.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description") });

			return Result;
		}

		public ValueListCollection GetGridColumnsValueLists()
		{
			ValueListCollection Result = new ValueListCollection();
			ValueList Field = new ValueList();

			// The category column shows the Vector text of each category row while storing its
			// numeric ID.
			clsCategories CategoriesCategories = new clsCategories(private_clsData);
			foreach (DataRow DataRow in CategoriesCategories.GetCategoriesVectors().Rows)
			{
				// The ID goes through ToString and then Convert.ToInt32, so an empty or
				// non-numeric ID throws FormatException. Nothing here catches it, so it reaches
				// the caller.
				Field.ValueListItems.Add(Convert.ToInt32(DataRow["ID"].ToString()), DataRow["Vector"].ToString());
			}

			Result.Add(briraRo.data._Variables.static_attribute_Exams_FK_Category.Replace("[", "").Replace("]", ""), Field);

			// A new ValueList is needed for each column. Reusing the previous object would append
			// 0 and 1 to the category list and make the columns share one list.
			Field = new ValueList();
			// IsDemo and IsExercise are both limited to the strings "0" and "1".
			Field.ValueListItems.Add("0");
			Field.ValueListItems.Add("1");

			Result.Add(briraRo.data._Variables.static_attribute_Exams_IsDemo.Replace("[", "").Replace("]", ""), Field);

			Field = new ValueList();
			Field.ValueListItems.Add("0");
			Field.ValueListItems.Add("1");

			Result.Add(briraRo.data._Variables.static_attribute_Exams_IsExercise.Replace("[", "").Replace("]", ""), Field);

			return Result;
		}
	}
}
