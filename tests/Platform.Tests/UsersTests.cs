using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using bradavel.data;
using bradavel.users.data;
using bradavel.users.forms;
using Infragistics.Win.UltraWinGrid;
using Xunit;
using static Platform.Tests.Platform;

namespace Platform.Tests
{
    /// <summary>The user plug-in as the administrator meets it, on the [_user] tables of the SQL Server stand-in.</summary>
    public class UsersTests
    {
        static string NewName(string kind)
        {
            return kind + Guid.NewGuid().ToString("N").Substring(0, 8);
        }

        /// <summary>Makes the user's row of the users grid the active one, as a click on it does.</summary>
        static void Select(frmStart form, string user)
        {
            UltraGrid grid = Find<UltraGrid>(form, "ctlGridDataSet_Users");
            grid.Rows.Cast<UltraGridRow>().Single(r => r.Cells["User"].Value.ToString() == user).Activate();
        }

        /// <summary>Fills one attribute of the user dialog (frmUser).</summary>
        static void Attribute(Form dialog, string name, string value)
        {
            ((DataTable)Find<UltraGrid>(dialog, "ctlGridAttributesOffline_User").DataSource).Select("Name = '" + name + "'").Single()["Value"] = value;
        }

        /// <summary>Enters new rows (column, value, ...) into an editable grid of a dialog, which saves and reloads after each.</summary>
        static Action<Form> AddRows(string grid, params string[][] rows)
        {
            return f =>
            {
                foreach (string[] cells in rows)
                {
                    UltraGridRow row = Find<UltraGrid>(f, grid).DisplayLayout.Bands[0].AddNew();
                    for (int i = 0; i < cells.Length; i += 2) row.Cells[cells[i]].Value = cells[i + 1];
                    row.Update();
                    Application.DoEvents();
                }
                f.Close();
            };
        }

        /// <summary>Double-clicks an entry of a frmListSelector.</summary>
        static Action<Form> Pick(string text)
        {
            return f =>
            {
                DataGridView list = Find<DataGridView>(f, "dataGridView_List");
                list.ClearSelection();
                list.Rows.Cast<DataGridViewRow>().Single(r => r.Cells[1].Value.ToString() == text).Selected = true;
                Click(f, "dataGridView_List_DoubleClick");
            };
        }

        [Fact]
        public void ManageUserAccounts_AddEditSetPasswordAndDeleteAUserAndRefuseASecondUserOfTheSameName()
        {
            clsData data = Connect();
            string name = NewName("user");
            using (frmStart form = new frmStart())
            {
                form.Show();
                UltraGrid grid = Find<UltraGrid>(form, "ctlGridDataSet_Users");
                Control create = Find<Control>(form, "ctlButton_CreateUser");
                Assert.Contains(grid.Rows.Cast<UltraGridRow>(), r => r.Cells["User"].Value.ToString() == "admin");

                // a second user of a name is refused
                Answer(() => Click(form, "ctlButton_CreateUser_Click", create),
                    f => { Attribute(f, "User", "admin"); Click(f, "ctlButton_Left_Click"); f.Close(); },
                    Reply(DialogResult.OK));
                Assert.Equal("1", data.GetValue("SELECT COUNT(*) FROM [_BRADAVEL].[_user].[Users] WHERE [User] = 'admin'", 0, 0).ToString());
                Answer(() => Click(form, "ctlButton_CreateUser_Click", create), f => { Attribute(f, "User", name); Click(f, "ctlButton_Left_Click"); });

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_EditUser_Click"), f => { Attribute(f, "Description", "Tester"); Click(f, "ctlButton_Left_Click"); });
                Assert.Equal("Tester", data.GetValue("SELECT [Description] FROM [_BRADAVEL].[_user].[Users] WHERE [User] = '" + name + "'", 0, 0).ToString());

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserDetails_Click"), f => f.Close());

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_SetUserPassword_Click"), Input("secret"));
                Assert.Equal(1, new clsUser(ref data, name, "secret", false).return_DataView_Users.Count);

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_DeleteUser_Click"), Reply(DialogResult.Yes));
                Assert.False(new clsUsers(data).Exists(name));
                Assert.DoesNotContain(grid.Rows.Cast<UltraGridRow>(), r => r.Cells["User"].Value.ToString() == name);
            }
        }

