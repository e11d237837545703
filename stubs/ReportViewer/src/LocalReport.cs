// Stand-in for Microsoft.Reporting.WinForms.LocalReport and its data classes (Microsoft ReportViewer
// for WinForms). The RDLC layout is not rendered: the report definition is read only for its
// parameter list, and Render puts out the bound data tables themselves, one after the other with
// their column names. Formats: "CSV" (UTF-8 text), "Excel" (an .xls workbook through NPOI, one sheet
// per data source), "PDF" (the tables as monospaced text pages) and "Image" (the same text drawn
// into a TIFF image). Not done: layout, expressions, grouping, charts, images, subreports, and
// parameter values other than being kept and listed at the top of the PDF and image output.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms
{
    public enum ProcessingMode
    {
        Local,
        Remote
    }

    public class ReportDataSource
    {
        public ReportDataSource(string name, DataTable dataSourceValue)
        {
            Name = name;
            Value = dataSourceValue;
        }

        public string Name { get; set; }
        public DataTable Value { get; set; }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource>
    {
    }

    public class ReportParameter
    {
        public string Name { get; set; }
        public StringCollection Values { get; } = new StringCollection();
    }

    public class ReportParameterInfo
    {
        internal ReportParameterInfo(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }
    }

    public class ReportParameterInfoCollection : ReadOnlyCollection<ReportParameterInfo>
    {
        internal ReportParameterInfoCollection(IList<ReportParameterInfo> list) : base(list) { }
    }

    public class LocalReport
    {
        private readonly Dictionary<string, string[]> parameterValues = new Dictionary<string, string[]>();

        public string ReportPath { get; set; }
        public bool EnableExternalImages { get; set; }
        public ReportDataSourceCollection DataSources { get; } = new ReportDataSourceCollection();

        internal event EventHandler Refreshed;

        /// <summary>The parameters declared in the report definition file (ReportPath).</summary>
        public ReportParameterInfoCollection GetParameters()
        {
            XDocument definition = XDocument.Load(ReportPath);
            return new ReportParameterInfoCollection(definition.Descendants()
                .Where(e => e.Name.LocalName == "ReportParameter")
                .Select(e => new ReportParameterInfo((string)e.Attribute("Name")))
                .ToList());
        }

        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            foreach (ReportParameter parameter in parameters)
                parameterValues[parameter.Name] = parameter.Values.Cast<string>().ToArray();
        }

        public void Refresh()
        {
            Refreshed?.Invoke(this, EventArgs.Empty);
        }

        // The device info (for example an image's OutputFormat) is not read: "Image" is always a TIFF.
        public byte[] Render(string format, string deviceInfo)
        {
            return Render(format);
        }

        public byte[] Render(string format)
        {
            switch ((format ?? "").ToUpperInvariant())
            {
                case "CSV": return RenderCsv();
                case "EXCEL": return RenderExcel();
                case "PDF": return TextPages.ToPdf(TextLines());
                case "IMAGE": return TextPages.ToTiff(TextLines());
                default: throw new NotSupportedException("The report stand-in does not render the format '" + format + "'.");
            }
        }

        private static string Text(object value)
        {
            if (value == null || value == DBNull.Value) return "";
            IFormattable formattable = value as IFormattable;
            return formattable != null ? formattable.ToString(null, CultureInfo.CurrentCulture) : value.ToString();
        }

        private byte[] RenderCsv()
        {
            StringBuilder csv = new StringBuilder();
            foreach (ReportDataSource source in DataSources)
            {
                DataTable table = source.Value;
                csv.Append(string.Join(",", table.Columns.Cast<DataColumn>().Select(c => Quote(c.ColumnName)))).Append("\r\n");
                foreach (DataRow row in table.Rows)
                    csv.Append(string.Join(",", row.ItemArray.Select(v => Quote(Text(v))))).Append("\r\n");
                csv.Append("\r\n");
            }
            return Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes(csv.ToString())).ToArray();
        }

        private static string Quote(string text)
        {
            return text.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0 ? text : "\"" + text.Replace("\"", "\"\"") + "\"";
        }

        private byte[] RenderExcel()
        {
            NPOI.HSSF.UserModel.HSSFWorkbook workbook = new NPOI.HSSF.UserModel.HSSFWorkbook();
            NPOI.SS.UserModel.ICellStyle dateStyle = workbook.CreateCellStyle();
            dateStyle.DataFormat = workbook.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss");
            foreach (ReportDataSource source in DataSources)
            {
                string name = NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(source.Name);
                for (int n = 2; workbook.GetSheet(name) != null; n++)
                    name = NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(source.Name + " " + n);
                NPOI.SS.UserModel.ISheet sheet = workbook.CreateSheet(name);
                DataTable table = source.Value;

                NPOI.SS.UserModel.IRow header = sheet.CreateRow(0);
                for (int c = 0; c < table.Columns.Count; c++)
                    header.CreateCell(c).SetCellValue(table.Columns[c].ColumnName);

                for (int r = 0; r < table.Rows.Count; r++)
                {
                    NPOI.SS.UserModel.IRow row = sheet.CreateRow(r + 1);
                    for (int c = 0; c < table.Columns.Count; c++)
                    {
                        object value = table.Rows[r][c];
                        if (value == null || value == DBNull.Value) continue;
                        NPOI.SS.UserModel.ICell cell = row.CreateCell(c);
                        if (value is DateTime)
                        {
                            cell.SetCellValue((DateTime)value);
                            cell.CellStyle = dateStyle;
                        }
                        else if (value is bool)
                            cell.SetCellValue((bool)value);
                        else if (value is byte || value is short || value is int || value is long || value is float || value is double || value is decimal)
                            cell.SetCellValue(Convert.ToDouble(value));
                        else
                            cell.SetCellValue(Text(value));
                    }
                }
            }
            if (workbook.NumberOfSheets == 0) workbook.CreateSheet("Report");
            using (MemoryStream stream = new MemoryStream())
            {
                workbook.Write(stream);
                return stream.ToArray();
            }
        }

        // The report as lines of text: its name, the parameter values, then every data table with
        // its columns padded to their widest value.
        private List<string> TextLines()
        {
            List<string> lines = new List<string> { Path.GetFileNameWithoutExtension(ReportPath ?? ""), "" };
            foreach (KeyValuePair<string, string[]> parameter in parameterValues)
                lines.Add(parameter.Key + ": " + string.Join(", ", parameter.Value));
            if (parameterValues.Count > 0) lines.Add("");

            foreach (ReportDataSource source in DataSources)
            {
                DataTable table = source.Value;
                List<string[]> cells = new List<string[]> { table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray() };
                cells.AddRange(table.Rows.Cast<DataRow>().Select(r => r.ItemArray.Select(v => Text(v).Replace("\r", " ").Replace("\n", " ")).ToArray()));
                int[] widths = Enumerable.Range(0, table.Columns.Count).Select(c => Math.Min(40, cells.Max(r => r[c].Length))).ToArray();

                lines.Add(source.Name);
                foreach (string[] row in cells)
                    lines.Add(string.Join("  ", row.Select((v, c) => (v.Length > widths[c] ? v.Substring(0, widths[c]) : v).PadRight(widths[c]))).TrimEnd());
                lines.Add("");
            }
            return lines;
        }
    }
}
