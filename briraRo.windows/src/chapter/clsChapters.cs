/*
 * Supplies the chapter grid with its hidden column and localized header texts, using
 * bracket-stripped column names from the attribute constants. The constructor stores the data
 * object and builds a settings table on the sys schema of the configured database.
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

namespace briraRo.windows.chapter
{
    public class clsChapters
	{
		private clsData private_clsData = null;
		private clsSettingsTable private_clsSettingsTable = null;
        private clsLanguages private_clsLanguages = new clsLanguages();
		public clsChapters(clsData _clsData)
		{
			this.private_clsData = _clsData;
			this.private_clsSettingsTable = new clsSettingsTable(this.private_clsData, data._Variables.static_Database, data._Variables.static_schema_sys, data._Variables.static_table_Settings, true);
		}
		public List<string> GetGridColumnsHidden()
		{
			List<string> listOfColumnsHidden = new List<string>();
			// Only the ID column is hidden; a name such as "[X]" is passed on as "X".
			listOfColumnsHidden.Add(briraRo.data._Variables.static_attribute_Chapters_ID.Replace("[", "").Replace("]", ""));
			return listOfColumnsHidden;
		}
        public List<string[]> GetGridColumnsTexts()
        {
            List<string[]> listOfColumnsTexts = new List<string[]>();
            // The Chapter header comes from the application's language namespace, while
            // Description reuses the shared "global.Description" key of the bradavel namespace.
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Chapters_Chapter.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("table.Chapters.column.Chapter", briraRo.foundation._Variables.static_LanguageNamespace, "Chapter") });
            listOfColumnsTexts.Add(new string[2] { briraRo.data._Variables.static_attribute_Chapters_Description.Replace("[", "").Replace("]", ""), private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description") });
            return listOfColumnsTexts;
        }
    }
}
