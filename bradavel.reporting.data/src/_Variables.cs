/*
 * Holds process-wide static settings for the reporting data layer: a shared clsReporting instance,
 * a slot for an Entities context, the names of three SQL script files, and the bracketed database,
 * schema, table and view identifiers that clsReporting splices into its SQL text.
 */
using bradavel.data;
using bradavel.languages.foundation;
using bradavel.reporting.data.entities;
using bradavel.reporting.foundation;

namespace bradavel.reporting.data
{
    public class _Variables
    {
        // Constructor
        public _Variables()
        {
        }

        #region Static Fields

        public static clsReporting current_clsReporting;
        /// <summary>
        /// Starts as null, and nothing in this class assigns it.
        /// </summary>
        public static Entities static_EntitiesContext = null;

        public static string static_SQLCreateFile = "bradavel._reporting.create.sql";
        public static string static_SQLDataFile = "bradavel._reporting.data.sql";
        public static string static_SQLDropFile = "bradavel._reporting.drop.sql";
        /// <summary>
        /// Starts with the same value as static_Database, but the two are separate fields, so
        /// reassigning one leaves the other unchanged.
        /// </summary>
        public static string static_DatabaseOriginal = "[_BRADAVEL]";
        public static string static_Database = "[_BRADAVEL]";
        /// <summary>
        /// Every identifier is stored already wrapped in square brackets, so clsReporting can join
        /// database, schema and object with "." into a three-part name without quoting them again.
        /// </summary>
        public static string static_Schema = "[_reporting]";
        public static string static_table_AssignGroupsReports = "[AssignGroupsReports]";
        public static string static_table_DataTypes = "[DataTypes]";
        public static string static_table_Groups = "[Groups]";
        public static string static_table_Reports = "[Reports]";
        public static string static_table_Settings = "[Settings]";
        public static string static_table_SettingKeys = "[SettingKeys]";
        public static string static_table_SettingKeyTexts = "[SettingKeyTexts]";
        public static string static_table_SettingKeyValues = "[SettingKeyValues]";
        public static string static_view_GetReportsWithGroups = "[GetReportsWithGroups]";

        #endregion
    }
}
