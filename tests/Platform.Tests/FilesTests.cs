using System.IO;
using System.Linq;
using System.Windows.Forms;
using bradavel.foundation.settings;
using Infragistics.Win.UltraWinGrid;
using Xunit;
using static Platform.Tests.Platform;

namespace Platform.Tests
{
    /// <summary>The language and layout plug-ins, which edit the program's XML files.</summary>
    public class FilesTests
    {
        /// <summary>A folder of its own with one file; the plug-in's form opens the file it last had (a setting).</summary>
        static string NewFile(string name, string xml, string form)
        {
            string dir = Path.Combine(Path.GetTempPath(), "Platform.Tests." + form);
            if (Directory.Exists(dir)) Directory.Delete(dir, true);
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, name);
            File.WriteAllText(file, xml);
            new clsSettings().SetSetting("string", form + ".frmStart.ctlTextBox_PathFile.Text", file);
            return file;
        }

        /// <summary>Selects the entry of the list on the left as the search box does.</summary>
        static void Search(Form form, string text)
        {
            Find<Control>(form, "ctlTextBox_SearchKeys").Text = text;
        }

        /// <summary>Edits the cell of the row whose column key has value in the grid below the list.</summary>
        static void Edit(Form form, string grid, string key, string value, string column, string text)
        {
            UltraGridRow row = Find<UltraGrid>(form, grid).Rows.Cast<UltraGridRow>().Single(r => r.Cells[key].Value.ToString() == value);
            row.Cells[column].Value = text;
            row.Update();
        }

        [Fact]
        public void TranslateTexts_KeysAreAddedRenamedDeletedAndTheSavedTextIsShownAfterALanguageSwitch()
        {
            string file = NewFile("platform.language.xml", "<languages>" +
                "<platform CultureInfo=\"default\" Description=\"Default\" Key=\"frmTest.Title\" Text=\"Title\" />" +
                "<platform CultureInfo=\"de-DE\" Description=\"Deutsch\" Key=\"frmTest.Title\" Text=\"Titel\" /></languages>", "bradavel.languages.forms.frmStart");
            using (bradavel.languages.forms.frmStart form = new bradavel.languages.forms.frmStart())
            {
                form.Show();
                Assert.Equal(new[] { "frmTest.Title" }, Find<DataGridView>(form, "ctlDataGridView_Keys").Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value));

                Assert.Contains("MessageBoxForm", Answer(() => Click(form, "ToolStripMenuItem_NewKey_Click"), Input("frmTest.Title"), Reply(DialogResult.OK)));
                Answer(() => Click(form, "ToolStripMenuItem_NewKey_Click"), Input("frmTest.Hello"));
                Answer(() => Click(form, "ToolStripMenuItem_RenameKey_Click"), Input("frmTest.Greeting"));
                Edit(form, "ctlGridDataTable_Texts", "CultureInfo", "de-DE", "Text", "Hallo");
                Edit(form, "ctlGridDataTable_Texts", "CultureInfo", "default", "Text", "Hello");
                Search(form, "frmTest.Title");
                Answer(() => Click(form, "ToolStripMenuItem_DeleteKey_Click"), Reply(DialogResult.Yes));
                Click(form, "ctlButton_Save_Click");
            }

            bradavel.languages.foundation.clsLanguages languages = new bradavel.languages.foundation.clsLanguages();
            foreach (string culture in new[] { "de-DE", "en-US" })
            {
                bradavel.languages.foundation._Variables.static_currentCulture = culture;
                languages.LoadLanguageFiles(Path.GetDirectoryName(file), true);
                Assert.Equal(culture == "de-DE" ? "Hallo" : "Hello", languages.GetText("frmTest.Greeting", "platform", "?"));
                Assert.Equal("?", languages.GetText("frmTest.Title", "platform", "?"));
            }
        }

        [Fact]
        public void EditLayout_PropertiesAreAddedRenamedDeletedAndTheProgramReadsTheSavedValue()
        {
            string file = NewFile("platform.layout.xml", "<layouts>" +
                "<platform Property=\"frmTest.BackColor\" Type=\"Color\" Value=\"#FFFFFF\" /></layouts>", "bradavel.layout.forms.frmStart");
            using (bradavel.layout.forms.frmStart form = new bradavel.layout.forms.frmStart())
            {
                form.Show();
                Assert.Contains("MessageBoxForm", Answer(() => Click(form, "ToolStripMenuItem_NewProperty_Click"), Input("frmTest.BackColor"), Reply(DialogResult.OK)));
                Answer(() => Click(form, "ToolStripMenuItem_NewProperty_Click"), Input("frmTest.Width"));
                Answer(() => Click(form, "ToolStripMenuItem_RenameProperty_Click"), Input("frmTest.Height"));
                Edit(form, "ctlGridDataTable_Values", "Property", "frmTest.Height", "Type", "Int");
                Edit(form, "ctlGridDataTable_Values", "Property", "frmTest.Height", "Value", "480");
                Search(form, "frmTest.BackColor");
                Answer(() => Click(form, "ToolStripMenuItem_DeleteProperty_Click"), Reply(DialogResult.Yes));
                Click(form, "ctlButton_Save_Click");
            }

            // The program reads the layout files beside the exe.
            string exe = bradavel.foundation._Variables.static_ExecutablePath;
            bradavel.foundation._Variables.static_ExecutablePath = Path.GetDirectoryName(file) + Path.DirectorySeparatorChar;
            try
            {
                bradavel.layout.windows.clsLayout layout = new bradavel.layout.windows.clsLayout();
                layout.Reload("platform");
                Assert.Equal(480, layout.GetLayout("frmTest.Height", 0, "platform"));
                Assert.Equal("none", layout.GetLayout("frmTest.BackColor", "none", "platform"));
            }
            finally { bradavel.foundation._Variables.static_ExecutablePath = exe; }
        }
    }
}
