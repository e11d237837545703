using System;
using System.IO;
using System.Net;
using System.Text;
using bradavel.network.ftp;
using Xunit;

namespace Libraries.Tests
{
    public class FtpTests
    {
        private static readonly string Url = Stubs.Setting("LIBRARIES_TESTS_FTP_URL", "ftp://127.0.0.1/media/");
        private static readonly string User = Stubs.Setting("BRIRARO_FTP_USER", "briraro");
        private static readonly string Password = Stubs.Setting("BRIRARO_FTP_PASSWORD", "briraro");

        [Fact]
        public void WholeStreamIsUploadedAndAWrongLoginIsRefused()
        {
            string name = Guid.NewGuid().ToString("N") + ".txt";
            // Positioned at its end, as clsVideo.GetFileAsMemoryStream leaves it.
            MemoryStream file = new MemoryStream();
            file.Write(Encoding.UTF8.GetBytes("Prüfung"), 0, 8);

            new clsFTP().UploadFile(Url + name, User, Password, file);
            Assert.Equal("Prüfung", File.ReadAllText(Path.Combine(Stubs.Received("www"), "media", name)));

            Assert.Throws<WebException>(() => new clsFTP().UploadFile(Url + "x" + name, User, "wrong", file));
        }
    }
}
