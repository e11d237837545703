using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bradavel.data;
using bradavel.processing.windows.controls;
using bradavel.processing.windows.forms;
using bradavel.windows.controls.trees.foundation;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;
using Xunit;
using static Platform.Tests.Platform;

namespace Platform.Tests
{
    /// <summary>The processing plug-in: the process tree and the grids of a process, on [_processing] of the SQL Server stand-in.</summary>
    public class ProcessingTests
    {
        static IEnumerable<ctlTreeNode> All(TreeNodesCollection nodes)
        {
            return nodes.Cast<ctlTreeNode>().SelectMany(n => new[] { n }.Concat(All(n.Nodes)));
        }

        static ctlTreeNode Node(ctlTreeViewOnline_Processes tree, string name)
        {
            return All(tree.Nodes).Single(n => n.Key1 == name);
        }

        static ctlTreeNode Select(ctlTreeViewOnline_Processes tree, string name)
        {
            ctlTreeNode node = Node(tree, name);
            node.Selected = true;
            return node;
        }

        /// <summary>Names the new process in the node properties dialog and saves it.</summary>
        static Action<Form> Process(string name)
        {
            return f =>
            {
                ((DataTable)Find<UltraGrid>(f, "ctlGridAttributesOffline_Node").DataSource).Select("Name = 'Process'").Single()["Value"] = name;
                Click(f, "ctlButton_Left_Click");
            };
        }

        /// <summary>A point of the tree's client area that shows the node.</summary>
        static Point At(ctlTreeViewOnline_Processes tree, ctlTreeNode node)
        {
            for (int y = 1; y < tree.Height; y += 2)
                for (int x = 1; x < tree.Width; x += 8)
                    if (tree.GetNodeFromPoint(new Point(x, y)) == node) return new Point(x, y);
            throw new Exception("node not shown: " + node.Text);
        }

        /// <summary>Drags the node onto another one, as the mouse does, and answers the question.</summary>
        static void Drag(ctlTreeViewOnline_Processes tree, ctlTreeNode node, ctlTreeNode onto)
        {
            typeof(bradavel.windows.controls.trees.ctlTreeViewOnline).GetField("private_SourcePoint", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(tree, At(tree, node));
            Point drop = tree.PointToScreen(At(tree, onto));
            DragEventArgs e = new DragEventArgs(new DataObject(node), 0, drop.X, drop.Y, DragDropEffects.Move, DragDropEffects.Move);
            Answer(() => typeof(bradavel.windows.controls.trees.ctlTreeViewOnline).GetMethod("ctlTreeView_DragDrop", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { tree, e }), Reply(DialogResult.Yes));
        }

        [Fact]
        public void TheProcessPickerOpenedReadOnlyKeepsItsContextMenuEmpty()
        {
            Connect();
            foreach (string tag in new[] { "READONLY", null })
            {
                using (frmProcesses form = new frmProcesses { Tag = tag })
                {
                    form.Show();
                    ctlTreeViewOnline_Processes tree = Find<ctlTreeViewOnline_Processes>(form, "ctlTreeViewOnline_Processes");
                    Assert.Equal(tag == null, tree.return_ContextMenuStrip.Items.Count != 0);
                }
            }
        }

        [Fact]
        public void MaintainProcesses_TheTreeIsEditedAndTheParametersAndListsOfAProcessAreSaved()
        {
            clsData data = Connect();
            string a = "A" + Guid.NewGuid().ToString("N").Substring(0, 8), b = "B" + a, c = "C" + a, d = "D" + a;
            Func<string, string, int> value = (column, name) => Convert.ToInt32(data.GetValue("SELECT [" + column + "] FROM [_BRADAVEL].[_processing].[Processes] WHERE [Process] = '" + name + "'", 0, 0));

            new bradavel.processing.clsStart().Load();
            using (frmProcessing form = Application.OpenForms.OfType<frmProcessing>().Single())
            {
                ctlTreeViewOnline_Processes tree = Find<ctlTreeViewOnline_Processes>(form, "ctlTreeViewOnline_Process");
                Answer(() => tree.return_ToolStripMenuItem_AddRootNode_Click(null, null), Process(a));
                Answer(() => tree.return_ToolStripMenuItem_AddRootNode_Click(null, null), Process(b));
                foreach (string child in new[] { c, d })
                {
                    Select(tree, a);
                    Answer(() => tree.return_ToolStripMenuItem_AddNode_Click(null, null), Process(child));
                }
                Assert.Equal(Node(tree, a).ID, value("FK_ID", d));

                // lock, sort, copy and paste, move
                Select(tree, c);
                tree.return_ToolStripMenuItem_Locked_Click(null, null);
                Assert.Equal(1, value("IsLocked", c));
                Select(tree, d);
                tree.return_ToolStripMenuItem_ResetSort_Click(null, null);
                Assert.Equal(2, value("ORDER", d));
                Select(tree, d);
                tree.return_ToolStripMenuItem_Up_Click(null, null);
                Assert.Equal(1, value("ORDER", d));
                Select(tree, c);
                tree.return_ToolStripMenuItem_CopyNodes_Click(null, null);
                Select(tree, b);
                tree.return_ToolStripMenuItem_PasteNodes_Click(null, null);
                Assert.Equal(Node(tree, b).ID, Convert.ToInt32(data.GetValue("SELECT [FK_ID] FROM [_BRADAVEL].[_processing].[Processes] WHERE [Process] LIKE '" + c + "\\_%' ESCAPE '\\'", 0, 0)));
                Drag(tree, Node(tree, d), Node(tree, b));
                Assert.Equal(Node(tree, b).ID, value("FK_ID", d));

                // the grids of the selected process
                int id = Select(tree, c).ID;
                WaitFor(() => Find<UltraGrid>(form, "ctlGridOnline_Parameters").Visible);
                foreach (string[] cells in new[] { new[] { "Parameters", "Parameter" }, new[] { "Lists", "Key" } })
                {
                    foreach (string key in new[] { "Path", "Temp" })
                    {
                        UltraGridRow entry = Find<UltraGrid>(form, "ctlGridOnline_" + cells[0]).DisplayLayout.Bands[0].AddNew();
                        entry.Cells[cells[1]].Value = key;
                        entry.Cells["Value"].Value = "/tmp";
                        entry.Update();
                        Application.DoEvents();
                    }
                    string where = "FROM [_BRADAVEL].[_processing].[" + cells[0] + "] WHERE [FK_Process] = " + id;
                    Assert.Equal("Path,Temp=/tmp", data.GetValue("SELECT MIN([" + cells[1] + "]) + ',' + MAX([" + cells[1] + "]) + '=' + MAX([Value]) " + where, 0, 0).ToString());
                    data.ExecuteQuery("DELETE " + where);
                }

                foreach (string name in new[] { a, b })
                {
                    Select(tree, name);
                    Answer(() => tree.return_ToolStripMenuItem_DeleteNode_Click(null, null), Reply(DialogResult.Yes));
                }
                Assert.Equal("0", data.GetValue("SELECT COUNT(*) FROM [_BRADAVEL].[_processing].[Processes] WHERE [Process] LIKE '%" + a + "%'", 0, 0).ToString());
            }
        }
    }
}
