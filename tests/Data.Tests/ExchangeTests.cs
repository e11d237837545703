using System.Data;
using System.IO;
using bradavel.data.enums;
using bradavel.data.exchange;
using Xunit;

namespace Data.Tests
{
    public class ExchangeTests
    {
        private readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "data-tests-exchange")).FullName;

        [Fact]
        public void UmlautsBecomeCharacterReferencesThatAnXmlParserReadsBack()
        {
            System.Xml.XmlDocument document = new System.Xml.XmlDocument();
            document.LoadXml("<Text>" + new bradavel.data.xml.clsXML().ReplaceNotValidXMLCharacters("Größe Übung") + "</Text>");
            Assert.Equal("Größe Übung", document.DocumentElement.InnerText);
        }

        [Fact]
        public void DelimitedFileIsReadIntoADataSet()
        {
            string file = Path.Combine(folder, "items.csv");
            File.WriteAllText(file, "Name;Value\nfirst;1\nsecond;2\n");

            DataTable table = new clsExchange().FileToDataSet(clsEnums.FileTypes.CSV, file, ";", true).Tables[0];

            Assert.Equal(new[] { "Name", "Value" }, new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName });
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("second", table.Rows[1]["Name"]);
        }

        [Fact]
        public void HtmlTableIsReadFromAUrlAndARowThatDoesNotFitFails()
        {
            System.Net.HttpListener listener = new System.Net.HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:8131/");
            listener.Start();
            System.Threading.Tasks.Task.Run(() =>
            {
                foreach (string page in new[] { "<tr><td>2</td></tr>", "<tr><td>2</td><td>x</td></tr><tr><td>3</td></tr>" })
                {
                    System.Net.HttpListenerContext context = listener.GetContext();
                    byte[] body = System.Text.Encoding.UTF8.GetBytes("<table><tr><th>A</th></tr><tr><td>1</td></tr>" + page + "</table>");
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.Close();
                }
            });
            bradavel.data.html.clsHTML html = new bradavel.data.html.clsHTML();
            DataTable table = html.GetDataSetFromURL("http://127.0.0.1:8131/", "", "", "", "", "", "", "").Tables[0];
            Assert.Equal(new object[] { "1", "2" }, new[] { table.Rows[0]["A"], table.Rows[1]["A"] });
            Assert.ThrowsAny<System.Exception>(() => html.GetDataSetFromURL("http://127.0.0.1:8131/", "", "", "", "", "", "", ""));
            listener.Stop();
        }

        [Fact]
        public void XlsFileIsReadIntoADataSetWithOneTablePerSheet()
        {
            string file = Path.Combine(folder, "items.xls");
            NPOI.HSSF.UserModel.HSSFWorkbook workbook = new NPOI.HSSF.UserModel.HSSFWorkbook();
            NPOI.SS.UserModel.ISheet sheet = workbook.CreateSheet("Items");
            for (int i = 0; i < 3; i++)
            {
                NPOI.SS.UserModel.IRow row = sheet.CreateRow(i);
                row.CreateCell(0).SetCellValue(i == 0 ? "Name" : "item" + i);
                row.CreateCell(1).SetCellValue(i == 0 ? "Value" : (i * 10).ToString());
            }
            using (FileStream stream = File.Create(file)) { workbook.Write(stream); }

            DataTable table = new clsExchange().FileToDataSet(clsEnums.FileTypes.XLS, file, "", true).Tables["Items"];

            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("Name", table.Columns[0].ColumnName);
            Assert.Equal("20", table.Rows[1][1].ToString());
        }
    }
}
