// Stand-in for Microsoft.Reporting.WinForms.ReportViewer (Microsoft ReportViewer for WinForms): a
// control that shows each data source of its LocalReport as a read-only grid, one tab per data
// source, with an Export menu writing the LocalReport.Render output (Excel, PDF, CSV) to a file.
// Not done: the RDLC layout (see LocalReport), paging, printing, zoom, search and remote reports.
using System.IO;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public class ReportViewer : UserControl
    {
        private readonly TabControl tabs = new TabControl();
        private readonly ToolStrip toolbar = new ToolStrip();

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            LocalReport.Refreshed += (s, e) => RefreshReport();

            ToolStripDropDownButton export = new ToolStripDropDownButton("Export");
            export.DropDownItems.Add("Excel", null, (s, e) => Export("Excel", "Excel files (*.xls)|*.xls"));
            export.DropDownItems.Add("PDF", null, (s, e) => Export("PDF", "PDF files (*.pdf)|*.pdf"));
            export.DropDownItems.Add("CSV", null, (s, e) => Export("CSV", "CSV files (*.csv)|*.csv"));
            toolbar.Items.Add(export);

            tabs.Dock = DockStyle.Fill;
            toolbar.Dock = DockStyle.Top;
            Controls.Add(tabs);
            Controls.Add(toolbar);
        }

        public ProcessingMode ProcessingMode { get; set; }

        public LocalReport LocalReport { get; private set; }

        /// <summary>Shows the current data sources of the local report.</summary>
        public void RefreshReport()
        {
            tabs.TabPages.Clear();
            foreach (ReportDataSource source in LocalReport.DataSources)
            {
                DataGridView grid = new DataGridView
                {
                    Dock = DockStyle.Fill,
                    ReadOnly = true,
                    AllowUserToAddRows = false,
                    AllowUserToDeleteRows = false,
                    DataSource = source.Value
                };
                TabPage page = new TabPage(source.Name);
                page.Controls.Add(grid);
                tabs.TabPages.Add(page);
            }
        }

        private void Export(string format, string filter)
        {
            using (SaveFileDialog dialog = new SaveFileDialog { Filter = filter })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    File.WriteAllBytes(dialog.FileName, LocalReport.Render(format));
            }
        }
    }
}
