using System.Drawing;
using System.IO;
using Xunit;

namespace Framework.Tests
{
    public class FrameworkTests
    {
        static string TempDir()
        {
            string dir = Path.Combine(Path.GetTempPath(), "fwtests", Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void GetTextReadsTheLanguageFileAndFallsBackToDefaultThenToTheOriginalText()
        {
            string dir = TempDir();
            File.WriteAllText(dir + "test.language.xml",
                "<texts><fw.test><CultureInfo>de-DE</CultureInfo><Key>menu.Open</Key><Text>Öffnen</Text></fw.test>" +
                "<fw.test><CultureInfo>default</CultureInfo><Key>menu.Close</Key><Text>Close</Text></fw.test></texts>");
            bradavel.languages.foundation._Variables.static_currentCulture = "de-DE";
            var languages = new bradavel.languages.foundation.clsLanguages();
            languages.LoadLanguageFiles(dir, true);
            bradavel.languages.foundation._Variables.static_currentCulture = "de-DE";

            Assert.Equal("Öffnen", languages.GetText("menu.Open", "fw.test", "Open"));
            Assert.Equal("Close", languages.GetText("menu.Close", "fw.test", "x"));
            Assert.Equal("Save", languages.GetText("menu.Save", "fw.test", "Save"));
            Assert.Equal("", languages.GetText("menu.Save", "fw.test", ""));
        }

        [Fact]
        public void GetLayoutReadsTheLayoutFileAndKeepsTheCallersValueOtherwise()
        {
            string dir = TempDir();
            bradavel.foundation._Variables.static_ExecutablePath = dir;
            File.WriteAllText(dir + "fw.layout.layout.xml",
                "<layout><fw.layout><Property>frm.BackColor</Property><Type>Color</Type><Value>#FF0000</Value></fw.layout>" +
                "<fw.layout><Property>frm.Width</Property><Type>Int</Type><Value>640</Value></fw.layout></layout>");
            var layout = new bradavel.layout.windows.clsLayout();

            Assert.Equal(Color.Red.ToArgb(), ((Color)layout.GetLayout("frm.BackColor", Color.Empty, "fw.layout")).ToArgb());
            Assert.Equal(640, layout.GetLayout("frm.Width", 100, "fw.layout"));
            Assert.Equal(100, layout.GetLayout("frm.Height", 100, "fw.layout"));
            Assert.Equal(100, layout.GetLayout("frm.Width", 100, "fw.nofile"));
        }

        [Fact]
        public void GetImageFindsTheImageForNamePlatformColourAndSize()
        {
            var resources = new bradavel.resources.clsResources();

            Assert.NotNull(resources.GetImage("save", "Win", "Black", "Large"));
            Assert.NotNull(resources.GetImage("alignC", "mobile", "white", "small"));
            Assert.Null(resources.GetImage("save", "win", "black", "huge"));
        }
    }
}
