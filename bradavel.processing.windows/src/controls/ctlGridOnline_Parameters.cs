/*
 * Shows, in an editable grid, the parameters that belong to one process, with the same steps as
 * the lists grid: set the inherited grid's inputs, including a WHERE filter on the process foreign
 * key, load, then adjust columns. After loading it hides the process foreign key and presets it,
 * translates the headers, and gives the description and value cells edit buttons. It also binds
 * the data type column to a value list of data types.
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
    public class ctlGridOnline_Parameters : ctlGridOnline
    {
        #region Variables

        clsLanguages private_clsLanguages = new clsLanguages();

        #endregion

        #region Input

        /// <summary>
        /// Process whose parameters are shown; it must be set before Load, which otherwise returns
        /// at once.
        /// </summary>
        public clsProcess input_clsProcess;

        #endregion

        #region Methods

        public void Load()
        {
            if (bradavel.data._Variables.current_clsData == null || input_clsProcess == null)
            {
                return;
            }

            input_clsData = bradavel.data._Variables.current_clsData;
            input_Database = bradavel.data._Variables.current_clsData.GetDatabase(bradavel.processing.data._Variables.static_Database);
            input_Schema = bradavel.processing.data._Variables.static_Schema;
            input_Table = bradavel.processing.data._Variables.static_table_Parameters;
            // For process ID 7 the filter ends in " = 7", so only that process's parameters are
            // read.
            input_WHERE = "WHERE " + bradavel.processing.data._Variables.static_attribute_Parameters_FK_Process + " = " + input_clsProcess.ID.ToString();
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
            base.Load();

            SetLayout();

            // Brackets are removed because the grid's column keys are the bare column names.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_FK_Process.Replace("[", "").Replace("]", "")].Hidden = true;
            // Rows added in the grid default to the current process, so they still match the
            // filter.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_FK_Process.Replace("[", "").Replace("]", "")].DefaultCellValue = input_clsProcess.ID;

            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_FK_DataType.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.DataType", bradavel.foundation._Variables.static_LanguageNamespace, "Datatype");
            // This header is looked up in the processing language namespace, while the other
            // headers use the foundation namespace.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_Parameter.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("table.Parameters.column.Parameter", bradavel.processing.foundation._Variables.static_LanguageNamespace, "Parameter");
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_Description.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Description");
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_Value.Replace("[", "").Replace("]", "")].Header.Caption = private_clsLanguages.GetText("global.Value", bradavel.foundation._Variables.static_LanguageNamespace, "Value");

            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_Description.Replace("[", "").Replace("]", "")].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_Value.Replace("[", "").Replace("]", "")].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;

            // The data type cell offers choices from the value list returned by GetDataTypes
            // rather than free input.
            DisplayLayout.Bands[0].Columns[bradavel.processing.data._Variables.static_attribute_Parameters_FK_DataType.Replace("[", "").Replace("]", "")].ValueList = new clsValueLists().GetDataTypes();
        }
        #endregion
    }
}