        [Fact]
        public void SetPermissionsAndSettings_TheUserGetsThePlugInAndTheSettingEntered()
        {
            clsData data = Connect();
            string name = NewName("user");
            new clsUsers(data).CreateUser(name, false, "pw", false, "", null);
            using (frmStart form = new frmStart())
            {
                form.Show();
                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserPermissions_Click"), AddRows("ctlGridOnline_UserPermissions", new[] { "Type", "PlugIn", "Value", "bradavel.users.dll" }, new[] { "Type", "PlugIn", "Value", "briraRo.exams.dll" }));
                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserSettings_Click"), AddRows("ctlGridOnline_UserSettings", new[] { "Key", "Credits", "Value", "5" }, new[] { "Key", "Level", "Value", "2" }));
                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserAddress_Click"), Input("Hauptstrasse 1"));
            }
            clsUser user = new clsUser(ref data, name);
            Assert.True(user.CheckPermission("PlugIn", "bradavel.users.dll"));
            Assert.True(user.CheckPermission("PlugIn", "briraRo.exams.dll"));
            Assert.False(user.CheckPermission("PlugIn", "bradavel.admin.dll"));
            Assert.Equal("5", user.GetSetting("Credits"));
            Assert.Equal("2", user.GetSetting("Level"));
            Assert.Equal("Hauptstrasse 1", user.GetSetting("Address"));
            new clsUsers(data).DeleteUser(user.UserID);
        }

        [Fact]
        public void MaintainGroups_ANewGroupIsGivenToAUserAndTakenAway()
        {
            clsData data = Connect();
            string name = NewName("user"), group = NewName("group");
            new clsUsers(data).CreateUser(name, false, "pw", false, "", null);
            using (frmStart form = new frmStart())
            {
                form.Show();
                Answer(() => Click(form, "ctlButton_Groups_Click"), AddRows("ctlGridOnline_Groups", new[] { "Group", group }));

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserGroupsAdd_Click"), Pick(group));
                Assert.Equal(new[] { group }, new clsUser(ref data, name).GetUserGroups(false));

                Select(form, name);
                Answer(() => Click(form, "ToolStripMenuItem_UserGroupsRemove_Click"), Pick(group));
                Assert.Empty(new clsUser(ref data, name).GetUserGroups(false));
            }
            new clsUsers(data).DeleteUser(new clsUser(ref data, name).UserID);
            data.ExecuteQuery("DELETE FROM [_BRADAVEL].[_user].[Groups] WHERE [Group] = '" + group + "'");
        }

        [Fact]
        public void LoginHours_AUserWithinTheHoursMayLogInUnderATwelveHourClock()
        {
            clsData data = Connect();
            int id = new clsUsers(data).CreateUser(NewName("user"), false, "pw", false, "", null).UserID;
            data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_user].[Settings] ([FK_User], [Key], [Value]) SELECT " + id + ", 'LoginHours', '00:00-23:59'");
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            try { Assert.True(new clsUser(ref data, id).CheckLoginHoursDays()); }
            finally { Thread.CurrentThread.CurrentCulture = culture; }
            new clsUsers(data).DeleteUser(id);
        }

        [Fact]
        public void SetUserPassword_AUserLoggedInWithAPasswordKeepsTheAccountAfterChangingIt()
        {
            clsData data = Connect();
            string name = NewName("user");
            new clsUsers(data).CreateUser(name, false, "pw", false, "", null);
            clsUser user = new clsUser(ref data, name, "pw");
            int id = user.UserID;
            user.SetUserPassword("secret");
            Assert.Equal(id, user.UserID);
            new clsUsers(data).DeleteUser(id);
        }
    }
}
