// Stand-in for Aspose.Cells.Cells (Aspose.Cells for .NET, a paid library): the used range of a sheet
// and its export to a DataTable, read through NPOI.
using System;
using System.Data;
using NPOI.SS.UserModel;

namespace Aspose.Cells
{
    public class Cells
    {
        private readonly ISheet sheet;

        internal Cells(ISheet sheet)
        {
            this.sheet = sheet;
        }

        // Zero-based index of the last row that holds a cell; -1 for an empty sheet.
        public int MaxRow
        {
            get
            {
                int max = -1;
                foreach (IRow row in sheet)
                    if (row.LastCellNum > 0) max = Math.Max(max, row.RowNum);
                return max;
            }
        }

        // Zero-based index of the last column that holds a cell; -1 for an empty sheet.
        public int MaxColumn
        {
            get
            {
                int max = -1;
                foreach (IRow row in sheet)
                    max = Math.Max(max, row.LastCellNum - 1);
                return max;
            }
        }

        /// <summary>
        /// Exports the block as Aspose does without column names: columns Column1, Column2, ...,
        /// each typed after its values when they all share one type (number, date, boolean),
        /// otherwise string. Empty cells become DBNull.
        /// </summary>
        public DataTable ExportDataTable(int firstRow, int firstColumn, int totalRows, int totalColumns)
        {
            return ExportDataTable(firstRow, firstColumn, totalRows, totalColumns, false);
        }

        /// <summary>
        /// As above; with exportColumnName the block's first row gives the column names (an empty
        /// one keeps ColumnN) and the rows after it the data.
        /// </summary>
        public DataTable ExportDataTable(int firstRow, int firstColumn, int totalRows, int totalColumns, bool exportColumnName)
        {
            IRow header = exportColumnName ? sheet.GetRow(firstRow) : null;
            if (exportColumnName)
            {
                firstRow++;
                totalRows--;
            }
            object[,] values = new object[totalRows, totalColumns];
            for (int r = 0; r < totalRows; r++)
            {
                IRow row = sheet.GetRow(firstRow + r);
                for (int c = 0; c < totalColumns; c++)
                    values[r, c] = row == null ? null : GetValue(row.GetCell(firstColumn + c));
            }

            DataTable table = new DataTable();
            for (int c = 0; c < totalColumns; c++)
            {
                Type type = null;
                for (int r = 0; r < totalRows; r++)
                {
                    if (values[r, c] == null) continue;
                    Type valueType = values[r, c].GetType();
                    type = type == null || type == valueType ? valueType : typeof(string);
                }
                object name = header == null ? null : GetValue(header.GetCell(firstColumn + c));
                table.Columns.Add(name == null || table.Columns.Contains(name.ToString()) ? "Column" + (c + 1) : name.ToString(), type ?? typeof(string));
            }

            for (int r = 0; r < totalRows; r++)
            {
                DataRow dataRow = table.NewRow();
                for (int c = 0; c < totalColumns; c++)
                {
                    object value = values[r, c];
                    if (value == null)
                        dataRow[c] = DBNull.Value;
                    else if (table.Columns[c].DataType == typeof(string))
                        dataRow[c] = value is double ? ((double)value).ToString(System.Globalization.CultureInfo.InvariantCulture) : value.ToString();
                    else
                        dataRow[c] = value;
                }
                table.Rows.Add(dataRow);
            }
            return table;
        }

        private static object GetValue(ICell cell)
        {
            if (cell == null) return null;
            CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
            switch (type)
            {
                case CellType.Numeric:
                    if (DateUtil.IsCellDateFormatted(cell)) return cell.DateCellValue;
                    return cell.NumericCellValue;
                case CellType.Boolean:
                    return cell.BooleanCellValue;
                case CellType.String:
                    string text = cell.StringCellValue;
                    return text == "" ? null : text;
                default:
                    return null;
            }
        }
    }
}
