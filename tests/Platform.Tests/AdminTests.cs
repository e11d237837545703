using System;
using System.IO;
using System.Windows.Forms;
using bradavel.admin.forms;
using bradavel.foundation.security;
using bradavel.windows.controls.grids;
using Infragistics.Win.UltraWinTabControl;
using Xunit;
using static Platform.Tests.Platform;

namespace Platform.Tests
{
    public class AdminTests
    {
        [Fact]
        public void EncryptAndDecrypt_TheTextComesBackWithTheGlobalPasswordAndAWrongPasswordIsAnError()
        {
            using (frmStart form = new frmStart())
            {
                form.Show();
                Control text = Find<Control>(form, "ctlTextBox_Text"), result = Find<Control>(form, "ctlTextBox_Result");

                text.Text = "Geheimer Text";
                Click(form, "ctlButton_Encrypt_Click");
                string cipher = result.Text;
                Assert.Equal(new clsSecurity().EncryptString("Geheimer Text", bradavel.foundation._Variables.static_GlobalPassword), cipher);

                text.Text = cipher;
                Click(form, "ctlButton_Decrypt_Click");
                Assert.Equal("Geheimer Text", result.Text);

                // Text encrypted with another password: the form shows the error and no result.
                text.Text = new clsSecurity().EncryptString("Geheimer Text", "another password");
                result.Text = "";
                Assert.Equal(new[] { "frmError (The text is not encrypted with this password.)" }, Answer(() => Click(form, "ctlButton_Decrypt_Click"), f => f.Close()));
                Assert.Equal("", result.Text);
            }
        }

        [Fact]
        public void WatchLogFile_EntriesAppearAsTheFileGrowsUntilStopped()
        {
            string file = Path.Combine(Path.GetTempPath(), "Platform.Tests.debug");
            string entry = "{0}\n2026-01-0{0} 10:00:00\nMessage {0}\nDetails {0}\n------------------\n";
            File.WriteAllText(file, "------------------\n" + string.Format(entry, 1));
            using (frmStart form = new frmStart())
            {
                form.Show();
                UltraTabControl tabs = Find<UltraTabControl>(form, "ctlTabControl_Admin");
                tabs.SelectedTab = tabs.Tabs["DebugInfo"];
                ctlGridDataTable grid = Find<ctlGridDataTable>(form, "ctlGridDataTable_DebugInfo");
                Find<Control>(form, "ctlTextBox_DebugInfo_PathFile").Text = file;
                Click(form, "ctlButton_DebugInfo_Start_Click");

                WaitFor(() => grid.Visible && grid.Rows.Count == 1);
                Assert.Equal("Message 1", grid.Rows[0].Cells["Message"].Value);

                File.AppendAllText(file, string.Format(entry, 2));
                WaitFor(() => grid.Rows.Count == 2);

                Click(form, "ctlButton_DebugInfo_Stop_Click");
                Assert.False(Find<Control>(form, "ctlButton_DebugInfo_Stop").Enabled);
                System.Threading.Thread.Sleep(2500);
                File.AppendAllText(file, string.Format(entry, 3));
                System.Threading.Thread.Sleep(2500);
                Application.DoEvents();
                Assert.Equal(2, grid.Rows.Count);
            }
            File.Delete(file);
        }
    }
}
