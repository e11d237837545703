using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using bradavel.email.smtp;
using Xunit;

namespace Libraries.Tests
{
    public class SmtpTests
    {
        private readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "libraries-tests-smtp")).FullName;

        private string Send(string subject, int maxAttachmentSize)
        {
            // Outside SQL Server the statement runs on the connection the example hands over.
            bradavel.sql._Variables.static_SQLServerConnectionString = Stubs.SqlServer;
            return new clsSMTP().SendMail("exam@example.com", "teacher@example.com;office@example.com", "", "archive@example.com", subject, "<b>Results</b>",
                "SELECT 7 AS Nr, N'Prüfung' AS Name", folder, "", "", "", "", "", true, true, "127.0.0.1", Stubs.SmtpPort, "", "", true, maxAttachmentSize);
        }

        [Fact]
        public void SqlResultArrivesAsZippedExcelAttachment()
        {
            string subject = "Report " + Guid.NewGuid().ToString("N");
            Assert.Equal("SUCCESS", Send(subject, 0));

            string mail = Stubs.WaitForFiles("smtp", subject, 1).Single();
            Assert.Contains("X-Envelope-To: <archive@example.com>", mail);
            Assert.Contains("X-Envelope-To: <office@example.com>", mail);
            int start = mail.IndexOf("\r\n\r\n", mail.IndexOf(".xls.zip")) + 4;
            byte[] zip = Convert.FromBase64String(mail.Substring(start, mail.IndexOf("--", start) - start));
            using (ZipArchive archive = new ZipArchive(new MemoryStream(zip)))
            {
                string excel = new StreamReader(archive.Entries.Single().Open(), Encoding.UTF8).ReadToEnd();
                Assert.Contains("urn:schemas-microsoft-com:office:spreadsheet", excel);
                Assert.Contains("Prüfung", excel);
            }
        }

        [Fact]
        public void AttachmentOverTheLimitIsLeftOutAndReported()
        {
            string subject = "Report " + Guid.NewGuid().ToString("N");
            Assert.StartsWith("ERROR: Size of attachment ", Send(subject, 10));
            Assert.DoesNotContain(".xls.zip", Stubs.WaitForFiles("smtp", subject, 1).Single());
        }
    }
}
