/*
 * Central store of SQL Server identifiers and settings for the processing data layer, kept as
 * public static strings in bracketed form. clsProcess reads the database, schema, function and
 * separator values to build its query text, and strips the brackets from the GetProcessVectors
 * column names to index its result table. The fields are not readonly, so a value assigned at run
 * time is seen by every query built after it.
 */
namespace bradavel.processing.data
{
    public class _Variables
    {
        public _Variables() { }

        /// <summary>
        /// Passed between single quotes as the first argument to the GetProcessVectors call built
        /// in clsProcess.Initialize.
        /// </summary>
        public static string static_VectorSeperator = ".";

        public static string static_SQLCreateFile = "bradavel._processing.create.sql";
        public static string static_SQLDataFile = "bradavel._processing.data.sql";
        public static string static_SQLDropFile = "bradavel._processing.drop.sql";

        /// <summary>
        /// Both hold the same name; only static_Database is read in these files, and it goes
        /// through clsData.GetDatabase before it appears in a query.
        /// </summary>
        public static string static_DatabaseOriginal = "[_BRADAVEL]";
        public static string static_Database = "[_BRADAVEL]";
        /// <summary>
        /// Bracketed so it joins with the database and object names via "." into a three-part name;
        /// clsProcess also passes it to GetDataTable with the brackets removed.
        /// </summary>
        public static string static_Schema = "[_processing]";

        //Processes Table
        public static string static_attribute_Processes_ID = "[ID]";
        public static string static_attribute_Processes_FK_ID = "[FK_ID]";
        public static string static_attribute_Processes_Process = "[Process]";
        public static string static_attribute_Processes_Description = "[Description]";
        public static string static_attribute_Processes_IsLocked = "[IsLocked]";
        public static string static_attribute_Processes_IsEnabled = "[IsEnabled]";
        public static string static_attribute_Processes_Order = "[ORDER]";

        //GetProcessVectors
        public static string static_attribute_GetProcessVectors_Vector = "[Vector]";
        public static string static_attribute_GetProcessVectors_VectorText = "[VectorText]";
        public static string static_attribute_GetProcessVectors_VectorLevel = "[VectorLevel]";
        public static string static_attribute_GetProcessVectors_ID = "[ID]";
        public static string static_attribute_GetProcessVectors_FK_ID = "[FK_ID]";
        public static string static_attribute_GetProcessVectors_Description = "[Description]";
        public static string static_attribute_GetProcessVectors_IsLocked = "[IsLocked]";
        public static string static_attribute_GetProcessVectors_IsEnabled = "[IsEnabled]";
        public static string static_attribute_GetProcessVectors_Order = "[ORDER]";
        public static string static_attribute_GetProcessVectors_Bottom = "[Bottom]";

        //Parameters Table
        public static string static_attribute_Parameters_ID = "[ID]";
        public static string static_attribute_Parameters_FK_Process = "[FK_Process]";
        public static string static_attribute_Parameters_FK_DataType = "[FK_DataType]";
        public static string static_attribute_Parameters_Parameter = "[Parameter]";
        public static string static_attribute_Parameters_Description = "[Description]";
        public static string static_attribute_Parameters_Value = "[Value]";

        //Lists Table
        public static string static_attribute_Lists_ID = "[ID]";
        public static string static_attribute_Lists_FK_Process = "[FK_Process]";
        public static string static_attribute_Lists_Key = "[Key]";
        public static string static_attribute_Lists_Key1 = "[Key1]";
        public static string static_attribute_Lists_Key2 = "[Key2]";
        public static string static_attribute_Lists_Key3 = "[Key3]";
        public static string static_attribute_Lists_Key4 = "[Key4]";
        public static string static_attribute_Lists_Key5 = "[Key5]";
        public static string static_attribute_Lists_Value = "[Value]";
        public static string static_attribute_Lists_Order = "[Order]";
        public static string static_attribute_Lists_Type = "[Type]";

        //Tables
        public static string static_table_Processes = "[Processes]";
        public static string static_table_Parameters = "[Parameters]";
        public static string static_table_Lists = "[Lists]";

        //Functions
        public static string static_function_GetProcessVectors = "[GetProcessVectors]";
    }
}
