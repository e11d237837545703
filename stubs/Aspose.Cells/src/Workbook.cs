// Stand-in for Aspose.Cells.Workbook (Aspose.Cells for .NET, a paid library): opens .xls and .xlsx
// files or streams with NPOI and offers their sheets for reading. Only reading is done; nothing is
// written back.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using NPOI.SS.UserModel;

namespace Aspose.Cells
{
    public class Workbook
    {
        private readonly IWorkbook workbook;

        // A new workbook holds one empty sheet, as Aspose's does.
        public Workbook()
        {
            workbook = new NPOI.HSSF.UserModel.HSSFWorkbook();
            workbook.CreateSheet("Sheet1");
            Worksheets = new WorksheetCollection(workbook);
        }

        public Workbook(string file)
        {
            using (FileStream stream = File.OpenRead(file))
                workbook = WorkbookFactory.Create(stream);
            Worksheets = new WorksheetCollection(workbook);
        }

        // The stream is read to its end first, so a web response stream that cannot seek is fine.
        public Workbook(Stream stream)
        {
            MemoryStream buffer = new MemoryStream();
            stream.CopyTo(buffer);
            buffer.Position = 0;
            workbook = WorkbookFactory.Create(buffer);
            Worksheets = new WorksheetCollection(workbook);
        }

        public WorksheetCollection Worksheets { get; private set; }
    }

    public class WorksheetCollection : IEnumerable
    {
        private readonly List<Worksheet> sheets = new List<Worksheet>();

        internal WorksheetCollection(IWorkbook workbook)
        {
            for (int i = 0; i < workbook.NumberOfSheets; i++)
                sheets.Add(new Worksheet(workbook.GetSheetAt(i)));
        }

        public IEnumerator GetEnumerator() { return sheets.GetEnumerator(); }
    }

    public class Worksheet
    {
        internal Worksheet(ISheet sheet)
        {
            Name = sheet.SheetName;
            Cells = new Cells(sheet);
        }

        public string Name { get; private set; }

        public Cells Cells { get; private set; }
    }
}
