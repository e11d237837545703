using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bradavel.data;
using bradavel.foundation.settings;
using bradavel.windows.controls.trees;
using bradavel.windows.controls.trees.foundation;
using bradavel.windows.messaging;
using Xunit;

namespace Windows.Tests
{
    public class ControlTests
    {
        [Fact]
        public void AMaskedInputIsReturnedButNotOfferedAsTheNextDefault()
        {
            const string key = "GetInput.Windows.Tests PIN.DefaultInput";
            clsSettings settings = new clsSettings();
            settings.SetSetting("string", key, "");
            clsMessaging messaging = new clsMessaging { input_PasswordChar = "*" };
            string typed = null;

            GridTests.Answer(() => typed = messaging.GetInput("Windows.Tests PIN", ""), f =>
            {
                f.Controls.Find("ctlTextBox_Input", true).Single().Text = "1234";
                ((IButtonControl)f.Controls.Find("ctlButton_Left", true).Single()).PerformClick();
            });

            Assert.Equal("1234", typed);
            Assert.Equal("", settings.GetSetting("string", key).ToString());
        }

        [Fact]
        public void ANodeDroppedOntoItsOwnChildKeepsItsParent()
        {
            clsData data = ValueListTests.Connect();
            bradavel.data._Variables.current_clsData = data;
            const string where = "FROM [_BRADAVEL].[_processing].[Processes] WHERE [Process] LIKE 'windows-tests%'";
            data.ExecuteQuery("DELETE " + where);
            data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_processing].[Processes] ([Process], [Order]) VALUES ('windows-tests', 1)");
            int id = Convert.ToInt32(data.GetValue("SELECT [ID] " + where, 0, 0));
            data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_processing].[Processes] ([FK_ID], [Process], [Order]) VALUES (" + id + ", 'windows-tests child', 1)");
            try
            {
                using (Form form = new Form { Size = new Size(400, 400) })
                {
                    ctlTreeViewOnline tree = new ctlTreeViewOnline { Dock = DockStyle.Fill };
                    form.Controls.Add(tree);
                    form.Show();
                    tree.input_clsData = data;
                    tree.input_Database = "[_BRADAVEL]";
                    tree.input_Schema = "[_processing]";
                    tree.input_Table = "[Processes]";
                    tree.input_Attribute_Name = "[Process]";
                    tree.input_IsExpanded = true;
                    tree.Load();
                    Application.DoEvents();

                    ctlTreeNode parent = tree.Nodes.Cast<ctlTreeNode>().Single(n => n.ID == id);
                    ctlTreeNode child = (ctlTreeNode)parent.Nodes[0];
                    typeof(ctlTreeViewOnline).GetField("private_SourcePoint", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(tree, At(tree, parent));
                    Point drop = tree.PointToScreen(At(tree, child));
                    DragEventArgs e = new DragEventArgs(new DataObject(parent), 0, drop.X, drop.Y, DragDropEffects.Move, DragDropEffects.Move);

                    // A move question, if one comes, is answered with Yes.
                    Timer timer = new Timer { Interval = 200 };
                    timer.Tick += delegate
                    {
                        Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
                        if (dialog != null) dialog.DialogResult = DialogResult.Yes;
                    };
                    timer.Start();
                    try { typeof(ctlTreeViewOnline).GetMethod("ctlTreeView_DragDrop", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { tree, e }); }
                    finally { timer.Dispose(); }
                }

                Assert.Equal("0", data.GetValue("SELECT ISNULL([FK_ID], 0) " + where + " AND [ID] = " + id, 0, 0).ToString());
            }
            finally
            {
                data.ExecuteQuery("DELETE " + where);
            }
        }

        [Fact]
        public void AddPutsANewOrGivenChildUnderTheNodeAndLeavesTheNodeAsItWas()
        {
            ctlTreeNode parent = new ctlTreeNode("parent", "p1", "", "", "", "", "", "", "", "", 7, 3, 1);
            ctlTreeNode child = parent.Add("child", "c1", "c2", "c3", "c4", "c5", "c6", "c7", "c8", "c9", 8, 7, 2);
            ctlTreeNode text = parent.Add("text", "t1");
            ctlTreeNode given = new ctlTreeNode("given", "g1");
            Assert.Equal(2, parent.Add(given));

            Assert.Equal(new object[] { "parent", "p1", 7, 3, 1 }, new object[] { parent.Text, parent.Key1, parent.ID, parent.FK, parent.Level });
            Assert.Equal(new object[] { "child", "c1", "c9", 8, 7, 2 }, new object[] { child.Text, child.Key1, child.Key9, child.ID, child.FK, child.Level });
            Assert.Equal(new object[] { "text", "t1", "", 0 }, new object[] { text.Text, text.Key1, text.Key2, text.ID });
            Assert.Equal(new[] { child, text, given }, parent.Nodes.Cast<ctlTreeNode>());
        }

        [Fact]
        public void SelectedNodeSelectsTheNodeGivenBelowTheRootLevel()
        {
            using (Form form = new Form())
            {
                ctlTreeView tree = new ctlTreeView();
                ctlTreeViewOnline online = new ctlTreeViewOnline();
                form.Controls.Add(tree);
                form.Controls.Add(online);
                ctlTreeNode[] children = new ctlTreeNode[2];
                for (int i = 0; i < 2; i++)
                {
                    ctlTreeNode first = new ctlTreeNode("first"), second = new ctlTreeNode("second");
                    children[i] = new ctlTreeNode("child");
                    (i == 0 ? tree.Nodes : online.Nodes).Add(first);
                    (i == 0 ? tree.Nodes : online.Nodes).Add(second);
                    second.Nodes.Add(children[i]);
                }

                tree.SelectedNode = children[0];
                online.SelectedNode = children[1];
                Assert.Same(children[0], tree.SelectedNode);
                Assert.Same(children[1], online.SelectedNode);
            }
        }

        /// <summary>A point of the tree's client area that shows the node.</summary>
        private static Point At(ctlTreeViewOnline tree, ctlTreeNode node)
        {
            for (int y = 1; y < tree.Height; y += 2)
                for (int x = 1; x < tree.Width; x += 8)
                    if (tree.GetNodeFromPoint(new Point(x, y)) == node) return new Point(x, y);
            throw new Exception("node not shown: " + node.Text);
        }
    }
}
