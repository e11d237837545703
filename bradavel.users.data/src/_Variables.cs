/*
 * Holds process-wide static state and the bracketed SQL Server names that other classes join into
 * queries against the user schema. current_clsUser and static_EntitiesContext are static fields
 * shared by every caller, and nothing here assigns them. Every name string already carries its
 * square brackets, so callers build three-part names by joining them with dots. clsUsers, for
 * example, builds database.schema.table from GetDatabase(static_Database), static_Schema and a
 * table name. All fields are public and writable, so a change made anywhere is seen by every later
 * query that reads them.
 */
using bradavel.data;
using bradavel.users.data.entities;

namespace bradavel.users.data
{
    public class _Variables
    {
        /// <summary>
        /// A single static reference shared by all code in the process; it stays null until some
        /// caller assigns it.
        /// </summary>
        public static clsUser                   current_clsUser;
        /// <summary>
        /// A static context shared process-wide like current_clsUser; this class neither creates
        /// nor disposes it.
        /// </summary>
        public static Entities                  static_EntitiesContext;

        /// <summary>
        /// All members are static, so an instance carries no state and this constructor has nothing
        /// to set up.
        /// </summary>
        public _Variables()
        {
        }

        /// <summary>
        /// Unlike every identifier below, these script names carry no square brackets.
        /// </summary>
        public static string                    static_SQLCreateFile        = "bradavel._user.create.sql";
        public static string                    static_SQLDataFile          = "bradavel._user.data.sql";
        public static string                    static_SQLDropFile          = "bradavel._user.drop.sql";

        /// <summary>
        /// Starts with the same text as static_Database; because both are writable, they hold
        /// different values once either is reassigned.
        /// </summary>
        public static string                    static_DatabaseOriginal     = "[_BRADAVEL]";

        /// <summary>
        /// clsUsers never joins this text directly: it passes it to clsData.GetDatabase and reads
        /// it again for every statement, so reassigning it affects later queries.
        /// </summary>
        public static string                    static_Database             = "[_BRADAVEL]";
        /// <summary>
        /// Used as the middle part of the three-part names in clsUsers, between the database and
        /// the table, each part joined with a dot.
        /// </summary>
        public static string                    static_Schema               = "[_user]";
        public static string                    static_Schema_sys           = "[_sys]";

        /// <summary>
        /// Bracketed column names. clsUsers writes several of these columns as literals such as
        /// [User], [FK_User] and [FK_Parent] rather than reading these fields, so changing a value
        /// here does not change those queries.
        /// </summary>
        public static string                    static_attribute_ID         = "[ID]";
        public static string                    static_attribute_GUID       = "[GUID]";
        public static string                    static_attribute_ParentFK   = "[FK_Parent]";    
        public static string                    static_attribute_UsersFK    = "[FK_User]";
        public static string                    static_attribute_AddressFK  = "[FK_Address]";    
        public static string                    static_attribute_GroupsFK   = "[FK_Group]";

        public static string                    static_attribute_User       = "[User]";
        public static string                    static_attribute_Password   = "[Password]";
        public static string                    static_attribute_Type       = "[Type]";
        public static string                    static_attribute_Value      = "[Value]";

        public static string                    static_attribute_IsAdmin    = "[IsAdmin]";
        public static string                    static_attribute_IsLocked   = "[IsLocked]";
        public static string                    static_attribute_IsOnline   = "[IsOnline]";

        public static string                    static_attribute_Expiry     = "[Expiry]";
        public static string                    static_attribute_LastLogin  = "[LastLogin]";
        public static string                    static_attribute_LastLogoff = "[LastLogoff]";

        public static string                    static_attribute_Executable  = "[Executable]";
        public static string                    static_attribute_Description = "[Description]";
        public static string                    static_attribute_FK_DetailKey = "[FK_DetailKey]";
        
        /// <summary>
        /// Table names go straight after the schema and a dot, for example [_user].[Users] after
        /// the database part.
        /// </summary>
        public static string                    static_table_AssignGroupsUsers     = "[AssignGroupsUsers]";
        public static string                    static_table_AssignUsersReports    = "[AssignUsersReports]";
        public static string                    static_table_DataTypes             = "[DataTypes]";
        public static string                    static_table_DetailKeys            = "[DetailKeys]";
        public static string                    static_table_DetailKeyTexts        = "[DetailKeyTexts]";
        public static string                    static_table_DetailKeyValues       = "[DetailKeyValues]";
        public static string                    static_table_Details               = "[Details]";
        public static string                    static_table_Groups                = "[Groups]";
        public static string                    static_table_GroupsConditions      = "[GroupsConditions]";
        public static string                    static_table_Log                   = "[Log]";
        public static string                    static_table_Objects               = "[Objects]";
        public static string                    static_table_Passwords             = "[Passwords]";
        public static string                    static_table_Permissions           = "[Permissions]";
        public static string                    static_table_Reports               = "[Reports]";
        public static string                    static_table_Settings              = "[Settings]";
        public static string                    static_table_Types                 = "[Types]";
        public static string                    static_table_Users                 = "[Users]";
        public static string                    static_table_UsersConditions       = "[UsersConditions]";
        public static string                    static_table_Chat		   = "[Chat]";

        /// <summary>
        /// View names follow the same bracket convention as the tables, so they join into
        /// three-part names the same way.
        /// </summary>
        public static string                    static_view_GetDetailKeys       = "[GetDetailKeys]";
        public static string                    static_view_GetDetailKeyValues  = "[GetDetailKeyValues]";
        public static string                    static_view_GetDetails          = "[GetDetails]";
    }
}
