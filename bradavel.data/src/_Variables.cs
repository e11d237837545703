/*
 * Holds process-wide settings for the data layer as public static fields, so a change made by any
 * caller is seen by every other caller. It keeps the selected connection type and one shared SQL
 * Server and one MySQL object, the current database name with a second copy, bracketed schema,
 * table and column identifiers, and the file names of the calendar SQL scripts.
 */
using System;


using bradavel.foundation;
using bradavel.data.enums;

using bradavel.data.mysql;
using bradavel.data.sqlserver;

namespace bradavel.data
{
    public class _Generic
    {
    }

    public class _Variables
    {
        // declare
        public static clsData current_clsData;

        #region Common SplitChar ===========================================================
        public static bool static_IsInitialized = false;
        /// <summary>
        /// Convert.ToChar on a one-character string yields that character, so the split character
        /// is the semicolon.
        /// </summary>
        public static char static_SplitChar = Convert.ToChar(";");
        #endregion SplitChar

        #region _sys.ProceduresDefinition  =================================================
        #region _sys.Calendar
        // Sql-File: Create
        public static String static_Calendar_SQLCreateFile = "bradavel._sys.Calendar.create.sql";
        // Sql-File: Insert
        public static String static_Calendar_SQLDataFile = "bradavel._sys.Calendar.data.sql";
        // Sql-File: Drop
        public static String static_Calendar_SQLDropFile = "bradavel._sys.Calendar.drop.sql";

        #endregion _sys.Calendar
        #endregion wizards

        #region _sys.Database ==============================================================



        // create clsSQLServer or clsMySQL
        public static clsEnums.ConnectionTypes current_ConnectionType = clsEnums.ConnectionTypes.SQLServer;

        #region clsSQLServer
        /// <summary>
        /// Both shared instances are created when _Variables is first used, whatever
        /// current_ConnectionType says.
        /// </summary>
        public static clsSQLServer current_clsSQLServer = new clsSQLServer();
        #endregion clsSQLServer

        #region clsMySQL
        public static clsMySQL current_clsMySQL = new clsMySQL();
        #endregion clsMySQL







        // Database

        // we need this to reseet the connection
        public static string static_DatabaseOriginal = "[_BRADAVEL]";
        /// <summary>
        /// The square brackets are part of the value, so it can be concatenated straight into SQL;
        /// static_DatabaseOriginal starts with the same value so this one can be set back.
        /// </summary>
        public static string static_Database = "[_BRADAVEL]";

        // Schema
        public static string static_Schema_meta = "[_meta]";
        public static string static_Schema_sys = "[_sys]";

        public static string static_table_DataTypes = "[DataTypes]";
        public static string static_attribute_DataTypes_ID = "[ID]";
        public static string static_attribute_DataTypes_DataType = "[DataType]";
        public static string static_attribute_DataTypes_Description = "[Description]";


        #endregion _sys.Database
    }
}
