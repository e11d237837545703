// Stand-in for the Infragistics grid exporters: UltraGridExcelExporter writes the grid's rows to a workbook through NPOI;
// UltraGridDocumentExporter writes the grid's visible columns and rows as a plain text table into a PDF or XPS document
// (no Infragistics layout, styles or report sections).
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    public class UltraGridExcelExporter : Component
    {
        public UltraGridExcelExporter() { }

        public UltraGridExcelExporter(IContainer container) { if (container != null) container.Add(this); }

        /// <summary>Writes the visible columns and rows of the grid's first band to an .xls file (.xlsx when the name ends so).</summary>
        public void Export(UltraGrid grid, string fileName)
        {
            if (grid == null) throw new ArgumentNullException("grid");
            IWorkbook book = fileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) ? (IWorkbook)new XSSFWorkbook() : new HSSFWorkbook();
            UltraGridBand band = grid.DisplayLayout.Bands[0];
            string name = string.IsNullOrEmpty(band.Key) ? "Sheet1" : band.Key;
            foreach (char c in new[] { '\\', '/', '?', '*', '[', ']', ':' }) name = name.Replace(c, '_');
            ISheet sheet = book.CreateSheet(name.Length > 31 ? name.Substring(0, 31) : name);

            System.Collections.Generic.List<UltraGridColumn> columns = band.ShownColumns();

            IFont bold = book.CreateFont();
            bold.IsBold = true;
            ICellStyle headerStyle = book.CreateCellStyle();
            headerStyle.SetFont(bold);
            ICellStyle dateStyle = book.CreateCellStyle();
            dateStyle.DataFormat = book.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss");

            IRow header = sheet.CreateRow(0);
            for (int i = 0; i < columns.Count; i++)
            {
                ICell cell = header.CreateCell(i);
                cell.SetCellValue(columns[i].Header.Caption);
                cell.CellStyle = headerStyle;
                sheet.SetColumnWidth(i, Math.Min(255 * 256, Math.Max(8, columns[i].Width / 7) * 256));
            }

            int r = 1;
            foreach (UltraGridRow row in grid.Rows)
            {
                if (row.Hidden) continue;
                IRow line = sheet.CreateRow(r++);
                for (int i = 0; i < columns.Count; i++)
                {
                    UltraGridCell gc = row.Cells[columns[i]];
                    object v = gc.Value;
                    if (v == null || v == DBNull.Value || v is byte[] || v is System.Drawing.Image) continue;
                    ICell cell = line.CreateCell(i);
                    if (gc.EffectiveValueList != null) cell.SetCellValue(gc.Text);
                    else if (v is DateTime) { cell.SetCellValue((DateTime)v); cell.CellStyle = dateStyle; }
                    else if (v is bool) cell.SetCellValue((bool)v);
                    else if (v is byte || v is sbyte || v is short || v is ushort || v is int || v is uint || v is long || v is ulong || v is float || v is double || v is decimal)
                        cell.SetCellValue(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                    else cell.SetCellValue(Convert.ToString(v, CultureInfo.CurrentCulture));
                }
            }

            using (FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                book.Write(fs);
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    public enum GridExportFileFormat { PDF, XPS }

    public class UltraGridDocumentExporter : Component
    {
        public UltraGridDocumentExporter() { }

        public UltraGridDocumentExporter(IContainer container) { if (container != null) container.Add(this); }

        /// <summary>Writes the header captions and the visible rows of the grid's first band as lines of a text table.</summary>
        public void Export(UltraGrid grid, string fileName, GridExportFileFormat format)
        {
            if (grid == null) throw new ArgumentNullException("grid");
            System.Collections.Generic.List<UltraGridColumn> columns = grid.DisplayLayout.Bands[0].ShownColumns();

            System.Collections.Generic.List<string[]> table = new System.Collections.Generic.List<string[]>();
            table.Add(columns.ConvertAll(c => c.Header.Caption ?? "").ToArray());
            foreach (UltraGridRow row in grid.Rows)
            {
                if (row.Hidden) continue;
                table.Add(columns.ConvertAll(c =>
                {
                    UltraGridCell gc = row.Cells[c];
                    return gc.Value is byte[] || gc.Value is System.Drawing.Image ? "" : gc.Text;
                }).ToArray());
            }

            // Each column is as wide as its widest text; control characters (line breaks, tabs) become spaces.
            int[] widths = new int[columns.Count];
            foreach (string[] cells in table)
                for (int i = 0; i < cells.Length; i++)
                {
                    cells[i] = new string(Array.ConvertAll((cells[i] ?? "").ToCharArray(), ch => char.IsControl(ch) ? ' ' : ch));
                    widths[i] = Math.Max(widths[i], cells[i].Length);
                }
            System.Collections.Generic.List<string> lines = table.ConvertAll(cells =>
            {
                System.Text.StringBuilder line = new System.Text.StringBuilder();
                for (int i = 0; i < cells.Length; i++) line.Append(cells[i].PadRight(widths[i] + 2));
                return line.ToString().TrimEnd();
            });

            if (format == GridExportFileFormat.XPS) TextDocuments.WriteXps(lines, fileName);
            else TextDocuments.WritePdf(lines, fileName);
        }
    }
}
