/*
 * Loads the rows of the processes table into a tree, translates its context-menu items and
 * publishes the selected node as a process object. The constructor hooks AfterSelect. The host
 * then calls Load, which fills the base tree's inputs from the shared connection in
 * bradavel.data._Variables and the static database, schema and table settings, then runs base.Load
 * and base.SetLayout before setting the menu texts. Each later selection builds a clsProcess from
 * the node ID and the same shared connection, and stores it in return_clsProcess for the host to
 * read. Because both Load and the selection handler read the global connection, the tree and the
 * processes it returns depend on whatever connection is current at each moment.
 */
#region Using directives

using bradavel.languages.foundation;
using bradavel.processing.data;
using bradavel.processing.data.process;
using bradavel.processing.foundation;
using bradavel.windows.controls.trees;

#endregion

namespace bradavel.processing.windows.controls
{
    /// <summary>
    /// Tree of the rows in the processes table. The selected node is exposed as a clsProcess in
    /// return_clsProcess.
    /// </summary>
    public class ctlTreeViewOnline_Processes : ctlTreeViewOnline
    {
        #region Variables

        /// <summary>
        /// Its only use is the context-menu text lookups at the end of Load.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();

        #endregion

        #region return

        /// <summary>
        /// Null until a node is selected while a connection exists. It keeps the last selected
        /// process when the selection is cleared.
        /// </summary>
        public clsProcess return_clsProcess;

        #endregion

        #region Init

        /// <summary>
        /// Load is not called here, so a host can set input_IsReadOnly and input_Parent first; Load
        /// reads both.
        /// </summary>
        public ctlTreeViewOnline_Processes()
        {
            // Hooked up in the constructor, so any host can read return_clsProcess without
            // subscribing to AfterSelect itself.
            AfterSelect += ctlTreeViewOnline_Processes_AfterSelect;
        }

        #endregion

        #region Events

        /// <summary>
        /// The handler reads SelectedNode and ignores the event arguments. It uses the connection
        /// current at selection time, which need not be the one input_clsData captured during Load.
        /// </summary>
        void ctlTreeViewOnline_Processes_AfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e)
        {
            // With no connection or no selected node the previous return_clsProcess is kept
            // unchanged.
            if (bradavel.data._Variables.current_clsData != null && SelectedNode != null)
            {
                // The node's ID is taken as the process ID. A new clsProcess is built on every
                // selection.
                return_clsProcess = new clsProcess(bradavel.data._Variables.current_clsData, SelectedNode.ID);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Requires bradavel.data._Variables.current_clsData to be set, because GetDatabase is
        /// called on it directly.
        /// </summary>
        public void Load()
        {
            //Input Variables
            input_clsData = bradavel.data._Variables.current_clsData;
            // Names the processes-table attribute handed to the base tree as input_Attribute_Name,
            // next to the table it belongs to.
            input_Attribute_Name = bradavel.processing.data._Variables.static_attribute_Processes_Process;
            // The database, schema and table all come from static processing settings, so every
            // instance of this control shows the same table and only the connection can differ.
            input_Database = bradavel.data._Variables.current_clsData.GetDatabase(bradavel.processing.data._Variables.static_Database);
            input_Schema = bradavel.processing.data._Variables.static_Schema;
            input_Table = bradavel.processing.data._Variables.static_table_Processes;
            // A tree opened read-only keeps its context menu off.
            input_ShowContextMenu = !input_IsReadOnly;
            input_Parent = input_Parent;
            // The tree opens fully expanded, and the root and child nodes get separate icons from
            // the project resources.
            input_IsExpanded = true;
            input_NodeIconBitmap = Resources.Node;
            input_RootNodeIconBitmap = Resources.NodeRoot;
            // Full-row select is on here, the opposite of the grids' input_WithFullRowSelect =
            // false.
            input_WithFullRowSelect = true;

            //Load the data
            base.Load();

            //Set the layout
            base.SetLayout();

            #region SetLanguage

            // Each item's Text is set before its ToolTipText. The tooltip call therefore receives
            // the translated Text rather than the designer text, and it uses the same key.
            return_ToolStripMenuItem_AddRootNode.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_AddRootNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_AddRootNode.Text);
            return_ToolStripMenuItem_AddRootNode.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_AddRootNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_AddRootNode.Text);

            // Tooltips have no lookup key of their own. Each tooltip reuses its item's .Text key,
            // so the label and the tooltip show the same string whether or not a translation is
            // found.
            return_ToolStripMenuItem_AddNode.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_AddNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_AddNode.Text);
            return_ToolStripMenuItem_AddNode.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_AddNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_AddNode.Text);

            // The delete item's text is set even when the tree is read-only. Only
            // input_ShowContextMenu, set before base.Load, decides whether the menu appears.
            return_ToolStripMenuItem_DeleteNode.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_DeleteNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_DeleteNode.Text);
            return_ToolStripMenuItem_DeleteNode.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_DeleteNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_DeleteNode.Text);

            // Copy and paste follow the same Text-then-ToolTipText order. Swapping the two lines
            // would give the tooltip the untranslated designer text as its fallback.
            return_ToolStripMenuItem_CopyNodes.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CopyNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CopyNodes.Text);
            return_ToolStripMenuItem_CopyNodes.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CopyNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CopyNodes.Text);

            return_ToolStripMenuItem_PasteNodes.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_PasteNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_PasteNodes.Text);
            return_ToolStripMenuItem_PasteNodes.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_PasteNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_PasteNodes.Text);

            // Every menu key starts with the class name "ctlTreeViewOnline_Processes.", which
            // keeps these entries apart from other controls' keys in the processing language
            // namespace.
            return_ToolStripMenuItem_ExpandNode.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_ExpandNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_ExpandNode.Text);
            return_ToolStripMenuItem_ExpandNode.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_ExpandNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_ExpandNode.Text);

            return_ToolStripMenuItem_ExpandAllNodes.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_ExpandAllNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_ExpandAllNodes.Text);
            return_ToolStripMenuItem_ExpandAllNodes.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_ExpandAllNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_ExpandAllNodes.Text);

            // The collapse items use the same pattern as the expand items above, and the lookup
            // uses the processing namespace rather than the foundation namespace.
            return_ToolStripMenuItem_CollapseNode.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CollapseNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CollapseNode.Text);
            return_ToolStripMenuItem_CollapseNode.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CollapseNode.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CollapseNode.Text);

            // This is the last menu item Load translates. Any item added to the base menu keeps
            // its designer text unless a matching pair of lines is added here.
            return_ToolStripMenuItem_CollapseAllNodes.Text = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CollapseAllNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CollapseAllNodes.Text);
            return_ToolStripMenuItem_CollapseAllNodes.ToolTipText = private_clsLanguages.GetText("ctlTreeViewOnline_Processes.ToolStripMenuItem_CollapseAllNodes.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, return_ToolStripMenuItem_CollapseAllNodes.Text);

            #endregion
        }

        #endregion
    }
}
