using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using bradavel.reporting.data;
using bradavel.reporting.windows.forms;
using bradavel.windows.forms;
using Microsoft.Reporting.WinForms;
using Xunit;

namespace Reporting.Tests
{
    /// <summary>
    /// The reporting jobs against the database of stubs/SqlServer with the sample report of sql/rows.sql
    /// (ReportsInGroups.rdlc in the program folder).
    /// </summary>
    public class ReportingTests
    {
        static clsData Connect()
        {
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, Environment.GetEnvironmentVariable("REPORTING_TESTS_SQLSERVER") ?? "127.0.0.1,1433", "_BRADAVEL", "sa", "briraRo");
            data.ConnectionCreate();
            bradavel.data._Variables.current_clsData = data;
            // The culture after a login with no saved culture (clsLogin.Start).
            bradavel.languages.foundation._Variables.static_currentCulture = "Default";
            return data;
        }

        static int ID(System.Collections.Generic.List<string[]> list, string name)
        {
            return Convert.ToInt32(list.Single(i => i[1] == name)[0]);
        }

        static clsReport Sample(clsData data)
        {
            DataRow row = new clsReporting(ref data).return_DataTable_Reports.Select("Report = 'Reports in groups'").Single();
            return new clsReport(ref data, Convert.ToInt32(row["ID"]));
        }

        [Fact]
        public void OrganiseReports_GroupsAndReportsAreCreatedRenamedAssignedAndDeleted()
        {
            clsData data = Connect();
            clsReporting reporting = new clsReporting(ref data);
            foreach (DataRow row in reporting.return_DataTable_Reports.Select("Report LIKE 'reporting-tests%'")) reporting.DeleteReport(Convert.ToInt32(row["ID"]));
            foreach (string[] group in reporting.GetGroups().Where(g => g[1].StartsWith("reporting-tests"))) reporting.DeleteGroup(Convert.ToInt32(group[0]));

            string msg;
            reporting.CreateGroup("reporting-tests A", out msg);
            reporting.CreateGroup("reporting-tests C", out msg);
            Assert.Equal("", msg);
            reporting.LoadData();
            reporting.CreateGroup("reporting-tests A", out msg);
            Assert.Equal("Group already exists : reporting-tests A", msg);
            int a = ID(reporting.GetGroups(), "reporting-tests A"), c = ID(reporting.GetGroups(), "reporting-tests C");

            reporting.CreateReport("reporting-tests report", a, out msg);
            int report = ID(reporting.GetReportsInGroup(a), "reporting-tests report");
            reporting.EditReport("reporting-tests renamed", report, out msg);
            reporting.EditGroup("reporting-tests B", a, out msg);
            reporting.LoadData();
            Assert.True(reporting.GroupExists("reporting-tests B") && reporting.ReportExists("reporting-tests renamed"));

            reporting.AddReportToGroup(c, report);
            Assert.Equal(report, ID(reporting.GetReportsInGroup(c), "reporting-tests renamed"));
            reporting.RemoveReportFromGroup(c, report);
            Assert.Equal(report, ID(reporting.GetReportsNotInGroup(c), "reporting-tests renamed"));

            reporting.DeleteReport(report);
            reporting.DeleteGroup(a);
            reporting.DeleteGroup(c);
            reporting.LoadData();
            Assert.Empty(reporting.GetReportsInGroup(a));
            Assert.False(reporting.GroupExists("reporting-tests B") || reporting.ReportExists("reporting-tests renamed"));
        }

        [Fact]
        public void RunReport_TheSampleIsPreviewedAndExportedToEveryOfferedFormatAndReportBuilderIsMissing()
        {
            clsData data = Connect();
            clsReport report = Sample(data);
            using (frmReportViewer viewer = new frmReportViewer { input_clsReport = report })
            {
                viewer.Show();
                ReportDataSource source = viewer.Controls.Find("reportViewer_Report", true).Cast<ReportViewer>().Single().LocalReport.DataSources.Single();
                Assert.Equal("ReportsInGroups", source.Name);
                Assert.Contains(source.Value.Rows.Cast<DataRow>(), r => (string)r["Report"] == "Reports in groups");
            }

            clsReporting reporting = new clsReporting(ref data);
            Assert.Equal(new[] { "XLS", "PDF", "EMF", "CSV" }, reporting.GetExportTypes().Select(t => t[1]));
            foreach (string[] exportType in reporting.GetExportTypes())
            {
                // The settings grid stores the key of the export type picked in its value list (ctlGridDetails).
                string type = data.GetValue("SELECT [Key] FROM [_BRADAVEL].[_reporting].[SettingKeyValues] WHERE [ID] = " + exportType[0], 0, 0).ToString();
                report.return_DataTable_Settings.Select("Key = 'ExportType'").Single()["Value"] = type;
                string file = Path.Combine(Path.GetTempPath(), "reporting-tests." + type.ToLower()), msg;
                report.Export(file, out msg);
                byte[] bytes = File.ReadAllBytes(file);
                string head = Encoding.ASCII.GetString(bytes, 0, 4);
                Assert.True(type == "XLS" ? bytes[0] == 0xD0 && bytes[1] == 0xCF : type == "PDF" ? head == "%PDF" : type == "EMF" ? head == "II*\0" || head == "MM\0*" : Encoding.UTF8.GetString(bytes).Contains("Reports in groups"), type);
            }

            string builder;
            reporting.StartReportBuilder(out builder);
            Assert.Equal("ReportBuilder does not exists : " + bradavel.reporting.foundation._Variables.static_ReportBuilder30_PathFile, builder);
        }

        [Fact]
        public void AReportWhoseQueryFailsShowsTheErrorForm()
        {
            clsData data = Connect();
            clsReport report = Sample(data);
            report.return_DataTable_Settings.Select("Key = 'DataSet'").Single()["Value"] = "SELECT [NoSuchColumn] FROM [_BRADAVEL].[_reporting].[Reports]";
            string message = null;
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                frmError error = Application.OpenForms.OfType<frmError>().FirstOrDefault();
                if (error == null) return;
                timer.Stop();
                message = error.input_Message;
                error.Close();
            };
            timer.Start();
            using (frmReportViewer viewer = new frmReportViewer { input_clsReport = report }) viewer.Show();
            timer.Dispose();
            Assert.Contains("NoSuchColumn", message);
        }
    }
}
