using System;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.reporting.windows.forms
{
    /// <summary> A report viewer form. </summary>
    public partial class frmReportViewer : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary> The input clsreport. </summary>
        public bradavel.reporting.data.clsReport input_clsReport;
        /// <summary> The report viewer. </summary>
        private Microsoft.Reporting.WinForms.ReportViewer reportViewer_Report;

        /// <summary>
        /// The private clsLanguages
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        /// <summary>
        /// The private clsLayout
        /// </summary>
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        /// <summary> Initializes a new instance of the <see cref="frmReportViewer"/> class. </summary>
        public frmReportViewer()
        {
            InitializeComponent();
            ctlButton_Left.Click += ctlButton_Left_Click;
            ctlButton_Right.Click += ctlButton_Right_Click;
        }

        /// <summary>
        /// The text
        /// </summary>
        private string private_FormText = string.Empty;

        /// <summary> Frm report viewer load. </summary>
        /// <param name="sender"> Source of the event. </param>
        /// <param name="e">      Event information. </param>
        private void frmReportViewer_Load(System.Object sender, System.EventArgs e)
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                // This text is read before the language files are loaded below.
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                SetLayout();

                private_clsLanguages.LoadLanguageFiles(false);
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");

                FormBorderStyle = FormBorderStyle.SizableToolWindow;
                Icon = new bradavel.windows.convert.clsConvert().GetIconFromBitmap(bradavel.reporting.foundation.resources.Resources.reporting_report);
                // Enter acts as the Close button.
                AcceptButton = ctlButton_Right;

                // ReSharper disable once UseNullPropagation
                if ((input_clsReport != null))
                {
                    // The path is only kept here; it becomes the window title in Shown.
                    private_FormText = input_clsReport.ReportPathFile;
                    reportViewer_Report.LocalReport.ReportPath = input_clsReport.ReportPathFile;

                    // Each entry is a name pair: element 0 is the data set name the report
                    // definition expects and element 1 is the table name loaded from the database.
                    // An entry with fewer than two elements throws and is reported by the handler
                    // below.
                    foreach (string[] NameTableArray in input_clsReport.ReportDataSets)
                    {
                        reportViewer_Report.LocalReport.DataSources.Add(
                            new Microsoft.Reporting.WinForms.ReportDataSource(NameTableArray[0], bradavel.data._Variables.current_clsData.GetDataTable(NameTableArray[1])));
                    }

                    reportViewer_Report.LocalReport.Refresh();
                    // Local mode makes the viewer render from the report path and data sources set
                    // above.
                    reportViewer_Report.ProcessingMode = Microsoft.Reporting.WinForms.ProcessingMode.Local;
                    reportViewer_Report.RefreshReport();

                }
                else
                {
                    // Without a report there is nothing to show, so the window closes during
                    // loading.
                    Close();
                }

            }
            catch (Exception ex)
            {
                // Errors are shown but loading does not stop the wait indicator; that happens in
                // Shown.
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary> Frm report viewer shown. </summary>
        /// <param name="sender"> Source of the event. </param>
        /// <param name="e">      Event information. </param>
        private void frmReportViewer_Shown(object sender, System.EventArgs e)
        {
            try
            {
                // Ends the wait started in Load, after the report has been set up.
                WaitStop();
                Cursor.Current = Cursors.Default;

                Text = private_FormText;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary> Frm report viewer form closing. </summary>
        /// <param name="sender"> Source of the event. </param>
        /// <param name="e">      Form closing event information. </param>
        private void frmReportViewer_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary> Control button left click. </summary>
        /// <param name="sender"> Source of the event. </param>
        /// <param name="e">      Event information. </param>
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary> Control button right click. </summary>
        /// <param name="sender"> Source of the event. </param>
        /// <param name="e">      Event information. </param>
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                // Callers that open the window as a dialog receive OK when it is closed with this
                // button.
                DialogResult = DialogResult.OK;
                Close();

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary> Sets a layout. </summary>
        protected void SetLayout()
        {
            try
            {

                // Only the right button is used in this window.
                ctlButton_Left.Visible = false;

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

    }
}
