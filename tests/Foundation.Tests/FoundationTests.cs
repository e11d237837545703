using System;
using System.Data;
using System.IO;
using System.Security.Cryptography;
using System.Threading;
using bradavel.foundation.datetime;
using bradavel.foundation.parsing.GenericParsing;
using bradavel.foundation.security;
using bradavel.foundation.settings;
using bradavel.foundation.threading;
using Xunit;

namespace Foundation.Tests
{
    public class FoundationTests
    {
        [Fact]
        public void SettingsAreReadFromTheXmlFileAndSavedUserSettingsAreReadBack()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(file, "<?xml version=\"1.0\" standalone=\"yes\"?><configuration><appSettings key=\"Product\" value=\"briraRo\" /><appSettings key=\"Name\" value=\"Exam\" /></configuration>");
            try
            {
                var settings = new clsSettings();
                Assert.Equal("Exam", settings.GetSetting("string", "Name", false, file, "appSettings").ToString());
                Assert.Equal("", settings.GetSetting("string", "Company", false, file, "appSettings").ToString());
                Assert.Equal("briraRo", new clsSettings(file).GetSetting("string", "Product", false).ToString());
            }
            finally { File.Delete(file); }

            string regKey = "bradavel.foundation.tests\\" + Guid.NewGuid().ToString("N");
            var saved = new clsSettings();
            Assert.Equal("", saved.GetSetting("string", "Login.Server", regKey).ToString());
            saved.SetSetting("string", "Login.Server", "db1", regKey);
            Assert.Equal("db1", new clsSettings().GetSetting("string", "Login.Server", regKey).ToString());
            bradavel.foundation._Variables.static_RegKeySettingsLists = regKey + "\\lists";
            saved.SetSettingList("Login.ServerList", "db1");
            saved.SetSettingList("Login.ServerList", "db2");
            saved.SetSettingList("Login.ServerList", "db1");
            Assert.Equal(new[] { "db1", "db2" }, saved.GetSettingList("Login.ServerList"));
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\bradavel.foundation.tests");
        }

        [Fact]
        public void EncryptedTextDecryptsWithThePasswordAndFailsWithAnother()
        {
            var security = new clsSecurity();
            string encrypted = security.EncryptString("Prüfung!", "secret");
            Assert.Equal(encrypted, security.EncryptString("Prüfung!", "secret"));
            Assert.Equal("Prüfung!", security.DecryptString(encrypted, "secret"));
            Assert.ThrowsAny<CryptographicException>(() => security.DecryptString(encrypted, "wrong"));
        }

        [Fact]
        public void ThreadRunsEveryIntervalUntilStopped()
        {
            int runs = 0;
            var thread = new clsThreading { input_WithInterval = true, input_Interval = 50, input_ThreadName = "test" };
            thread.StartThread(() => Interlocked.Increment(ref runs));
            Thread.Sleep(400);
            thread.input_StopThread = true;
            Thread.Sleep(150);
            int stopped = runs;
            Assert.InRange(stopped, 3, 10);
            Thread.Sleep(200);
            Assert.Equal(stopped, runs);
        }

        [Fact]
        public void DatesAreFormattedAndParsed()
        {
            var dt = new clsDateTime();
            var date = new DateTime(2024, 1, 31, 13, 5, 9, 120);
            Assert.Equal("20240201", dt.GetDateFormated("DatPer", date, 1));
            Assert.Equal(new DateTime(2024, 1, 31), dt.GetDateTimeFromDateFormated("YYYYMMDD", "20240131"));
            Assert.Equal("2024-01-31T13:05:09.120", dt.GetSQLDateTime(date));
        }

        [Fact]
        public void DelimitedFileWithHeaderAndQuotedFieldBecomesATable()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "ID;Text\r\n1;\"a;b \"\"c\"\"\r\nd\"\r\n2;e\r\n");
            DataTable table;
            using (var parser = new GenericParserAdapter())
            {
                parser.ColumnDelimiter = ';';
                parser.FirstRowHasHeader = true;
                parser.SetDataSource(file);
                table = parser.GetDataTable();
            }
            File.Delete(file);
            Assert.Equal(new[] { "ID", "Text" }, new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName });
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("a;b \"c\"\r\nd", table.Rows[0]["Text"]);
            Assert.Equal("e", table.Rows[1]["Text"]);
        }
    }
}
