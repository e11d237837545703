/*
 * Manages report groups, reports, their group assignments and export-type settings in the
 * reporting schema, working through a clsData instance handed to the constructor. The constructor
 * calls LoadData, which caches groups, reports, the reports-with-groups view and the
 * culture-filtered setting values in public DataTable/DataView pairs. The existence checks and
 * GetGroups/GetExportTypes read those cached views, while GetReportsInGroup, GetReportsNotInGroup
 * and every write method build SQL text and go straight to the database. Writes never update the
 * cached tables, so the duplicate checks see data as of the last LoadData call. The class also
 * launches an external Report Builder executable and implements IDisposable for a Component and a
 * native handle.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using bradavel.data;
using bradavel.languages.foundation;
using bradavel.reporting.foundation;

namespace bradavel.reporting.data
{
    public class clsReporting : IDisposable
    {
        #region clsReporting Initialization

        /// <summary>
        /// Native handle that Dispose(bool) passes to CloseHandle and then resets to IntPtr.Zero.
        /// </summary>
        private IntPtr private_IntPtrHandle;
        private Component private_Component = new Component();
        /// <summary>
        /// Set once Dispose(bool) has run, so any later call skips all release steps.
        /// </summary>
        private bool private_Disposed = false;

        /// <summary>
        /// Win32 CloseHandle from Kernel32, called only from Dispose(bool).
        /// </summary>
        [DllImport("Kernel32")]
        private extern static Boolean CloseHandle(IntPtr handle);

        /// <summary>
        /// Keeps the very clsData object the caller passes in, and LoadData runs at once, so the
        /// cached tables are filled before any other member is used, provided _clsData is not null.
        /// </summary>
        public clsReporting(ref clsData _clsData)
        {
            // Data Access Objects
            private_clsData = _clsData;

            // Load Data
            LoadData();
        }

        #region IDisposable

        public void Dispose()
        {
            // Releases both managed and unmanaged parts, then tells the garbage collector that no
            // finalization is needed for this object.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!private_Disposed)
            {
                // The Component is disposed only when disposing is true, as on the Dispose() path,
                // while the handle is closed for either value of disposing.
                if (disposing)
                {
                    private_Component.Dispose();
                }
                CloseHandle(private_IntPtrHandle);
                private_IntPtrHandle = IntPtr.Zero;
                private_Disposed = true;
            }
        }

        #endregion

        #endregion

        #region clsReporting Data Access Layer Objects

        /// <summary>
        /// Used by every query in this class; if it is null, LoadData leaves all cached tables and
        /// views null.
        /// </summary>
        private clsData private_clsData;

        #endregion

        #region clsReporting Return Objects Declaration

        /// <summary>
        /// Cached pairs filled by LoadData, with each DataView wrapping its DataTable. Methods here
        /// set RowFilter on these views, and the filter stays applied after the call returns for
        /// any other reader of the same view.
        /// </summary>
        public DataTable return_DataTable_Groups;
        public DataView return_DataView_Groups;

        /// <summary>
        /// Rows come from the GetReportsWithGroups view, with columns renamed to ID, FK_Group,
        /// Report and Description.
        /// </summary>
        public DataTable return_DataTable_ReportsWithGroups;
        public DataView return_DataView_ReportsWithGroups;

        public DataTable return_DataTable_Reports;
        public DataView return_DataView_Reports;

        public DataTable return_DataTable_Settings;
        public DataView return_DataView_Settings;

        /// <summary>
        /// Holds only the values for the culture that was current when LoadData ran, each joined to
        /// its key name in a Key column.
        /// </summary>
        public DataTable return_DataTable_SettingKeyValues;
        public DataView return_DataView_SettingKeyValues;

        #endregion

        #region clsReporting Functions

        /// <summary>
        /// Escape Quotes
        /// </summary>
        /// <param name="_Value"></param>
        /// <returns></returns>
        private string EscapeQuotes(string _Value)
        {
            // Null passes through unchanged; otherwise each single quote is doubled so the value
            // can sit inside a '...' literal, e.g. Sales 'Q1' becomes Sales ''Q1''.
            if (_Value == null)
            {
                return _Value;
            }
            return _Value.Replace("'", "''");
        }

        /// <summary>
        /// Group Exists
        /// </summary>
        /// <param name="_Group"></param>
        /// <returns></returns>
        public bool GroupExists(string _Group)
        {
            // Filters the cached groups by exact name, e.g. _Group = A'B gives the filter Group =
            // 'A''B'. The filter stays on the view afterwards, and a group written since the last
            // LoadData is not seen.
            return_DataView_Groups.RowFilter = "Group = '" + EscapeQuotes(_Group) + "'";
            if (return_DataView_Groups.Count == 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Report Exists
        /// </summary>
        /// <param name="_Report"></param>
        /// <returns></returns>
        public bool ReportExists(string _Report)
        {
            // Same check against the Report column of the cached reports, with the same lasting
            // filter and the same view of data as of the last LoadData.
            return_DataView_Reports.RowFilter = "Report = '" + EscapeQuotes(_Report) + "'";
            if (return_DataView_Reports.Count == 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Get Groups
        /// </summary>
        /// <returns></returns>
        public System.Collections.Generic.List<string[]> GetGroups()
        {
            System.Collections.Generic.List<string[]> _ReturnValue = new System.Collections.Generic.List<string[]>();

            // Clears any filter left by GroupExists so that all cached groups are enumerated; each
            // entry is [ID, Group] as strings.
            return_DataView_Groups.RowFilter = "";
            foreach (DataRowView _DataRowView in return_DataView_Groups)
            {
                _ReturnValue.Add(new string[] { _DataRowView["ID"].ToString(), _DataRowView["Group"].ToString() });
            }
            return _ReturnValue;
        }

        /// <summary>
        /// Get Export Types
        /// </summary>
        /// <returns></returns>
        public System.Collections.Generic.List<string[]> GetExportTypes()
        {
            System.Collections.Generic.List<string[]> _ReturnValue = new System.Collections.Generic.List<string[]>();

            // Keeps only setting values whose key name is ExportType; the view already holds only
            // the culture used at load time, and this filter stays set afterwards.
            return_DataView_SettingKeyValues.RowFilter = "Key = 'ExportType'";
            foreach (DataRowView _DataRowView in return_DataView_SettingKeyValues)
            {
                _ReturnValue.Add(new string[] { _DataRowView["ID"].ToString(), _DataRowView["Value"].ToString() });
            }
            return _ReturnValue;
        }

        /// <summary>
        /// Get Reports In Group
        /// </summary>
        /// <param name="_GroupID"></param>
        /// <returns></returns>
        public System.Collections.Generic.List<string[]> GetReportsInGroup(int _GroupID)
        {
            // Finds reports linked to _GroupID through AssignGroupsReports by querying the
            // database, not the cache; with _GroupID = 5 the subquery ends WHERE [FK_Group] = 5,
            // and each result is [ID, Report].
            string sqlCommand = "";
            System.Collections.Generic.List<string[]> _ReturnValue = new System.Collections.Generic.List<string[]>();

            sqlCommand = " SELECT * ";
            sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ";
            sqlCommand += "WHERE [ID] IN (SELECT [FK_Report] ";
            sqlCommand += "               FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." +  _Variables.static_table_AssignGroupsReports + " ";
            sqlCommand += "               WHERE [FK_Group] = " + _GroupID + ") ";

            foreach (DataRow _DataRow in private_clsData.GetDataTable(sqlCommand).Rows)
            {
                _ReturnValue.Add(new string[] { _DataRow["ID"].ToString(), _DataRow["Report"].ToString() });
            }

            return _ReturnValue;
        }

        /// <summary>
        /// Get Reports Not In Group
        /// </summary>
        /// <param name="_GroupID"></param>
        /// <returns></returns>
        public System.Collections.Generic.List<string[]> GetReportsNotInGroup(int _GroupID)
        {
            // Complement of GetReportsInGroup: reports with no assignment row for _GroupID,
            // including reports that are assigned only to other groups or to none.
            string sqlCommand = "";
            System.Collections.Generic.List<string[]> _ReturnValue = new System.Collections.Generic.List<string[]>();

            sqlCommand = " SELECT * ";
            sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ";
            sqlCommand += "WHERE [ID] NOT IN (SELECT [FK_Report] ";
            sqlCommand += "                   FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ";
            sqlCommand += "                   WHERE [FK_Group] = " + _GroupID + ") ";

            foreach (DataRow _DataRow in private_clsData.GetDataTable(sqlCommand).Rows)
            {
                _ReturnValue.Add(new string[] { _DataRow["ID"].ToString(), _DataRow["Report"].ToString() });
            }

            return _ReturnValue;
        }

        /// <summary>
        /// Load Data
        /// </summary>
        public void LoadData()
        {
            // Each query names its object as database.schema.object, with the database resolved
            // through GetDatabase, and passes the table name and schema to GetDataTable along with
            // the SQL.
            if (private_clsData != null)
            {
                string sqlCommand = "";

                sqlCommand = " SELECT * ";
                sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " ";
                return_DataTable_Groups = private_clsData.GetDataTable(sqlCommand, _Variables.static_table_Groups, _Variables.static_Schema);
                return_DataView_Groups = new DataView(return_DataTable_Groups);

                sqlCommand = " SELECT * ";
                sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ";
                return_DataTable_Reports = private_clsData.GetDataTable(sqlCommand, _Variables.static_table_Reports, _Variables.static_Schema);
                return_DataView_Reports = new DataView(return_DataTable_Reports);

                // The view's columns are aliased so that this table exposes ID, FK_Group, Report
                // and Description.
                sqlCommand = " SELECT [ReportID] AS [ID], ";
                sqlCommand += "       [GroupID] AS [FK_Group], ";
                sqlCommand += "       [Report], ";
                sqlCommand += "       [ReportDescription] AS [Description] ";
                sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_view_GetReportsWithGroups + " ";
                return_DataTable_ReportsWithGroups = private_clsData.GetDataTable(sqlCommand, _Variables.static_view_GetReportsWithGroups, _Variables.static_Schema);
                return_DataView_ReportsWithGroups = new DataView(return_DataTable_ReportsWithGroups);

                // Joins each setting value to its key so that rows carry the Key text that
                // GetExportTypes filters on; only rows whose CultureInfo equals the current
                // culture from the languages foundation are kept.
                sqlCommand = " SELECT skv.[ID], ";
                sqlCommand += "       sk.[Key], ";
                sqlCommand += "       skv.[FK_SettingKey], ";
                sqlCommand += "	      skv.[Value] ";
                sqlCommand += "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_SettingKeyValues + " skv ";
                sqlCommand += "INNER JOIN " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_SettingKeys + " sk ";
                sqlCommand += "ON skv.[FK_SettingKey] = sk.[ID] ";
                sqlCommand += "WHERE skv.[CultureInfo] = '" + bradavel.languages.foundation._Variables.static_currentCulture + "' ";
                return_DataTable_SettingKeyValues = private_clsData.GetDataTable(sqlCommand, _Variables.static_table_SettingKeyValues, _Variables.static_Schema);
                return_DataView_SettingKeyValues = new DataView(return_DataTable_SettingKeyValues);
            }
        }

        /// <summary>
        /// Create Report
        /// </summary>
        /// <param name="_Report"></param>
        /// <param name="_GroupID"></param>
        /// <param name="_Return"></param>
        public void CreateReport(string _Report, int _GroupID, out string _Return)
        {
            string sqlCommand = "";
            Int32 _ReportID = 0;

            // The name is checked against the cached reports. On a match nothing is written and
            // _Return holds the text from clsLanguages.GetText followed by the name; an empty
            // _Return means the report was created.
            if (ReportExists(_Report))
            {
                _Return = new clsLanguages().GetText("global.ReportExists.true", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Report already exists") + " : " + _Report;
            }
            else
            {
                // The insert and SELECT @@IDENTITY run as one batch so that the new report's ID
                // comes back from the same call; Description is set to the report name as well.
                sqlCommand = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ([Report], [Description]) ";
                sqlCommand += "SELECT '" + EscapeQuotes(_Report) + "', ";
                sqlCommand += "       '" + EscapeQuotes(_Report) + "' ";
                sqlCommand += "SELECT @@IDENTITY AS [ID] ";
                _ReportID = Convert.ToInt32(private_clsData.GetValue(sqlCommand, 0, 0).ToString());

                // Links the new report to _GroupID, e.g. report ID 12 in group 3 inserts the pair
                // (3, 12).
                sqlCommand = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ([FK_Group], [FK_Report]) ";
                sqlCommand += "SELECT " + _GroupID + ", ";
                sqlCommand += "       " + _ReportID + " ";
                private_clsData.ExecuteQuery(sqlCommand);

                _Return = "";
            }
        }

        /// <summary>
        /// Create Group
        /// </summary>
        /// <param name="_Group"></param>
        /// <param name="_Return"></param>
        public void CreateGroup(string _Group, out string _Return)
        {
            string sqlCommand = "";

            // Follows the same pattern as CreateReport: a matching cached name returns the
            // message, otherwise the group is inserted with its name also used as Description,
            // linked to no report, and _Return is empty.
            if (GroupExists(_Group))
            {
                _Return = new clsLanguages().GetText("global.GroupExists.true", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Group already exists") + " : " + _Group;
            }
            else
            {

                sqlCommand = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " ([Group], [Description]) ";
                sqlCommand += "SELECT '" + EscapeQuotes(_Group) + "', ";
                sqlCommand += "       '" + EscapeQuotes(_Group) + "' ";
                private_clsData.ExecuteQuery(sqlCommand);

                _Return = "";
            }
        }

        /// <summary>
        /// Edit Report
        /// </summary>
        /// <param name="_Report"></param>
        /// <param name="_ReportID"></param>
        /// <param name="_Return"></param>
        public void EditReport(string _Report, int _ReportID, out string _Return)
        {
            string sqlCommand = "";

            // The new name is checked against all cached reports, including the one being edited,
            // so renaming a report to its current name returns the "already exists" text and
            // changes nothing.
            if (ReportExists(_Report))
            {
                _Return = new clsLanguages().GetText("global.ReportExists.true", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Report already exists") + " : " + _Report;
            }
            else
            {

                // Only the Report column changes; Description keeps its earlier text.
                sqlCommand = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ";
                sqlCommand += "SET [Report] = '" + EscapeQuotes(_Report) + "' ";
                sqlCommand += "WHERE [ID] = " + _ReportID + " ";
                private_clsData.ExecuteQuery(sqlCommand);

                _Return = "";
            }
        }

        /// <summary>
        /// Delete Report
        /// </summary>
        /// <param name="_ReportID"></param>
        public void DeleteReport(Int32 _ReportID)
        {
            string sqlCommand = "";

            // Deletes from child to parent: first the Settings rows whose FK_Parent is the report,
            // then its group assignments, then the report row itself, so that no row left in these
            // tables points at the removed report.
            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " ";
            sqlCommand += "WHERE [FK_Parent] = " + _ReportID + " ";
            private_clsData.ExecuteQuery(sqlCommand);

            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ";
            sqlCommand += "WHERE [FK_Report] = " + _ReportID + " ";
            private_clsData.ExecuteQuery(sqlCommand);

            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Reports + " ";
            sqlCommand += "WHERE [ID] = " + _ReportID + " ";
            private_clsData.ExecuteQuery(sqlCommand);
        }

        /// <summary>
        /// Edit Group
        /// </summary>
        /// <param name="_Group"></param>
        /// <param name="_GroupID"></param>
        /// <param name="_Return"></param>
        public void EditGroup(string _Group, int _GroupID, out string _Return)
        {
            string sqlCommand = "";

            // Same guard as in EditReport, checked against the cached group names, including the
            // group being renamed.
            if (GroupExists(_Group))
            {
                _Return = new clsLanguages().GetText("global.GroupExists.true", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Group already exists") + " : " + _Group;
            }
            else
            {

                sqlCommand = " UPDATE " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " ";
                sqlCommand += "SET [Group] = '" + EscapeQuotes(_Group) + "' ";
                sqlCommand += "WHERE [ID] = " + _GroupID + " ";
                private_clsData.ExecuteQuery(sqlCommand);

                _Return = "";
            }
        }

        /// <summary>
        /// Delete Group
        /// </summary>
        /// <param name="_GroupID"></param>
        public void DeleteGroup(Int32 _GroupID)
        {
            string sqlCommand = "";

            // Removes the group's assignment rows before the group row; the reports themselves
            // remain, possibly in no group at all.
            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ";
            sqlCommand += "WHERE [FK_Group] = " + _GroupID + " ";
            private_clsData.ExecuteQuery(sqlCommand);

            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Groups + " ";
            sqlCommand += "WHERE [ID] = " + _GroupID + " ";
            private_clsData.ExecuteQuery(sqlCommand);
        }

        /// <summary>
        /// Start Report Builder
        /// </summary>
        /// <param name="_Return"></param>
        public void StartReportBuilder(out string _Return)
        {
            // Starts the executable at static_ReportBuilder30_PathFile without waiting for it to
            // exit; if the file is missing, nothing starts and _Return holds the message followed
            // by that path.
            if (System.IO.File.Exists(bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile))
            {
                System.Diagnostics.Process _Process = new System.Diagnostics.Process();
                _Process.StartInfo.FileName = bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile;
                _Process.Start();
                _Return = "";
            }
            else
            {
                _Return = new clsLanguages().GetText("global.ReportBuilderExists.false", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "ReportBuilder does not exists") + " : " + bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile;
            }
        }

        /// <summary>
        /// Start Report Builder
        /// </summary>
        /// <param name="_ReportPathFile"></param>
        /// <param name="_Return"></param>
        public void StartReportBuilder(string _ReportPathFile, out string _Return)
        {
            if (System.IO.File.Exists(bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile))
            {
                System.Diagnostics.Process _Process = new System.Diagnostics.Process();
                _Process.StartInfo.FileName = bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile;
                // Wraps the path in double quotes so that a path containing spaces, e.g. My
                // Report.rdl, reaches the program as one argument.
                _Process.StartInfo.Arguments = "\"" + _ReportPathFile + "\"";
                _Process.Start();
                _Return = "";
            }
            else
            {
                _Return = new clsLanguages().GetText("global.ReportBuilderExists.false", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "ReportBuilder does not exists") + " : " + bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile;
            }
        }

        /// <summary>
        /// Add Report To Group
        /// </summary>
        /// <param name="_GroupID"></param>
        /// <param name="_ReportID"></param>
        public void AddReportToGroup(Int32 _GroupID, Int32 _ReportID)
        {
            string sqlCommand = "";

            // Inserts the pair without checking for an existing link or that either ID exists, so
            // how such cases turn out is left to the database.
            sqlCommand = " INSERT INTO " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ([FK_Group], [FK_Report]) ";
            sqlCommand += "SELECT " + _GroupID + ", ";
            sqlCommand += "       " + _ReportID + " ";
            private_clsData.ExecuteQuery(sqlCommand);

        }

        /// <summary>
        /// Remove Report From Group
        /// </summary>
        /// <param name="_GroupID"></param>
        /// <param name="_ReportID"></param>
        public void RemoveReportFromGroup(Int32 _GroupID, Int32 _ReportID)
        {
            string sqlCommand = "";

            // Removes only the row that matches both IDs; if the report is not in that group, no
            // row is affected.
            sqlCommand = " DELETE FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_AssignGroupsReports + " ";
            sqlCommand += "WHERE [FK_Group]  = " + _GroupID + " ";
            sqlCommand += "AND   [FK_Report] = " + _ReportID + " ";
            private_clsData.ExecuteQuery(sqlCommand);
        }

        #endregion
    }
}
