/*
 * Shows, in an editable grid, the rows of the lists table that belong to one process. Load passes
 * the inherited grid its data source, a WHERE filter on the process foreign key and its behaviour
 * flags, then calls the base load. It then adjusts single columns: it hides the foreign key and
 * presets it for new rows, gives the key, value, order and type columns translated headers, and
 * puts an edit button on the value cell. input_clsProcess must be set before Load is called.
 */
#region Using directives

using bradavel.languages.foundation;
using bradavel.processing.data;
using bradavel.processing.data.process;
using bradavel.windows.controls.grids;
using bradavel.windows.valuelists;
using System;

#endregion

namespace bradavel.processing.windows.controls
{
    public class ctlGridOnline_Lists : ctlGridOnline
    {
        #region Variables

        /// <summary>
        /// Translates column headers; GetText is given a text key, a language namespace and a
        /// fallback caption.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();

        #endregion

        #region Input

        /// <summary>
        /// Process whose lists are shown; Load does nothing while this is null.
        /// </summary>
        public clsProcess input_clsProcess;

        #endregion

        #region Methods

        /// <summary>
        /// Returns at once unless both a current data connection and input_clsProcess exist, so
        /// calling it too early leaves the grid unfilled.
        /// </summary>
        public void Load()
        {
            if (bradavel.data._Variables.current_clsData == null || input_clsProcess == null)
            {
                return;
            }

            input_clsData = bradavel.data._Variables.current_clsData;
            input_Database = bradavel.data._Variables.current_clsData.GetDatabase(bradavel.processing.data._Variables.static_Database);
            input_Schema = bradavel.processing.data._Variables.static_Schema;
            input_Table = bradavel.processing.data._Variables.static_table_Lists;
            // The process ID is appended as a number, so for process 42 the text is "WHERE ", then
            // the foreign key attribute, then " = 42"; only that process's lists are loaded.
            input_WHERE = "WHERE " + bradavel.processing.data._Variables.static_attribute_Lists_FK_Process + " = " + input_clsProcess.ID.ToString();
            input_IDColumnHidden = true;
            input_WithFilterRow = true;
            input_WithGroupByBox = false;
            input_WithFullRowSelect = false;
            input_WithRowSelectors = true;
            input_AllowAddNew = true;
            input_AllowDelete = true;
            input_AllowUpdate = true;
            input_WithDataMerge = false;
            input_WithAutoSizeColumns = true;
            // All the input_ settings above must be assigned before this call.
            base.Load();

            SetLayout();

            // Column keys take the attribute name without square brackets, so "[Key]" would be
            // looked up as "Key". The foreign key column is hidden because the grid is already
            // limited to one process.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_FK_Process.Replace("[", "").Replace("]", "")].Hidden = true;
            // New rows added through the grid get the current process ID, which keeps them inside
            // the WHERE filter.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_FK_Process.Replace("[", "").Replace("]", "")].DefaultCellValue = input_clsProcess.ID;

            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key");
            // The five numbered key columns share the translated "Key" text with their number
            // appended, e.g. "Key 3".
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key1.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key") + " 1";
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key2.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key") + " 2";
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key3.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key") + " 3";
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key4.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key") + " 4";
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Key5.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Key", bradavel.foundation._Variables.static_LanguageNamespace, "Key") + " 5";
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Value.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Value", bradavel.foundation._Variables.static_LanguageNamespace, "Value");
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Order.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order");
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Type.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Type", bradavel.foundation._Variables.static_LanguageNamespace, "Type");

            // Value cells show an edit button.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Lists_Value.Replace("[", "").Replace("]", "")].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;
        }

        #endregion
    }
}
