/*
 * Shows a self-referencing table (ID, an FK_ID that is null for roots, name, description, lock and
 * enable flags, order) as a tree. Load runs the one-time Initialize. LoadTree then queries the
 * roots, and LoadTreeChild fetches children, either recursively or from BeforeExpand under
 * load-on-demand. Context menu handlers edit the table through input_clsData with SQL built from
 * strings: add, delete, paste, move, reorder, toggle flags, and export or import XML. Several of
 * them finish by reloading through the Refresh handler, and each skips its own work when its
 * _OverrideMethod flag is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using bradavel.data;
using bradavel.foundation.collections;
using bradavel.windows.collections;
using bradavel.windows.messaging;
using bradavel.windows.controls.grids.collections;
using bradavel.windows.controls.trees;
using bradavel.windows.controls.trees.collections;
using bradavel.windows.controls.trees.convert;
using bradavel.windows.controls.trees.events;
using bradavel.windows.controls.trees.forms;
using bradavel.windows.controls.trees.foundation;
using bradavel.foundation;

namespace bradavel.windows.controls.trees
{
    /// <summary>
    /// Control : TreeView extension
    /// </summary>
    public class ctlTreeViewOnline : ctlTreeView
    {
        #region Constants 

        /// <summary>
        /// Constants for ControlKeys
        /// </summary>
        private const int KEYSTATE_CONTROL = 8;

        #endregion

        #region Public Events

        /// <summary>
        /// Event handler : AfterNodesDeleted
        /// </summary>
        public new event AfterNodesDeleted_EventHandler AfterNodesDeleted;	

        #endregion
        
        #region Input

        /// <summary>
        /// Set / Get the data access object for the Control
        /// </summary>
        public bradavel.data.clsData input_clsData;

        /// <summary>
        /// Set / Get the IsReadOnly property of the Control
        /// </summary>
        public bool input_IsReadOnly = false;

        /// <summary>
        /// Set / Get the IsExpanded property of the Control
        /// </summary>
        public bool input_IsExpanded = false;

        /// <summary>
        /// Set / Get the DisplayWithID property of the Control
        /// </summary>
        public bool input_DisplayWithID = true;

        /// <summary>
        /// Set / Get the Database name for the Control
        /// </summary>
        public string input_Database = "";

        /// <summary>
        /// Set / Get the Database schema for the Control
        /// </summary>
        public string input_Schema = "";

        /// <summary>
        /// Set / Get the Database table name for the Control
        /// </summary>
        public string input_Table = "";

        /// <summary>
        /// Filepath to create XML input/output.
        /// </summary>
        public string input_XMLPath = "";

        /// <summary>
        /// Input-/Outputfile name to read/store data in a XML-Table.
        /// </summary>
        public string input_XMLFile = "";
        
        /// <summary>
        /// Set / Get the WithXMLSIKO property of the Control
        /// </summary>
        public bool input_WithXMLSIKO = true;

        /// <summary>
        /// Set / Get the SELECT string part value for the Control
        /// </summary>
        public string input_SELECT = "";

        /// <summary>
        /// Set / Get the WHERE string part value for the Control
        /// </summary>
        public string input_WHERE = "";

        /// <summary>
        /// Set / Get the StartID integer value for the Control
        /// </summary>
        public int input_StartID = 0;

        /// <summary>
        /// Set / Get the GROUPBY string part value for the Control
        /// </summary>
        public string input_GROUPBY = "";

        /// <summary>
        /// Set / Get the ORDERBY string part value for the Control
        /// </summary>
        public string input_ORDERBY = "";

        /// <summary>
        /// Set / Get the AutoSelect boolean value for the Control
        /// </summary>
        public bool input_AutoSelect = false;

        /// <summary>
        /// Set / Get the AutoToolTip boolean value for the Control
        /// </summary>
        public bool input_AutoToolTip = true;

        /// <summary>
        /// Set / Get the IsHotTracking boolean value for the Control
        /// </summary>
        public DefaultableBoolean input_IsHotTracking = DefaultableBoolean.True;

        /// <summary>
        /// Set / Get the AllowDragDrop boolean value for the Control
        /// </summary>
        public bool input_AllowDragDrop = true;

        /// <summary>
        /// Set / Get the Attribute_ID string value for the Control
        /// </summary>
        public string input_Attribute_ID = "ID";

        /// <summary>
        /// Set / Get the Attribute_FK_ID string value for the Control
        /// </summary>
        public string input_Attribute_FK_ID = "FK_ID";

        /// <summary>
        /// Set / Get the Attribute_Name string value for the Control
        /// </summary>
        public string input_Attribute_Name = "Name";

        /// <summary>
        /// Set / Get the Attribute_Description string value for the Control
        /// </summary>
        public string input_Attribute_Description = "Description";

        /// <summary>
        /// Set / Get the Attribute_IsLocked string value for the Control
        /// </summary>
        public string input_Attribute_IsLocked = "IsLocked";

        /// <summary>
        /// Set / Get the Attribute_IsEnabled string value for the Control
        /// </summary>
        public string input_Attribute_IsEnabled = "IsEnabled";

        /// <summary>
        /// Set / Get the Attribute_Order string value for the Control
        /// </summary>
        public string input_Attribute_Order = "Order";

        /// <summary>
        /// Set / Get the AttributeCollection for the Control
        /// Use only to provide more, as the default attributes.
        /// If AttributeCollection.Count = 0 then the default attributes
        /// will be taken.
        /// Default : AttributeCollection.Count = 0
        /// </summary>
        public bradavel.foundation.collections.AttributeCollection input_AttributeCollection = new bradavel.foundation.collections.AttributeCollection();

        /// <summary>
        /// Set / Get the ShowLevel boolean value for the Control
        /// </summary>
        public bool input_ShowLevel = false;

        /// <summary>
        /// Set / Get the ShowContextMenu boolean value for the Control
        /// </summary>
        public bool input_ShowContextMenu = false;

        /// <summary>
        /// Set / Get the StandardExpansionIndicator boolean value for the Control
        /// If false then the default white ExpandIndicator will be set
        /// </summary>
        public bool input_StandardExpansionIndicator = false;

        /// <summary>
        /// Set / Get the RootNodeIconBitmap Bitmap value for the Control
        /// </summary>
        public Bitmap input_RootNodeIconBitmap = null;

        /// <summary>
        /// Set / Get the NodeIconBitmap Bitmap value for the Control
        /// </summary>
        public Bitmap input_NodeIconBitmap = null;

        /// <summary>
        /// Set / Get the NodeIconBitmap_PostiveID Bitmap value for the Control
        /// </summary>
        public Bitmap input_NodeIconBitmap_PositiveID = null;

        /// <summary>
        /// Set / Get the NodeIconBitmap_NegativeID Bitmap value for the Control
        /// </summary>
        public Bitmap input_NodeIconBitmap_NegativeID = null;

        /// <summary>
        /// Set / Get the LoadOnDemand boolean value for the Control
        /// Load all Tree-Nodes at startup or when needed ?
        /// </summary>
        public bool input_LoadOnDemand = false;

        /// <summary>
        /// Set / Get the IsLoading boolean value for the Control
        /// Is in loading process ?
        /// </summary>
        public bool input_IsLoading = false;

        /// <summary>
        /// Set / Get the DoubleClickToProperties boolean value for the Control
        /// </summary>
        public bool input_DoubleClickToProperties = true;

        /// <summary>
        /// Set / Get the WithFullRowSelect boolean value for the Control
        /// </summary>
        public bool input_WithFullRowSelect = false;

        /// <summary>
        /// Set / Get the IconBitmapCollection for the Control
        /// </summary>
        public BitmapCollection input_IconBitmapCollection = new BitmapCollection();

        #endregion

        #region Output

        /// <summary>
        /// Set / Get the DataTable for the Control
        /// </summary>
        public DataTable return_DataTable = new DataTable();

        #endregion

        #region Local

        /// <summary>
        /// Set / Get the Private_AutoSelectOverride boolean value
        /// </summary>
        private bool private_AutoSelectOverride = true;

        /// <summary>
        /// Set / Get the Private_AutoToolTipOverride boolean value
        /// </summary>
        private bool private_AutoToolTipOverride = true;

        /// <summary>
        /// Set / Get the Private_NodePrevious CtlTreeNode Object
        /// </summary>
        private ctlTreeNode private_ctlTreeNodePreviousSelected;
        /// <summary>
        /// Set / Get the Private_SourceNode CtlTreeNode Object
        /// </summary>
        private ctlTreeNode private_SourceNode;
        /// <summary>
        /// Set / Get the Private_DestinationNode CtlTreeNode Object
        /// </summary>
        private ctlTreeNode private_DestinationNode;

        /// <summary>
        /// Set / Get the Private_CopyPasteNodes CtlTreeNode Object
        /// </summary>
        private ctlTreeNode private_CopyPasteNodes = new ctlTreeNode();

        /// <summary>
        /// Set / Get the Private_HasCopiedNodes boolean value
        /// </summary>
        private bool private_HasCopiedNodes = false;

        /// <summary>
        /// Set / Get the Private_DeletedNodesCollection
        /// </summary>
        private DeletedNodesCollection private_DeletedNodesCollection = new DeletedNodesCollection();

        // Local Object : Language
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        // Local Object : Settings
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        // Local Object : Layout
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        // Local Object : Convert
        private bradavel.windows.convert.clsConvert private_clsConvert = new bradavel.windows.convert.clsConvert();
        // Local Object : Resources
        private bradavel.resources.clsResources private_clsResources = new bradavel.resources.clsResources();

        /// <summary>
        /// Set / Get the Private_IsInitialized boolean value for the Control
        /// </summary>
        private bool private_IsInitialized = false;

        #endregion

        #region Mouse

        /// <summary>
        /// Set on every left-button press in MouseDown. MouseMove centres the drag-start rectangle
        /// on it, and DragDrop looks up the source node under it, so the dragged node is the one
        /// under the original press point. It stays Point.Empty until the first left press.
        /// </summary>
        private System.Drawing.Point private_SourcePoint = System.Drawing.Point.Empty;
        private System.Drawing.Point private_DestinationPoint = System.Drawing.Point.Empty;

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public ctlTreeViewOnline()
        {
            // Only the menu items, tooltip and event wiring are built here. Queries, default SQL
            // parts and menu visibility wait for the first Load, so a caller can set the input_
            // fields after construction and before Load.
            InitializeComponent();
        }

        #endregion Constructors

        #endregion

        #region ContextMenu

        /// <summary>
        /// Contextmenu for standard treeview
        /// </summary>
        public ContextMenuStrip return_ContextMenuStrip;
        /// <summary>
        /// Tooltip for ctlTreeView 
        /// </summary>
        private System.Windows.Forms.ToolTip private_ToolTip_ctlTreeView;

        /// <summary>
        /// Container for the components.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Set / Get the ShowContextMenu boolean value for the Control
        /// </summary>
        public bool input_ContextMenu_AddRootNode = true;
        /// <summary>
        /// When true, the AddRootNode click handler returns without doing anything. Another handler
        /// or a derived override can then take over while the menu item stays wired.
        /// </summary>
        public bool input_ContextMenu_AddRootNode_OverrideMethod = false;
        /// <summary>
        /// Created and wired in InitializeComponent. It is public so a caller can change its text,
        /// image or visibility after Load.
        /// </summary>
        public ToolStripMenuItem return_ToolStripMenuItem_AddRootNode;

        /// <summary>
        /// When false, Initialize hides this item. When true, MouseDown enables it only while
        /// exactly one node is selected, because AddNode reads the selected node's ID as the new
        /// row's parent.
        /// </summary>
        public bool input_ContextMenu_AddNode = true;
        public bool input_ContextMenu_AddNode_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_AddNode;

        /// <summary>
        /// When true, MouseDown enables the item only with exactly one selection. The click handler
        /// itself accepts any non-empty selection and acts on the first selected node.
        /// </summary>
        public bool input_ContextMenu_DeleteNode = true;
        public bool input_ContextMenu_DeleteNode_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_DeleteNode;
        public ToolStripSeparator return_ToolStripSeparator1;

        /// <summary>
        /// Copy is enabled by MouseDown only with exactly one selection. The copy clones the whole
        /// subtree under that node.
        /// </summary>
        public bool input_ContextMenu_CopyNodes = true;
        public bool input_ContextMenu_CopyNodes_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_CopyNodes;

        /// <summary>
        /// Paste needs this flag, exactly one selected node and a previous copy. MouseDown checks
        /// all three before enabling the item.
        /// </summary>
        public bool input_ContextMenu_PasteNodes = true;
        public bool input_ContextMenu_PasteNodes_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_PasteNodes;
        public ToolStripSeparator return_ToolStripSeparator2;

        /// <summary>
        /// Search is enabled by MouseDown when one node is selected. The other selection branch
        /// leaves its enabled state as it was.
        /// </summary>
        public bool input_ContextMenu_Search = true;
        public bool input_ContextMenu_Search_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Search;
        public ToolStripSeparator return_ToolStripSeparator3;

        /// <summary>
        /// Refresh is enabled in both MouseDown branches, with or without a selection. Its handler
        /// is also called internally after moves, sorts and imports, so setting the matching
        /// override flag stops those reloads too.
        /// </summary>
        public bool input_ContextMenu_Refresh = true;
        public bool input_ContextMenu_Refresh_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Refresh;

        /// <summary>
        /// Controls the AutoSelect menu item. MouseDown uses this flag, not input_AutoSelect, to
        /// decide whether to re-read the stored AutoSelect setting.
        /// </summary>
        public bool input_ContextMenu_AutoSelect = true;
        public bool input_ContextMenu_AutoSelect_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_AutoSelect;

        /// <summary>
        /// When false, MouseDown turns input_AutoToolTip off on every press, and the AutoToolTip
        /// click handler does nothing.
        /// </summary>
        public bool input_ContextMenu_AutoToolTip = true;
        public bool input_ContextMenu_AutoToolTip_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_AutoToolTip;

        /// <summary>
        /// When true, MouseDown shows the Locked item only for a single selection and labels it
        /// Lock or Unlock from the node's Key3. Otherwise the item is hidden.
        /// </summary>
        public bool input_ContextMenu_Locked = true;
        public bool input_ContextMenu_Locked_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Locked;

        /// <summary>
        /// When true, MouseDown shows the Enabled item only for a single selection and labels it
        /// Enable or Disable from Key4.
        /// </summary>
        public bool input_ContextMenu_Enabled = true;
        public bool input_ContextMenu_Enabled_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Enabled;
        public ToolStripSeparator return_ToolStripSeparator4;

        /// <summary>
        /// Properties is enabled only with exactly one selection, since the properties form is
        /// opened for SelectedNode.ID.
        /// </summary>
        public bool input_ContextMenu_Properties = true;
        public bool input_ContextMenu_Properties_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Properties;
        public ToolStripSeparator return_ToolStripSeparator5;

        /// <summary>
        /// Load from File stays enabled with or without a selection, because it replaces the whole
        /// table rather than acting on a node.
        /// </summary>
        public bool input_ContextMenu_LoadFromFile = true;
        public bool input_ContextMenu_LoadFromFile_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_LoadFromFile;

        /// <summary>
        /// Save As File is enabled only with exactly one selection, although the export writes
        /// every row of the table.
        /// </summary>
        public bool input_ContextMenu_SaveAsFile = true;
        public bool input_ContextMenu_SaveAsFile_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_SaveAsFile;
        public ToolStripSeparator return_ToolStripSeparator6;

        /// <summary>
        /// Expand and collapse items are not touched by MouseDown. Their handlers check the
        /// selection themselves.
        /// </summary>
        public bool input_ContextMenu_ExpandNode = true;
        public bool input_ContextMenu_ExpandNode_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_ExpandNode;

        public bool input_ContextMenu_ExpandAllNodes = true;
        public bool input_ContextMenu_ExpandAllNodes_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_ExpandAllNodes;

        public bool input_ContextMenu_CollapseNode = true;
        public bool input_ContextMenu_CollapseNode_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_CollapseNode;

        public bool input_ContextMenu_CollapseAllNodes = true;
        public bool input_ContextMenu_CollapseAllNodes_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_CollapseAllNodes;
        public ToolStripSeparator return_ToolStripSeparator7;

        /// <summary>
        /// The style combo box is hidden when this is false. Its handler maps the four item strings
        /// to ViewStyle values.
        /// </summary>
        public bool input_ContextMenu_ChangeStyle = true;
        public bool input_ContextMenu_ChangeStyle_OverrideMethod = false;
        public ToolStripComboBox return_ToolStripComboBox_ChangeStyle;

        /// <summary>
        /// Print Selected converts only a single selected node, and the handler checks for exactly
        /// one selection.
        /// </summary>
        public bool input_ContextMenu_PrintSelected = true;
        public bool input_ContextMenu_PrintSelected_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_PrintSelected;

        public bool input_ContextMenu_PrintAll = true;
        public bool input_ContextMenu_PrintAll_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_PrintAll;
        public ToolStripSeparator return_ToolStripSeparator8;

        /// <summary>
        /// Up, Down and Reset Sort are hidden by MouseDown when their flag is false, rather than
        /// only disabled. With the flag true they are enabled only for a single selection.
        /// </summary>
        public bool input_ContextMenu_Up = true;
        public bool input_ContextMenu_Up_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Up;

        public bool input_ContextMenu_Down = true;
        public bool input_ContextMenu_Down_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_Down;

        /// <summary>
        /// Reset Sort renumbers the selected node's siblings alphabetically. SortUp and SortDown
        /// also call it when the sibling set has no Order values above 0.
        /// </summary>
        public bool input_ContextMenu_ResetSort = true;
        public bool input_ContextMenu_ResetSort_OverrideMethod = false;
        public ToolStripMenuItem return_ToolStripMenuItem_ResetSort;
        #endregion

        #region InitializeComponent

        /// <summary>
        /// Initialize the visible components
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();

            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance { BackColor = System.Drawing.Color.WhiteSmoke };

            private_ToolTip_ctlTreeView = new System.Windows.Forms.ToolTip(components);

            return_ContextMenuStrip = new ContextMenuStrip(components);
            return_ToolStripMenuItem_AddRootNode = new ToolStripMenuItem();
            return_ToolStripMenuItem_AddNode = new ToolStripMenuItem();
            return_ToolStripMenuItem_DeleteNode = new ToolStripMenuItem();
            return_ToolStripSeparator1 = new ToolStripSeparator();
            return_ToolStripMenuItem_CopyNodes = new ToolStripMenuItem();
            return_ToolStripMenuItem_PasteNodes = new ToolStripMenuItem();
            return_ToolStripSeparator2 = new ToolStripSeparator();
            return_ToolStripMenuItem_Search = new ToolStripMenuItem();
            return_ToolStripSeparator3 = new ToolStripSeparator();
            return_ToolStripMenuItem_Refresh = new ToolStripMenuItem();
            return_ToolStripMenuItem_AutoSelect = new ToolStripMenuItem();
            return_ToolStripMenuItem_AutoToolTip = new ToolStripMenuItem();
            return_ToolStripMenuItem_Locked = new ToolStripMenuItem();
            return_ToolStripMenuItem_Enabled = new ToolStripMenuItem();
            return_ToolStripSeparator4 = new ToolStripSeparator();
            return_ToolStripMenuItem_Properties = new ToolStripMenuItem();
            return_ToolStripSeparator5 = new ToolStripSeparator();
            return_ToolStripMenuItem_LoadFromFile = new ToolStripMenuItem();
            return_ToolStripMenuItem_SaveAsFile = new ToolStripMenuItem();
            return_ToolStripSeparator6 = new ToolStripSeparator();
            return_ToolStripMenuItem_ExpandNode = new ToolStripMenuItem();
            return_ToolStripMenuItem_ExpandAllNodes = new ToolStripMenuItem();
            return_ToolStripMenuItem_CollapseNode = new ToolStripMenuItem();
            return_ToolStripMenuItem_CollapseAllNodes = new ToolStripMenuItem();
            return_ToolStripSeparator7 = new ToolStripSeparator();
            return_ToolStripMenuItem_PrintSelected = new ToolStripMenuItem();
            return_ToolStripMenuItem_PrintAll = new ToolStripMenuItem();
            return_ToolStripSeparator8 = new ToolStripSeparator();
            return_ToolStripComboBox_ChangeStyle = new ToolStripComboBox();
            return_ToolStripMenuItem_Up = new ToolStripMenuItem();
            return_ToolStripMenuItem_Down = new ToolStripMenuItem();
            return_ToolStripMenuItem_ResetSort = new ToolStripMenuItem();

            return_ContextMenuStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            SuspendLayout();

            // 
            // return_ContextMenuStrip
            // 
            return_ContextMenuStrip.Items.AddRange(new ToolStripItem[] {
                                                    return_ToolStripMenuItem_AddRootNode,
                                                    return_ToolStripMenuItem_AddNode,
                                                    return_ToolStripMenuItem_DeleteNode,
                                                    return_ToolStripSeparator1,
                                                    return_ToolStripMenuItem_CopyNodes,
                                                    return_ToolStripMenuItem_PasteNodes,
                                                    return_ToolStripSeparator2,
                                                    return_ToolStripMenuItem_Search,
                                                    return_ToolStripSeparator3,
                                                    return_ToolStripMenuItem_Refresh,
                                                    return_ToolStripMenuItem_AutoSelect,
                                                    return_ToolStripMenuItem_AutoToolTip,
                                                    return_ToolStripMenuItem_Locked,
                                                    return_ToolStripMenuItem_Enabled,
                                                    return_ToolStripSeparator4,
                                                    return_ToolStripMenuItem_Properties,
                                                    return_ToolStripSeparator5,
                                                    return_ToolStripMenuItem_LoadFromFile,
                                                    return_ToolStripMenuItem_SaveAsFile,
                                                    return_ToolStripSeparator6,
                                                    return_ToolStripMenuItem_ExpandNode,
                                                    return_ToolStripMenuItem_ExpandAllNodes,
                                                    return_ToolStripMenuItem_CollapseNode,
                                                    return_ToolStripMenuItem_CollapseAllNodes,
                                                    return_ToolStripSeparator7,
                                                    return_ToolStripMenuItem_PrintSelected,
                                                    return_ToolStripMenuItem_PrintAll,
                                                    return_ToolStripSeparator8,
                                                    return_ToolStripComboBox_ChangeStyle,
                                                    return_ToolStripMenuItem_Up,
                                                    return_ToolStripMenuItem_Down,
                                                    return_ToolStripMenuItem_ResetSort
                                                   });
            return_ContextMenuStrip.Name = "return_ContextMenuStrip";
            return_ContextMenuStrip.Size = new System.Drawing.Size(254, 589);
            // 
            // return_ToolStripMenuItem_AddRootNode
            // 
            return_ToolStripMenuItem_AddRootNode.Name = "return_ToolStripMenuItem_AddRootNode";
            return_ToolStripMenuItem_AddRootNode.ShortcutKeys = ((Keys)((Keys.Control | Keys.R)));
            return_ToolStripMenuItem_AddRootNode.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_AddRootNode.Text = "Add Root Node";
            return_ToolStripMenuItem_AddRootNode.Click += new System.EventHandler(return_ToolStripMenuItem_AddRootNode_Click);
            // 
            // return_ToolStripMenuItem_AddNode
            // 
            return_ToolStripMenuItem_AddNode.Name = "return_ToolStripMenuItem_AddNode";
            return_ToolStripMenuItem_AddNode.ShortcutKeys = ((Keys)((Keys.Control | Keys.N)));
            return_ToolStripMenuItem_AddNode.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_AddNode.Text = "Add Node";
            return_ToolStripMenuItem_AddNode.Click += new System.EventHandler(return_ToolStripMenuItem_AddNode_Click);
            // 
            // return_ToolStripMenuItem_DeleteNode
            // 
            return_ToolStripMenuItem_DeleteNode.Name = "return_ToolStripMenuItem_DeleteNode";
            return_ToolStripMenuItem_DeleteNode.ShortcutKeys = ((Keys)((Keys.Control | Keys.D)));
            return_ToolStripMenuItem_DeleteNode.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_DeleteNode.Text = "Delete Node";
            return_ToolStripMenuItem_DeleteNode.Click += new System.EventHandler(return_ToolStripMenuItem_DeleteNode_Click);
            // 
            // return_ToolStripSeparator1
            // 
            return_ToolStripSeparator1.Name = "return_ToolStripSeparator1";
            return_ToolStripSeparator1.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_CopyNodes
            // 
            return_ToolStripMenuItem_CopyNodes.Name = "return_ToolStripMenuItem_CopyNodes";
            return_ToolStripMenuItem_CopyNodes.ShortcutKeys = ((Keys)((Keys.Control | Keys.C)));
            return_ToolStripMenuItem_CopyNodes.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_CopyNodes.Text = "Copy Node(s)";
            return_ToolStripMenuItem_CopyNodes.Click += new System.EventHandler(return_ToolStripMenuItem_CopyNodes_Click);
            // 
            // return_ToolStripMenuItem_PasteNodes
            // 
            return_ToolStripMenuItem_PasteNodes.Name = "return_ToolStripMenuItem_PasteNodes";
            return_ToolStripMenuItem_PasteNodes.ShortcutKeys = ((Keys)((Keys.Control | Keys.V)));
            return_ToolStripMenuItem_PasteNodes.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_PasteNodes.Text = "Paste Node(s)";
            return_ToolStripMenuItem_PasteNodes.Click += new System.EventHandler(return_ToolStripMenuItem_PasteNodes_Click);
            // 
            // return_ToolStripSeparator2
            // 
            return_ToolStripSeparator2.Name = "return_ToolStripSeparator2";
            return_ToolStripSeparator2.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_Search
            // 
            return_ToolStripMenuItem_Search.Name = "return_ToolStripMenuItem_Search";
            return_ToolStripMenuItem_Search.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Search.Text = "Search";
            return_ToolStripMenuItem_Search.Click += new System.EventHandler(return_ToolStripMenuItem_Search_Click);
            // 
            // return_ToolStripSeparator3
            // 
            return_ToolStripSeparator3.Name = "return_ToolStripSeparator3";
            return_ToolStripSeparator3.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_Refresh
            // 
            return_ToolStripMenuItem_Refresh.Name = "return_ToolStripMenuItem_Refresh";
            return_ToolStripMenuItem_Refresh.ShortcutKeys = ((Keys)(((Keys.Control | Keys.Shift)
            | Keys.R)));
            return_ToolStripMenuItem_Refresh.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Refresh.Text = "Refresh";
            return_ToolStripMenuItem_Refresh.Click += new System.EventHandler(return_ToolStripMenuItem_Refresh_Click);
            // 
            // return_ToolStripMenuItem_AutoSelect
            // 
            return_ToolStripMenuItem_AutoSelect.Name = "return_ToolStripMenuItem_AutoSelect";
            return_ToolStripMenuItem_AutoSelect.ShortcutKeys = ((Keys)((Keys.Control | Keys.A)));
            return_ToolStripMenuItem_AutoSelect.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_AutoSelect.Text = "AutoSelect";
            return_ToolStripMenuItem_AutoSelect.Click += new System.EventHandler(return_ToolStripMenuItem_AutoSelect_Click);
            // 
            // return_ToolStripMenuItem_AutoToolTip
            // 
            return_ToolStripMenuItem_AutoToolTip.Name = "return_ToolStripMenuItem_AutoToolTip";
            return_ToolStripMenuItem_AutoToolTip.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_AutoToolTip.Text = "AutoToolTip";
            return_ToolStripMenuItem_AutoToolTip.Click += new System.EventHandler(return_ToolStripMenuItem_AutoToolTip_Click);
            // 
            // return_ToolStripMenuItem_Locked
            // 
            return_ToolStripMenuItem_Locked.Name = "return_ToolStripMenuItem_Locked";
            return_ToolStripMenuItem_Locked.ShortcutKeys = ((Keys)((Keys.Control | Keys.L)));
            return_ToolStripMenuItem_Locked.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Locked.Text = "Locked";
            return_ToolStripMenuItem_Locked.Click += new System.EventHandler(return_ToolStripMenuItem_Locked_Click);
            // 
            // return_ToolStripMenuItem_Enabled
            // 
            return_ToolStripMenuItem_Enabled.Name = "return_ToolStripMenuItem_Enabled";
            return_ToolStripMenuItem_Enabled.ShortcutKeys = ((Keys)((Keys.Control | Keys.E)));
            return_ToolStripMenuItem_Enabled.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Enabled.Text = "Enabled";
            return_ToolStripMenuItem_Enabled.Click += new System.EventHandler(return_ToolStripMenuItem_Enabled_Click);
            // 
            // return_ToolStripSeparator4
            // 
            return_ToolStripSeparator4.Name = "return_ToolStripSeparator4";
            return_ToolStripSeparator4.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_Properties
            // 
            return_ToolStripMenuItem_Properties.Name = "return_ToolStripMenuItem_Properties";
            return_ToolStripMenuItem_Properties.ShortcutKeys = ((Keys)((Keys.Control | Keys.P)));
            return_ToolStripMenuItem_Properties.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Properties.Text = "Properties";
            return_ToolStripMenuItem_Properties.Click += new System.EventHandler(return_ToolStripMenuItem_Properties_Click);
            // 
            // return_ToolStripSeparator5
            // 
            return_ToolStripSeparator5.Name = "return_ToolStripSeparator5";
            return_ToolStripSeparator5.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_LoadFromFile
            // 
            return_ToolStripMenuItem_LoadFromFile.Name = "return_ToolStripMenuItem_LoadFromFile";
            return_ToolStripMenuItem_LoadFromFile.ShortcutKeys = ((Keys)((Keys.Control | Keys.O)));
            return_ToolStripMenuItem_LoadFromFile.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_LoadFromFile.Text = "Load from File";
            return_ToolStripMenuItem_LoadFromFile.Click += new System.EventHandler(return_ToolStripMenuItem_LoadFromFile_Click);
            // 
            // return_ToolStripMenuItem_SaveAsFile
            // 
            return_ToolStripMenuItem_SaveAsFile.Name = "return_ToolStripMenuItem_SaveAsFile";
            return_ToolStripMenuItem_SaveAsFile.ShortcutKeys = ((Keys)((Keys.Control | Keys.S)));
            return_ToolStripMenuItem_SaveAsFile.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_SaveAsFile.Text = "Save As File";
            return_ToolStripMenuItem_SaveAsFile.Click += new System.EventHandler(return_ToolStripMenuItem_SaveAsFile_Click);
            // 
            // return_ToolStripSeparator6
            // 
            return_ToolStripSeparator6.Name = "return_ToolStripSeparator6";
            return_ToolStripSeparator6.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_ExpandNode
            // 
            return_ToolStripMenuItem_ExpandNode.Name = "return_ToolStripMenuItem_ExpandNode";
            return_ToolStripMenuItem_ExpandNode.ShortcutKeys = ((Keys)(((Keys.Control | Keys.Shift)
            | Keys.E)));
            return_ToolStripMenuItem_ExpandNode.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_ExpandNode.Text = "Expand selected node";
            return_ToolStripMenuItem_ExpandNode.Click += new System.EventHandler(return_ToolStripMenuItem_ExpandNode_Click);
            // 
            // return_ToolStripMenuItem_ExpandAllNodes
            // 
            return_ToolStripMenuItem_ExpandAllNodes.Name = "return_ToolStripMenuItem_ExpandAllNodes";
            return_ToolStripMenuItem_ExpandAllNodes.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_ExpandAllNodes.Text = "Expand all nodes";
            return_ToolStripMenuItem_ExpandAllNodes.Click += new System.EventHandler(return_ToolStripMenuItem_ExpandAllNodes_Click);
            // 
            // return_ToolStripMenuItem_CollapseNode
            // 
            return_ToolStripMenuItem_CollapseNode.Name = "return_ToolStripMenuItem_CollapseNode";
            return_ToolStripMenuItem_CollapseNode.ShortcutKeys = ((Keys)(((Keys.Control | Keys.Shift)
            | Keys.C)));
            return_ToolStripMenuItem_CollapseNode.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_CollapseNode.Text = "Collapse selected node";
            return_ToolStripMenuItem_CollapseNode.Click += new System.EventHandler(return_ToolStripMenuItem_CollapseNode_Click);
            // 
            // return_ToolStripMenuItem_CollapseAllNodes
            // 
            return_ToolStripMenuItem_CollapseAllNodes.Name = "return_ToolStripMenuItem_CollapseAllNodes";
            return_ToolStripMenuItem_CollapseAllNodes.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_CollapseAllNodes.Text = "Collapse all nodes";
            return_ToolStripMenuItem_CollapseAllNodes.Click += new System.EventHandler(return_ToolStripMenuItem_CollapseAllNodes_Click);
            // 
            // return_ToolStripSeparator7
            // 
            return_ToolStripSeparator7.Name = "return_ToolStripSeparator7";
            return_ToolStripSeparator7.Size = new System.Drawing.Size(250, 6);
            // 
            // return_ToolStripMenuItem_PrintSelected
            // 
            return_ToolStripMenuItem_PrintSelected.Name = "return_ToolStripMenuItem_PrintSelected";
            return_ToolStripMenuItem_PrintSelected.ShortcutKeys = ((Keys)(((Keys.Control | Keys.Shift)
            | Keys.P)));
            return_ToolStripMenuItem_PrintSelected.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_PrintSelected.Text = "Print selected Node";
            return_ToolStripMenuItem_PrintSelected.Click += new System.EventHandler(return_ToolStripMenuItem_PrintSelected_Click);
            // 
            // return_ToolStripMenuItem_PrintAll
            // 
            return_ToolStripMenuItem_PrintAll.Name = "return_ToolStripMenuItem_PrintAll";
            return_ToolStripMenuItem_PrintAll.ShortcutKeys = ((Keys)(((Keys.Control | Keys.Shift)
            | Keys.Alt
            | Keys.P)));
            return_ToolStripMenuItem_PrintAll.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_PrintAll.Text = "Print all Nodes";
            return_ToolStripMenuItem_PrintAll.Click += new System.EventHandler(return_ToolStripMenuItem_PrintAll_Click);
            // 
            // return_ToolStripSeparator8
            // 
            return_ToolStripSeparator8.Name = "return_ToolStripSeparator8";
            return_ToolStripSeparator8.Size = new System.Drawing.Size(250, 6);

            // 
            // return_ToolStripComboBox_ChangeStyle
            // 
            return_ToolStripComboBox_ChangeStyle.Items.AddRange(new object[] {
                                                                    "Standard",
                                                                    "Grid",
                                                                    "FreeForm",
                                                                    "OutlookExpress"});
            return_ToolStripComboBox_ChangeStyle.Name = "return_ToolStripComboBox_ChangeStyle";
            return_ToolStripComboBox_ChangeStyle.Size = new System.Drawing.Size(121, 21);
            return_ToolStripComboBox_ChangeStyle.Text = "Change Style";
            return_ToolStripComboBox_ChangeStyle.SelectedIndexChanged += new System.EventHandler(toolStripComboBox_ChangeStyle_SelectedIndexChanged);
            // 
            // return_ToolStripMenuItem_Up
            // 
            return_ToolStripMenuItem_Up.Name = "return_ToolStripMenuItem_Up";
            return_ToolStripMenuItem_Up.ShortcutKeys = ((Keys)(((Keys.RButton | Keys.MButton)
            | Keys.Space
            | Keys.Control)));
            return_ToolStripMenuItem_Up.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Up.Text = "Up";
            return_ToolStripMenuItem_Up.Click += new System.EventHandler(return_ToolStripMenuItem_Up_Click);
            // 
            // return_ToolStripMenuItem_Down
            // 
            return_ToolStripMenuItem_Down.Name = "return_ToolStripMenuItem_Down";
            return_ToolStripMenuItem_Down.ShortcutKeys = ((Keys)((Keys.Back | Keys.Space | Keys.Control)));
            return_ToolStripMenuItem_Down.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_Down.Text = "Down";
            return_ToolStripMenuItem_Down.Click += new System.EventHandler(return_ToolStripMenuItem_Down_Click);
            // 
            // return_ToolStripMenuItem_ResetSort
            // 
            return_ToolStripMenuItem_ResetSort.Name = "return_ToolStripMenuItem_ResetSort";
            return_ToolStripMenuItem_ResetSort.Size = new System.Drawing.Size(253, 22);
            return_ToolStripMenuItem_ResetSort.Text = "Reset Sort";
            return_ToolStripMenuItem_ResetSort.Click += new System.EventHandler(return_ToolStripMenuItem_ResetSort_Click);

            // Global Layout
            this.Appearance = appearance1;
            
            // 
            // ctlTreeViewOnline
            //
            this.ContextMenuStrip = return_ContextMenuStrip;

            // Local Layout
            this.HideSelection = false;

            this.AfterDataNodesCollectionPopulated += new AfterDataNodesCollectionPopulatedEventHandler(this.ctlTreeView_AfterDataNodesCollectionPopulated);
            this.AfterSelect += new AfterNodeSelectEventHandler(this.ctlTreeView_AfterSelect);
            this.Resize += new System.EventHandler(this.ctlTreeView_Resize);
            this.MouseMove += new MouseEventHandler(this.ctlTreeView_MouseMove);
            this.MouseDown += new MouseEventHandler(this.ctlTreeView_MouseDown);
            this.DragDrop += new DragEventHandler(this.ctlTreeView_DragDrop);
            this.DragOver += new DragEventHandler(this.ctlTreeView_DragOver);
            this.InitializeDataNode += new InitializeDataNodeEventHandler(this.ctlTreeView_InitializeDataNode);
            this.BeforeExpand += new BeforeNodeChangedEventHandler(this.ctlTreeView_BeforeExpand);
            this.DoubleClick += new System.EventHandler(this.ctlTreeView_DoubleClick);
            
           
            return_ContextMenuStrip.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            ResumeLayout(false);
        }

        #endregion InitializeComponent

        /// <summary>
        /// Set : ctlTreeView_Initialize
        /// </summary>
        private bool Initialize()
        {
            // The setup runs only once per control. Later Load calls skip it, so changes to the
            // input fields after the first Load do not rebuild SELECT, ORDER BY or the menu.
            if (private_IsInitialized == false)
            {
                // SetLayout needs ContextMenuStrip, which InitializeComponent assigned. SetTexts
                // fills every item's default text. Later, Load replaces the AutoSelect and
                // AutoToolTip texts with Enable/Disable forms, and the click handlers compare
                // against those forms.
                this.SetLayout();
                this.SetTexts();

                // Set Images
                return_ToolStripMenuItem_AddRootNode.Image = private_clsResources.GetImage("add", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                // Every item gets its icon from the shared resource store, using the same
                // platform, colour and size settings. The images on AutoSelect, AutoToolTip,
                // Locked and Enabled are replaced again by Load and MouseDown to show the current
                // state.
                return_ToolStripMenuItem_AddNode.Image = private_clsResources.GetImage("add", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_DeleteNode.Image = private_clsResources.GetImage("delete", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_CopyNodes.Image = private_clsResources.GetImage("copy", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_PasteNodes.Image = private_clsResources.GetImage("paste", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Search.Image = private_clsResources.GetImage("search", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Refresh.Image = private_clsResources.GetImage("refresh", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("select", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("info", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Locked.Image = private_clsResources.GetImage("lock", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Enabled.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Properties.Image = private_clsResources.GetImage("properties", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_LoadFromFile.Image = private_clsResources.GetImage("load", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_SaveAsFile.Image = private_clsResources.GetImage("save", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_ExpandNode.Image = private_clsResources.GetImage("expand", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_ExpandAllNodes.Image = private_clsResources.GetImage("expandall", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_CollapseNode.Image = private_clsResources.GetImage("collapse", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_CollapseAllNodes.Image = private_clsResources.GetImage("collapseall", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_PrintSelected.Image = private_clsResources.GetImage("print", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_PrintAll.Image = private_clsResources.GetImage("print", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripComboBox_ChangeStyle.Image = private_clsResources.GetImage("change", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Up.Image = private_clsResources.GetImage("up", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_Down.Image = private_clsResources.GetImage("down", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                return_ToolStripMenuItem_ResetSort.Image = private_clsResources.GetImage("reset", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                
                // Check for standard attributes
                if (input_AttributeCollection.Count == 0)
                {
                    // Attribute names are stored without brackets, and every SQL builder adds them
                    // back. This lets callers pass either "Name" or "[Name]".
                    input_AttributeCollection.Add(input_Attribute_ID.Replace("[", "").Replace("]", ""), "System.Int32");
                    // The seven default attributes are added in this order, starting with ID. The
                    // default SELECT lists the columns in the same order. ID, FK_ID, IsLocked,
                    // IsEnabled and Order are registered as System.Int32, and Name and Description
                    // as System.String.
                    input_AttributeCollection.Add(input_Attribute_FK_ID.Replace("[", "").Replace("]", ""), "System.Int32");
                    input_AttributeCollection.Add(input_Attribute_Name.Replace("[", "").Replace("]", ""), "System.String");
                    input_AttributeCollection.Add(input_Attribute_Description.Replace("[", "").Replace("]", ""), "System.String");
                    input_AttributeCollection.Add(input_Attribute_IsLocked.Replace("[", "").Replace("]", ""), "System.Int32");
                    input_AttributeCollection.Add(input_Attribute_IsEnabled.Replace("[", "").Replace("]", ""), "System.Int32");
                    input_AttributeCollection.Add(input_Attribute_Order.Replace("[", "").Replace("]", ""), "System.Int32");
                }
                // The default SELECT is built only when the caller left input_SELECT empty. A
                // custom SELECT is used unchanged and must still return every column that LoadTree
                // and LoadTreeChild read by name: ID, FK_ID, Name, Description, IsLocked,
                // IsEnabled and Order.
                if (input_SELECT == "")
                {
                    input_SELECT = "SELECT ";
                    foreach (AttributeCollectionItem item in input_AttributeCollection)
                    {
                        // With the default attributes the loop produces "SELECT [ID], [FK_ID],
                        // [Name], [Description], [IsLocked], [IsEnabled], [Order], ". A
                        // caller-filled AttributeCollection replaces these columns entirely.
                        input_SELECT = input_SELECT + "[" + item.return_AttributeName + "], ";
                    }
                    // Cuts the trailing ", " left by the loop and ends the clause with a space.
                    // For example, "SELECT [ID], [Name], " becomes "SELECT [ID], [Name] ".
                    input_SELECT = input_SELECT.Substring(0, input_SELECT.Length - 2) + " ";
                }
                // LoadTree and LoadTreeChild both append this clause after GROUP BY, so roots and
                // every child level share one ordering. With the default names the clause is
                // "ORDER BY [Order], [Name] ".
                if (input_ORDERBY == "")
                {
                    // The default order is by the Order column and then by Name, so siblings with
                    // equal Order values appear alphabetically.
                    input_ORDERBY = "ORDER BY [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "], [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "] ";
                }

                // With AllowDrop false, the control raises no DragOver or DragDrop events, so
                // drag-to-move and drag-to-copy are off.
                this.AllowDrop = this.input_AllowDragDrop;

                // FullRowSelect comes from the input flag each time the setup runs. Because the
                // setup runs once, a later change to input_WithFullRowSelect has no effect.
                this.FullRowSelect = this.input_WithFullRowSelect;

                // Full-row selection hides the connector lines.
                if (this.FullRowSelect)
                {
                    this.ShowLines = false;
                    this.ShowRootLines = false;
                }

                // Each item whose input_ContextMenu_ flag is false is hidden here. Items whose
                // flag is true keep their default visibility, and MouseDown may still hide or show
                // some of them per selection.
                if (this.input_ShowContextMenu)
                {
                    if (this.input_ContextMenu_AddRootNode == false)
                    {
                        this.return_ToolStripMenuItem_AddRootNode.Visible = false;
                    }
                    if (this.input_ContextMenu_AddNode == false)
                    {
                        this.return_ToolStripMenuItem_AddNode.Visible = false;
                    }
                    if (this.input_ContextMenu_DeleteNode == false)
                    {
                        this.return_ToolStripMenuItem_DeleteNode.Visible = false;
                    }
                    if (this.input_ContextMenu_CopyNodes == false)
                    {
                        this.return_ToolStripMenuItem_CopyNodes.Visible = false;
                    }
                    if (this.input_ContextMenu_PasteNodes == false)
                    {
                        this.return_ToolStripMenuItem_PasteNodes.Visible = false;
                    }
                    if (this.input_ContextMenu_Search == false)
                    {
                        this.return_ToolStripMenuItem_Search.Visible = false;
                    }
                    if (this.input_ContextMenu_Refresh == false)
                    {
                        this.return_ToolStripMenuItem_Refresh.Visible = false;
                    }
                    if (this.input_ContextMenu_AutoSelect == false)
                    {
                        this.return_ToolStripMenuItem_AutoSelect.Visible = false;
                    }
                    if (this.input_ContextMenu_AutoToolTip == false)
                    {
                        this.return_ToolStripMenuItem_AutoToolTip.Visible = false;
                    }
                    if (this.input_ContextMenu_Locked == false)
                    {
                        this.return_ToolStripMenuItem_Locked.Visible = false;
                    }
                    if (this.input_ContextMenu_Enabled == false)
                    {
                        this.return_ToolStripMenuItem_Enabled.Visible = false;
                    }
                    if (this.input_ContextMenu_Properties == false)
                    {
                        this.return_ToolStripMenuItem_Properties.Visible = false;
                    }
                    if (this.input_ContextMenu_LoadFromFile == false)
                    {
                        this.return_ToolStripMenuItem_LoadFromFile.Visible = false;
                    }
                    if (this.input_ContextMenu_SaveAsFile == false)
                    {
                        this.return_ToolStripMenuItem_SaveAsFile.Visible = false;
                    }
                    if (this.input_ContextMenu_ExpandNode == false)
                    {
                        this.return_ToolStripMenuItem_ExpandNode.Visible = false;
                    }
                    if (this.input_ContextMenu_ExpandAllNodes == false)
                    {
                        this.return_ToolStripMenuItem_ExpandAllNodes.Visible = false;
                    }
                    if (this.input_ContextMenu_CollapseNode == false)
                    {
                        this.return_ToolStripMenuItem_CollapseNode.Visible = false;
                    }
                    if (this.input_ContextMenu_CollapseAllNodes == false)
                    {
                        this.return_ToolStripMenuItem_CollapseAllNodes.Visible = false;
                    }
                    if (this.input_ContextMenu_PrintSelected == false)
                    {
                        this.return_ToolStripMenuItem_PrintSelected.Visible = false;
                    }
                    if (this.input_ContextMenu_PrintAll == false)
                    {
                        this.return_ToolStripMenuItem_PrintAll.Visible = false;
                    }
                    // The style combo box is hidden like the menu items. When visible, changing
                    // its selection switches ViewStyle at once.
                    if (this.input_ContextMenu_ChangeStyle == false)
                    {
                        this.return_ToolStripComboBox_ChangeStyle.Visible = false;
                    }
                    if (this.input_ContextMenu_Up == false)
                    {
                        this.return_ToolStripMenuItem_Up.Visible = false;
                    }
                    if (this.input_ContextMenu_Down == false)
                    {
                        this.return_ToolStripMenuItem_Down.Visible = false;
                    }
                    if (this.input_ContextMenu_ResetSort == false)
                    {
                        this.return_ToolStripMenuItem_ResetSort.Visible = false;
                    }
                }
                else
                {
                    // With the context menu off, its items are removed entirely rather than
                    // hidden.
                    this.return_ContextMenuStrip.Items.Clear();
                }

                // Unless the standard indicator is requested, the white arrow images and dotted
                // connectors replace the control's default expansion indicator.
                if (this.input_StandardExpansionIndicator == false)
                {
                    // The same white arrow is used for the normal and hot-tracked states, so
                    // hovering does not change the indicator.
                    this.ExpansionIndicatorColor = Color.White;
                    this.ExpansionIndicatorImageCollapsed = bradavel.resources.images.common.Arrow_right_white;
                    this.ExpansionIndicatorImageCollapsedHotTracked = bradavel.resources.images.common.Arrow_right_white;
                    this.ExpansionIndicatorImageExpanded = bradavel.resources.images.common.Arrow_down_white;
                    this.ExpansionIndicatorImageExpandedHotTracked = bradavel.resources.images.common.Arrow_down_white;
                    this.NodeConnectorStyle = NodeConnectorStyle.Dotted;
                }

                // The flag is set only after all the steps above have finished. If one of them
                // throws, the next Load runs the setup again, but fields it already filled, such
                // as input_SELECT, are then no longer empty and are kept.
                this.private_IsInitialized = true;
            }

            // Always returns true, so Load always continues to rebuild the tree.
            return (true);
        }

        #region Properties

        /// <summary>
        /// Set / Get the SelectedNode property for this class
        /// </summary>
        public ctlTreeNode SelectedNode
        {
            // Reads the control's SelectedNodes collection. Several private helpers dereference
            // this result without a null check, so their menu handlers check SelectedNodes.Count
            // first.
            get
            {
                if (this.SelectedNodes != null)
                {
                    if (this.SelectedNodes.Count >= 1)
                    {
                        // With several nodes selected, only the first counts as SelectedNode. Null
                        // is returned when nothing is selected.
                        return ((ctlTreeNode)this.SelectedNodes[0]);
                    }
                }
                // Reached when SelectedNodes is null or empty.
                return null;
            }
            set
            {
                // A null assignment is ignored, which leaves the current selection as it is.
                if (value != null)
                {
                    // value itself is selected; value.Index is only its position among its
                    // siblings, so it cannot be looked up in the root collection.
                    value.Selected = true;
                }
            }
        }

        /// <summary>
        /// Set / Get the TreeView property for this class
        /// </summary>
        public ctlTreeViewOnline TreeView
        {
            // Returns the control itself. The print handlers use it to pass this tree to the
            // converters.
            get
            {
                return (this);
            }
        }
        #endregion

        #region Functions

        /// <summary>
        /// Load the Control.
        /// </summary>
        public void Load()
        {
            // input_IsLoading stays true for the whole reload and is cleared at the end, even when
            // Initialize is skipped.
            this.input_IsLoading = true;

            if (this.input_LoadOnDemand)
            {
                // The resize handler is called with null arguments, so it must not use sender or
                // e.
                this.ctlTreeView_Resize(null, null);
            }

            // InitializeComponent already assigned the menu. This assignment reattaches it on
            // every Load, in case a caller replaced or cleared ContextMenuStrip in between.
            if (this.input_ShowContextMenu)
            {
                this.ContextMenuStrip = this.return_ContextMenuStrip;
            }

            // Because Initialize returns true, this block runs on every Load. Only the one-time
            // setup inside Initialize is skipped on later calls.
            if (this.Initialize())
            {
                // Cursor
                Cursor.Current = Cursors.WaitCursor;

                // Existing nodes are cleared before the rebuild. Otherwise every Load would append
                // a second copy of the tree.
                this.Nodes.Clear();

                // Repaints the now-empty tree before the queries run, so stale nodes do not stay
                // visible during a slow load.
                this.Refresh();

                // Only the eager branch also refreshes return_DataTable. In load-on-demand mode it
                // keeps whatever the previous load put there.
                if (this.input_LoadOnDemand == false)
                {
                    //***** First get all RootNodes in RootNodeCollection ******
                    string sSQL = "";
                    sSQL = "SELECT * ";
                    // Brackets are stripped from each name and added back around it. For example,
                    // Database "db", Schema "[dbo]" and Table "Nodes" give "FROM
                    // [db].[dbo].[Nodes]".
                    sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "]";
                    // input_WHERE is appended directly after the closing bracket of the table
                    // name, so it has to start with a space.
                    sSQL = sSQL + this.input_WHERE;
                    // return_DataTable gets the whole table, filtered only by input_WHERE. The
                    // tree itself is built by the separate queries in LoadTree.
                    this.return_DataTable = input_clsData.GetDataTable(sSQL, "Tree");
                    // Painting is suspended while LoadTree adds the nodes, so the tree redraws
                    // once at EndUpdate instead of once per node.
                    this.BeginUpdate();
                    this.LoadTree();
                    this.EndUpdate();
                }
                else
                {
                    //***** First get all RootNodes in RootNodeCollection ******
                    this.BeginUpdate();
                    // In load-on-demand mode, LoadTree still loads every root and, through
                    // LoadTreeChild, each root's direct children. The deeper levels are fetched in
                    // BeforeExpand when a node without children is expanded.
                    this.LoadTree();
                    this.EndUpdate();
                }

                // Runs after the nodes exist. ExpandAll on an empty tree does nothing.
                if (this.input_IsExpanded)
                {
                    this.ExpandAll();
                }

                // input_AutoSelect defaults to false, so the stored setting is consulted only when
                // the caller switched the feature on. The stored value can then still turn it off
                // for this control's Name.
                if (this.input_AutoSelect)
                {
                    // The stored setting "1" means on, any other non-empty value means off, and no
                    // setting at all defaults to on.
                    if (private_clsSettings.GetSetting("string", this.Name + ".AutoSelect").ToString() != "")
                    {
                        // A stored "1" means the feature is on, so the item offers Disable and
                        // input_AutoSelect stays true.
                        if (private_clsSettings.GetSetting("string", this.Name + ".AutoSelect").ToString() == "1")
                        {
                            return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            this.input_AutoSelect = true;
                        }
                        else
                        {
                            // Any other stored value, such as "0" written by the click handler,
                            // turns the feature off. The item then offers Enable, and the click
                            // handler recognises that text.
                            return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            this.input_AutoSelect = false;
                        }
                    }
                    else
                    {
                        // With no stored setting the feature starts on, and the item offers
                        // Disable.
                        return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                        return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                        this.input_AutoSelect = true;
                    }
                }
                else
                {
                    // Clearing the override stops the hover auto-selection in MouseMove and the
                    // menu refresh in MouseDown for this control.
                    private_AutoSelectOverride = false;
                    // With AutoSelect not requested, the item is hidden as well.
                    return_ToolStripMenuItem_AutoSelect.Visible = false;
                }

                // The same three-way rule as AutoSelect applies, with the setting key Name +
                // ".AutoToolTip". Here input_AutoToolTip defaults to true, so this block runs
                // unless the caller turned tooltips off.
                if (this.input_AutoToolTip)
                {
                    if (private_clsSettings.GetSetting("string", this.Name + ".AutoToolTip").ToString() != "")
                    {
                        if (private_clsSettings.GetSetting("string", this.Name + ".AutoToolTip").ToString() == "1")
                        {
                            return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            this.input_AutoToolTip = true;
                        }
                        else
                        {
                            return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            this.input_AutoToolTip = false;
                        }
                    }
                    else
                    {
                        return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                        return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                        this.input_AutoToolTip = true;
                    }
                }
                else
                {
                    // Clearing the override stops AfterSelect from setting node tooltips.
                    private_AutoToolTipOverride = false;
                    // The AutoToolTip item is hidden along with the feature.
                    return_ToolStripMenuItem_AutoToolTip.Visible = false;
                }
            }

            // Cursor
            Cursor.Current = Cursors.Default;

            // Cleared only after the tree and the menu states have been rebuilt.
            this.input_IsLoading = false;
        }

        /// <summary>
        /// Set all Layouts for the Control.
        /// </summary>
        public void SetLayout()
        {
            // The base layout runs first, so the context menu colours below override whatever it
            // sets.
            base.SetLayout();

            // The layout store is asked for a named colour, and the menu's current colour is
            // passed as the value to use when none is configured.
            this.ContextMenuStrip.BackColor = (Color) private_clsLayout.GetLayout("Default.ContextMenuStrip.BackColor", this.ContextMenuStrip.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            this.ContextMenuStrip.ForeColor = (Color) private_clsLayout.GetLayout("Default.ContextMenuStrip.ForeColor", this.ContextMenuStrip.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            // A new renderer is assigned on each SetLayout call, replacing the one set before.
            this.ContextMenuStrip.Renderer = new ContextMenuStripRenderer();
            
        }

        /// <summary>
        /// Set all Layouts for a single TreeNode.
        /// </summary>
        /// <param name="_ctlTreeNode">CtlTreeNode Object</param>
        public void SetNodeLayout(ctlTreeNode _ctlTreeNode)
        {
            // Runs after the base layout, so these forecolours override the base node colours.
            base.SetNodeLayout(_ctlTreeNode);

            // A selected node keeps the selection colours. Otherwise the locked colour (Key3 ==
            // "1") takes precedence over the enabled/disabled colour (Key4).
            if (_ctlTreeNode.Selected == false)
            {
                if (_ctlTreeNode.Key3 == "1")
                {
                    // All four appearances (normal, active, selected and expanded) get the same
                    // locked colour. Their fallback reads NodeAppearance.ForeColor, which has just
                    // been set by this first line.
                    _ctlTreeNode.Override.NodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsLockedAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    _ctlTreeNode.Override.ActiveNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsLockedAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    _ctlTreeNode.Override.SelectedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsLockedAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    _ctlTreeNode.Override.ExpandedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsLockedAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                }
                else
                {
                    // Only an unlocked node reaches this check. Key4 "1" gives the enabled colour.
                    if (_ctlTreeNode.Key4 == "1")
                    {
                        _ctlTreeNode.Override.NodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsEnabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.ActiveNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsEnabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.SelectedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsEnabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.ExpandedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsEnabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    }
                    else
                    {
                        // Any Key4 other than "1", for example "0", gives the disabled colour. A
                        // node with Key3 "0" and Key4 "0" ends up here.
                        _ctlTreeNode.Override.NodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsDisabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.ActiveNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsDisabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.SelectedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsDisabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                        _ctlTreeNode.Override.ExpandedNodeAppearance.ForeColor = (Color) private_clsLayout.GetLayout("ctlTreeViewOnline.IsDisabledAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    }
                }
            }
        }

        /// <summary>
        /// Set all Language texts for the Control.
        /// </summary>
        public void SetTexts()
        {
            // Each text is looked up in the language store by key, with the English text as the
            // fallback when no translation exists. Text and ToolTipText use the same strings.
            return_ToolStripMenuItem_AddRootNode.Text = private_clsLanguages.GetText("ToolStripMenuItem_AddRootNode.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Add Root Node");
            return_ToolStripMenuItem_AddRootNode.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_AddRootNode.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Add Root Node");
            return_ToolStripMenuItem_AddNode.Text = private_clsLanguages.GetText("ToolStripMenuItem_AddNode.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Add Node");
            return_ToolStripMenuItem_AddNode.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_AddNode.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Add Node");
            return_ToolStripMenuItem_DeleteNode.Text = private_clsLanguages.GetText("ToolStripMenuItem_DeleteNode.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Delete Node");
            return_ToolStripMenuItem_DeleteNode.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_DeleteNode.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Delete Node");
            return_ToolStripMenuItem_CopyNodes.Text = private_clsLanguages.GetText("ToolStripMenuItem_CopyNodes.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Copy Node(s)");
            return_ToolStripMenuItem_CopyNodes.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_CopyNodes.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Copy Node(s)");
            return_ToolStripMenuItem_PasteNodes.Text = private_clsLanguages.GetText("ToolStripMenuItem_PasteNodes.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Paste Node(s)");
            return_ToolStripMenuItem_PasteNodes.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_PasteNodes.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Paste Node(s)");
            return_ToolStripMenuItem_Search.Text = private_clsLanguages.GetText("global.Search", bradavel.foundation._Variables.static_LanguageNamespace, "Search");
            return_ToolStripMenuItem_Search.ToolTipText = private_clsLanguages.GetText("global.Search", bradavel.foundation._Variables.static_LanguageNamespace, "Search");
            return_ToolStripMenuItem_Refresh.Text = private_clsLanguages.GetText("global.Refresh", bradavel.foundation._Variables.static_LanguageNamespace, "Refresh");
            return_ToolStripMenuItem_Refresh.ToolTipText = private_clsLanguages.GetText("global.Refresh", bradavel.foundation._Variables.static_LanguageNamespace, "Refresh");
            // This plain text is later replaced by Load with an "Enable ..." or "Disable ..."
            // prefix when AutoSelect is active. The click handler compares the item's text against
            // those prefixed forms.
            return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
            return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
            return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
            return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
            return_ToolStripMenuItem_Locked.Text = private_clsLanguages.GetText("global.Locked", bradavel.foundation._Variables.static_LanguageNamespace, "Locked");
            return_ToolStripMenuItem_Locked.ToolTipText = private_clsLanguages.GetText("global.Locked", bradavel.foundation._Variables.static_LanguageNamespace, "Locked");
            return_ToolStripMenuItem_Enabled.Text = private_clsLanguages.GetText("global.Enabled", bradavel.foundation._Variables.static_LanguageNamespace, "Enabled");
            return_ToolStripMenuItem_Enabled.ToolTipText = private_clsLanguages.GetText("global.Enabled", bradavel.foundation._Variables.static_LanguageNamespace, "Enabled");
            return_ToolStripMenuItem_Properties.Text = private_clsLanguages.GetText("global.Properties", bradavel.foundation._Variables.static_LanguageNamespace, "Properties");
            return_ToolStripMenuItem_Properties.ToolTipText = private_clsLanguages.GetText("global.Properties", bradavel.foundation._Variables.static_LanguageNamespace, "Properties");
            return_ToolStripMenuItem_LoadFromFile.Text = private_clsLanguages.GetText("ToolStripMenuItem_LoadFromFile.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Load from File");
            return_ToolStripMenuItem_LoadFromFile.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_LoadFromFile.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Load from File");
            return_ToolStripMenuItem_SaveAsFile.Text = private_clsLanguages.GetText("ToolStripMenuItem_SaveAsFile.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Save as File");
            return_ToolStripMenuItem_SaveAsFile.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_SaveAsFile.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Save as File");
            return_ToolStripMenuItem_ExpandNode.Text = private_clsLanguages.GetText("ToolStripMenuItem_ExpandNode.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Expand Node");
            return_ToolStripMenuItem_ExpandNode.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_ExpandNode.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Expand Node");
            return_ToolStripMenuItem_ExpandAllNodes.Text = private_clsLanguages.GetText("ToolStripMenuItem_ExpandAllNodes.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Expand all Nodes");
            return_ToolStripMenuItem_ExpandAllNodes.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_ExpandAllNodes.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Expand all Nodes");
            return_ToolStripMenuItem_CollapseNode.Text = private_clsLanguages.GetText("ToolStripMenuItem_CollapseNode.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Collapse Node");
            return_ToolStripMenuItem_CollapseNode.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_CollapseNode.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Collapse Node");
            return_ToolStripMenuItem_CollapseAllNodes.Text = private_clsLanguages.GetText("ToolStripMenuItem_CollapseAllNodes.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Collapse all Nodes");
            return_ToolStripMenuItem_CollapseAllNodes.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_CollapseAllNodes.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Collapse all Nodes");
            return_ToolStripMenuItem_PrintSelected.Text = private_clsLanguages.GetText("ToolStripMenuItem_PrintSelected.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Print Selected");
            return_ToolStripMenuItem_PrintSelected.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_PrintSelected.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Print Selected");
            return_ToolStripMenuItem_PrintAll.Text = private_clsLanguages.GetText("ToolStripMenuItem_PrintAll.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Print All");
            return_ToolStripMenuItem_PrintAll.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_PrintAll.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Print All");
            return_ToolStripComboBox_ChangeStyle.Text = private_clsLanguages.GetText("ToolStripComboBox_ChangeStyle.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Change Style");
            return_ToolStripComboBox_ChangeStyle.ToolTipText = private_clsLanguages.GetText("ToolStripComboBox_ChangeStyle.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Change Style");
            // Up and Down texts are built from two lookups, for example "Order Up" and "Order
            // Down" with the fallbacks.
            return_ToolStripMenuItem_Up.Text = private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") + " " + private_clsLanguages.GetText("global.Up", bradavel.foundation._Variables.static_LanguageNamespace, "Up");
            return_ToolStripMenuItem_Up.ToolTipText = private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") + " " + private_clsLanguages.GetText("global.Up", bradavel.foundation._Variables.static_LanguageNamespace, "Up");
            return_ToolStripMenuItem_Down.Text = private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") + " " + private_clsLanguages.GetText("global.Down", bradavel.foundation._Variables.static_LanguageNamespace, "Down");
            return_ToolStripMenuItem_Down.ToolTipText = private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") + " " + private_clsLanguages.GetText("global.Down", bradavel.foundation._Variables.static_LanguageNamespace, "Down");
            // This gives "Reset Order" with the fallbacks.
            return_ToolStripMenuItem_ResetSort.Text = private_clsLanguages.GetText("global.Reset", bradavel.foundation._Variables.static_LanguageNamespace, "Reset") + " " + private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order") ;
            return_ToolStripMenuItem_ResetSort.ToolTipText = private_clsLanguages.GetText("global.Reset", bradavel.foundation._Variables.static_LanguageNamespace, "Reset") + " " + private_clsLanguages.GetText("global.Order", bradavel.foundation._Variables.static_LanguageNamespace, "Order");
        
        }

        #endregion

        #region PrivateFunctions

        /// <summary>
        /// Escape a text value for use inside a SQL string literal.
        /// </summary>
        /// <param name="_Value">Text value</param>
        private static string EscapeSqlText(string _Value)
        {
            // Doubles every apostrophe so the value can sit inside a single-quoted SQL literal.
            // For example, "O'Neil" becomes "O''Neil". A null stays null, and string concatenation
            // then inserts it as empty text.
            return _Value == null ? null : _Value.Replace("'", "''");
        }

        /// <summary>
        /// Format a value as an integer literal for use in a SQL statement.
        /// </summary>
        /// <param name="_Value">Value</param>
        private static string FormatSqlInteger(object _Value)
        {
            // Formats the value through Int64 in the invariant culture, so what goes into the SQL
            // is always plain digits with an optional minus sign. For example, "42" gives "42".
            // DBNull or non-numeric text throws instead of reaching the statement.
            return Convert.ToInt64(_Value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Check whether a node is the given ancestor node or lies below it.
        /// </summary>
        private static bool IsSameOrDescendant(UltraTreeNode _Node, UltraTreeNode _Ancestor)
        {
            // Walks up the parent chain from _Node until it reaches a root, whose Parent is null.
            // For example, with C under B under A, IsSameOrDescendant(C, A) visits C, then B, then
            // A, and returns true.
            for (UltraTreeNode current = _Node; current != null; current = current.Parent)
            {
                if (current == _Ancestor)
                {
                    return true;
                }
            }
            // The chain ended at a root without meeting _Ancestor. DragDrop then allows the move.
            return false;
        }

        /// <summary>
        /// Collect the data in the treeview.
        /// </summary>
        private void LoadTree()
        {
            // Get Nodes from Database
            if (input_Database != "" && input_Schema != "" && input_Table != "")
            {
                // Get Data in Tables
                string sSQL = "";
                // LoadTree builds the root query, creates one root node per row and recursively
                // fills each root before adding it to the tree.
                DataTable dataTable = new DataTable();

                // input_SELECT already ends with a space, so this adds a second one. Extra spaces
                // do not change the SQL.
                sSQL = this.input_SELECT + " ";
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                //IF NECESSARY ADD NEW WHERE;
                if (this.input_WHERE != "")
                {
                    // input_WHERE is joined with " AND ", so a caller-supplied WHERE must already
                    // contain the "WHERE" keyword. Only rows with a null parent are taken as
                    // roots.
                    sSQL = sSQL + this.input_WHERE + " AND [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                }
                else
                {
                    // With no caller WHERE the full root query is, for example, "SELECT [ID], ...
                    // [Order]  FROM [db].[dbo].[Nodes] WHERE [FK_ID] is null" followed by GROUP BY
                    // and "ORDER BY [Order], [Name]".
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                }

                //IF NECESSARY ADD GROUP BY;
                sSQL = sSQL + input_GROUPBY + " ";

                //IF NECESSARY ADD ORDER BY;
                sSQL = sSQL + input_ORDERBY + " ";

                // Unlike the Load query, no table name is passed here. The DataTable is local and
                // dropped after the loop.
                dataTable = input_clsData.GetDataTable(sSQL);
                // Each integer column is read through ToString and Convert.ToInt32. A DBNull ID,
                // IsLocked, IsEnabled or Order gives "" and throws a FormatException, which stops
                // the load.
                foreach (DataRow drRootNodes in dataTable.Rows)
                {
                    // A fresh node per row. CreateRootNode fills its data, text, icon and colours
                    // before any children are attached.
                    ctlTreeNode RootNode = new ctlTreeNode();
                    // Roots get FK 0 because their FK column is null. Elsewhere, FK == 0 is
                    // treated as "root" and turned back into "is null" in SQL.
                    this.CreateRootNode(ref RootNode, Convert.ToInt32(drRootNodes[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), 0, drRootNodes[input_Attribute_Name.Replace("[", "").Replace("]", "")].ToString(), drRootNodes[input_Attribute_Description.Replace("[", "").Replace("]", "")].ToString(), Convert.ToInt32(drRootNodes[input_Attribute_IsLocked.Replace("[", "").Replace("]", "")].ToString()), Convert.ToInt32(drRootNodes[input_Attribute_IsEnabled.Replace("[", "").Replace("]", "")].ToString()), Convert.ToInt32(drRootNodes[input_Attribute_Order.Replace("[", "").Replace("]", "")].ToString()));

                    //*** Now attach the sub first level child's ***
                    LoadTreeChild(RootNode, Convert.ToInt32(drRootNodes[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), 0);

                    // The root is added to the tree only after its subtree has been built, so the
                    // nodes are assembled away from the visible tree.
                    this.Nodes.Add(RootNode);
                }
            }
            else
            {
                // With any of database, schema or table empty, nothing is queried and the tree
                // stays empty after the error message.
                MessageBox.Show(private_clsLanguages.GetText("ctlTreeViewOnline.LoadTree.CurrentDBSchemaTable.Empty", bradavel.foundation._Variables.static_LanguageNamespace, "No Database / Schema / Table provided !"), bradavel.foundation._Variables.static_Name, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // The first root is selected after every load, so SelectedNode is not null once the
            // tree has rows.
            if (this.Nodes.Count != 0)
            {
                // Selecting the first root also raises AfterSelect, which sets its layout and
                // tooltip and records it as the previously selected node.
                this.Nodes[0].Selected = true;
            }
        }
        /// <summary>
        /// Collect the underlying data of a single Node from the table.
        /// </summary>
        /// <param name="_ChildNode">CtlTreeNode Object</param>
        /// <param name="_ID">TreeNodeID</param>
        /// <param name="_Level">Level</param>
        private void LoadTreeChild(ctlTreeNode _ChildNode, int _ID, int _Level)
        {
            // The level is raised before the children are built, so roots are level 0, their
            // children 1, and so on.
            _Level = _Level + 1;

            // LoadTreeChild queries the direct children of _ID, adds one node per row under
            // _ChildNode and, unless load-on-demand is set, recurses into each child. It is called
            // from LoadTree for roots and from BeforeExpand for lazily loaded nodes.
            if (input_Database != "" && input_Schema != "" && input_Table != "")
            {
                // Get Data in Tables
                string sSQL = "";
                DataTable dataTable;

                sSQL = this.input_SELECT + " ";
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                //IF NECESSARY ADD NEW WHERE;
                if (this.input_WHERE != "")
                {
                    // The same rule applies here: a caller-supplied input_WHERE must include the
                    // "WHERE" keyword, because this line only adds the parent filter with AND.
                    sSQL = sSQL + this.input_WHERE + " AND [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + _ID.ToString() + " ";
                }
                else
                {
                    // For parent ID 12 this adds "WHERE [FK_ID] = 12 ". _ID is an int, so the text
                    // is plain digits.
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + _ID.ToString() + " ";
                }

                //IF NECESSARY ADD GROUP BY;
                sSQL = sSQL + input_GROUPBY + " ";

                //IF NECESSARY ADD ORDER BY;
                sSQL = sSQL + input_ORDERBY + " ";

                // The DataTable is named "Childs". Each recursive call runs its own query and gets
                // its own table.
                dataTable = input_clsData.GetDataTable(sSQL, "Childs");
                foreach (DataRow dr in dataTable.Rows)
                {
                    ctlTreeNode Node = new ctlTreeNode();
                    // Unlike roots, children take FK from the row's FK_ID column, which is
                    // non-null for them because they matched "= _ID". The raised _Level becomes
                    // the node's Level.
                    this.CreateNode(ref Node, Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), Convert.ToInt32(dr[input_Attribute_FK_ID.Replace("[", "").Replace("]", "")].ToString()), dr[input_Attribute_Name.Replace("[", "").Replace("]", "")].ToString(), dr[input_Attribute_Description.Replace("[", "").Replace("]", "")].ToString(), Convert.ToInt32(dr[input_Attribute_IsLocked.Replace("[", "").Replace("]", "")].ToString()), Convert.ToInt32(dr[input_Attribute_IsEnabled.Replace("[", "").Replace("]", "")].ToString()), Convert.ToInt32(dr[input_Attribute_Order.Replace("[", "").Replace("]", "")].ToString()), _Level);

                    // LoadOnDemand ?
                    if (this.input_LoadOnDemand == false)
                    {
                        // When load-on-demand is off, the whole subtree is read eagerly, with one
                        // query per node. When it is on, each level is fetched in BeforeExpand
                        // instead.
                        LoadTreeChild(Node, Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), _Level);
                    }
                    // The child is attached after its own subtree has been loaded, so the whole
                    // branch joins its parent at once.
                    _ChildNode.Nodes.Add(Node);
                }
            }
            else
            {
                // This message can also be shown from BeforeExpand, if the names are cleared after
                // the first load.
                MessageBox.Show(private_clsLanguages.GetText("ctlTreeViewOnline.LoadTree.CurrentDBSchemaTable.Empty", bradavel.foundation._Variables.static_LanguageNamespace, "No Database / Schema / Table provided !"), bradavel.foundation._Variables.static_Name, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Create a RootNode.
        /// </summary>
        /// <param name="_RootNode">CtlTreeNode Object (ByRef)</param>
        /// <param name="_ID">TreeNodeID</param>
        /// <param name="_FK_ID">TreeNodeParentNodeID : FK</param>
        /// <param name="_Name">TreeNodeName</param>
        /// <param name="_Description">TreeNodeDescription</param>
        /// <param name="_IsLocked">TreeNodeIsLocked</param>
        /// <param name="_IsEnabled">TreeNodeIsEnabled</param>
        /// <param name="_ORDER">TreeNodeOrder</param>
        private void CreateRootNode(ref ctlTreeNode _RootNode, int _ID, int _FK_ID, string _Name, string _Description, int _IsLocked, int _IsEnabled, int _ORDER)
        {
            // The row's values are kept on the node: Key1 holds the name, Key2 the description,
            // Key3 and Key4 the lock and enable flags as "0"/"1" text, and Key5 the order.
            // SetNodeLayout, the sort helpers, paste and search read them back.
            _RootNode.ID = _ID;
            _RootNode.FK = _FK_ID;
            _RootNode.Level = 0;
            _RootNode.Key1 = _Name;
            _RootNode.Key2 = _Description;
            _RootNode.Key3 = _IsLocked.ToString();
            _RootNode.Key4 = _IsEnabled.ToString();
            _RootNode.Key5 = _ORDER.ToString();

            // For name "Docs" and ID 12 the text is "Docs (12)". With ShowLevel on it becomes
            // "Docs (12) (0)", because roots are level 0.
            if (this.input_DisplayWithID)
            {
                _RootNode.Text = _Name + " (" + _ID.ToString() + ")";
            }
            else
            {
                _RootNode.Text = _Name;
            }

            if (this.input_ShowLevel)
            {
                _RootNode.Text = _RootNode.Text + " (" + _RootNode.Level + ")";
            }

            // Icon priority: an icon registered for the node's level, then the explicit root icon,
            // then the positive/negative pair, then the built-in icon.
            if (this.input_IconBitmapCollection.Find(_RootNode.Level) != null)
            {
                // The icon for level 0 is looked up twice, once to test and once to read its
                // bitmap.
                _RootNode.LeftImages.Add(this.input_IconBitmapCollection.Find(_RootNode.Level).return_Bitmap);
            }
            else
            {
                if (this.input_RootNodeIconBitmap != null)
                {
                    _RootNode.LeftImages.Add(this.input_RootNodeIconBitmap);
                }
                else
                {
                    // The positive/negative pair is used only when both bitmaps are set. If just
                    // one is given, the built-in "rootnode" image is used.
                    if (this.input_NodeIconBitmap_PositiveID != null && this.input_NodeIconBitmap_NegativeID != null)
                    {
                        // IDs above 0 get the positive icon. 0 and negative IDs get the negative
                        // icon.
                        if (_ID > 0)
                        {
                            _RootNode.LeftImages.Add(this.input_NodeIconBitmap_PositiveID);
                        }
                        else
                        {
                            _RootNode.LeftImages.Add(this.input_NodeIconBitmap_NegativeID);
                        }
                    }
                    else
                    {
                        _RootNode.LeftImages.Add(private_clsResources.GetImage("rootnode", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize));
                    }
                }
            }

            // Colours are applied last, because SetNodeLayout reads Key3 and Key4, which must
            // already be filled in.
            SetNodeLayout(_RootNode);
        }

        /// <summary>
        /// Create a new CTLTreeNode.
        /// </summary>
        /// <param name="_Node">CtlTreeNode Object (ByRef)</param>
        /// <param name="_ID">TreeNodeID</param>
        /// <param name="_FK_ID">TreeNodeParentNodeID : FK</param>
        /// <param name="_Name">TreeNodeName</param>
        /// <param name="_Description">TreeNodeDescription</param>
        /// <param name="_IsLocked">TreeNodeIsLocked</param>
        /// <param name="_IsEnabled">TreeNodeIsEnabled</param>
        /// <param name="_ORDER">TreeNodeOrder</param>
        /// <param name="_Level">TreeNodeLevel</param>
        private void CreateNode(ref ctlTreeNode _Node, int _ID, int _FK_ID, string _Name, string _Description, int _IsLocked, int _IsEnabled, int _ORDER, int _Level)
        {
            // This fills the same fields as CreateRootNode, except that Level comes from the
            // caller. Paste passes computed levels, and LoadTreeChild passes the depth.
            _Node.ID = _ID;
            _Node.FK = _FK_ID;
            _Node.Level = _Level;
            _Node.Key1 = _Name;
            _Node.Key2 = _Description;
            _Node.Key3 = _IsLocked.ToString();
            _Node.Key4 = _IsEnabled.ToString();
            _Node.Key5 = _ORDER.ToString();

            // For example, "Report" with ID 40 at level 2 shows "Report (40)", or "Report (40)
            // (2)" with ShowLevel on.
            if (this.input_DisplayWithID)
            {
                _Node.Text = _Name + " (" + _ID.ToString() + ")";
            }
            else
            {
                _Node.Text = _Name;
            }

            if (this.input_ShowLevel)
            {
                _Node.Text = _Node.Text + " (" + _Node.Level + ")";
            }

            // A per-level bitmap has first priority, so a level-2 entry in
            // input_IconBitmapCollection overrides every other icon setting for level-2 nodes.
            if (this.input_IconBitmapCollection.Find(_Node.Level) != null)
            {
                _Node.LeftImages.Add(this.input_IconBitmapCollection.Find(_Node.Level).return_Bitmap);
            }
            else
            {
                // Non-root nodes use input_NodeIconBitmap where roots use
                // input_RootNodeIconBitmap. Otherwise the icon choice follows the same steps as
                // CreateRootNode.
                if (this.input_NodeIconBitmap != null)
                {
                    _Node.LeftImages.Add(this.input_NodeIconBitmap);
                }
                else
                {
                    if (this.input_NodeIconBitmap_PositiveID != null && this.input_NodeIconBitmap_NegativeID != null)
                    {
                        if (_ID > 0)
                        {
                            _Node.LeftImages.Add(this.input_NodeIconBitmap_PositiveID);
                        }
                        else
                        {
                            _Node.LeftImages.Add(this.input_NodeIconBitmap_NegativeID);
                        }
                    }
                    else
                    {
                        // The built-in "node" image is the last fallback, used when no per-level,
                        // explicit or positive/negative-pair icon applies.
                        _Node.LeftImages.Add(private_clsResources.GetImage("node", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize));
                    }
                }
            }

            // This is called after all Key fields are set, so the lock/enable colour matches the
            // new node's flags.
            SetNodeLayout(_Node);
        }

        /// <summary>
        /// Update and refresh a CTLTreeNode.
        /// </summary>
        /// <param name="_Node">CtlTreeNode Object (ByRef)</param>
        /// <param name="_ID">TreeNodeID</param>
        /// <param name="_FK_ID">TreeNodeParentNodeID : FK</param>
        /// <param name="_Name">TreeNodeName</param>
        /// <param name="_Description">TreeNodeDescription</param>
        /// <param name="_IsLocked">TreeNodeIsLocked</param>
        /// <param name="_IsEnabled">TreeNodeIsEnabled</param>
        /// <param name="_ORDER">TreeNodeOrder</param>
        private void UpdateNode(ctlTreeNode _Node, int _ID, int _FK_ID, string _Name, string _Description, int _IsLocked, int _IsEnabled, int _ORDER)
        {
            // UpdateNode refreshes an existing node in place. Level is not touched, so the node
            // keeps its depth and position while its data, text, icon and colours are renewed.
            _Node.ID = _ID;
            _Node.FK = _FK_ID;
            _Node.Key1 = _Name;
            _Node.Key2 = _Description;
            _Node.Key3 = _IsLocked.ToString();
            _Node.Key4 = _IsEnabled.ToString();
            _Node.Key5 = _ORDER.ToString();

            if (this.input_DisplayWithID)
            {
                _Node.Text = _Name + " (" + _ID.ToString() + ")";
            }
            else
            {
                _Node.Text = _Name;
            }

            // The old icons are removed first. Without this, each update would add another image
            // next to the previous one.
            _Node.LeftImages.Clear();

            if (this.input_IconBitmapCollection.Find(_Node.Level) != null)
            {
                _Node.LeftImages.Add(this.input_IconBitmapCollection.Find(_Node.Level).return_Bitmap);
            }
            else
            {
                // FK 0 marks a root, which gets the root icon rules. All other nodes get the node
                // icon rules.
                if (_FK_ID == 0)
                {
                    if (this.input_RootNodeIconBitmap != null)
                    {
                        _Node.LeftImages.Add(this.input_RootNodeIconBitmap);
                    }
                    else
                    {
                        if (this.input_NodeIconBitmap_PositiveID != null && this.input_NodeIconBitmap_NegativeID != null)
                        {
                            if (_ID > 0)
                            {
                                _Node.LeftImages.Add(this.input_NodeIconBitmap_PositiveID);
                            }
                            else
                            {
                                _Node.LeftImages.Add(this.input_NodeIconBitmap_NegativeID);
                            }
                        }
                        else
                        {
                            _Node.LeftImages.Add(private_clsResources.GetImage("rootnode", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize));
                        }
                    }
                }
                else
                {
                    if (this.input_NodeIconBitmap != null)
                    {
                        _Node.LeftImages.Add(this.input_NodeIconBitmap);
                    }
                    else
                    {
                        if (this.input_NodeIconBitmap_PositiveID != null && this.input_NodeIconBitmap_NegativeID != null)
                        {
                            if (_ID > 0)
                            {
                                _Node.LeftImages.Add(this.input_NodeIconBitmap_PositiveID);
                            }
                            else
                            {
                                _Node.LeftImages.Add(this.input_NodeIconBitmap_NegativeID);
                            }
                        }
                        else
                        {
                            _Node.LeftImages.Add(private_clsResources.GetImage("node", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize));
                        }
                    }
                }
            }

            // The colours are recomputed from the new Key3 and Key4. For example, after locking,
            // Key3 is "1" and the node takes the locked colour unless it is selected.
            SetNodeLayout(_Node);

            // Runs the AfterSelect logic so the layout and tooltip reflect the changed values.
            this.ctlTreeView_AfterSelect(null, null);
        }

        /// <summary>
        /// Function to AddRootNode.
        /// All Attributes can change, however FK-ID is always null.
        /// </summary>
        private void AddRootNode()
        {
            // Required Fields for opened form frmTreeNodeProperties to show
            List<string> _ColumnsHidden = new List<string>();
            // ID and FK_ID are hidden from the form. Unlike AddNode, no FK_ID default is given
            // here.
            _ColumnsHidden.Add("ID");
            _ColumnsHidden.Add("FK_ID");

            // Required Fields for opened form frmTreeNodeProperties to edit
            List<string[]> _ColumnsDefaultValues = new List<string[]>();
            // A new row starts unlocked, enabled and with Order 0. If every sibling still has
            // Order 0, the next Up or Down first renumbers them through ResetSort.
            _ColumnsDefaultValues.Add(new string[] { "IsLocked", "0" });
            _ColumnsDefaultValues.Add(new string[] { "IsEnabled", "1" });
            _ColumnsDefaultValues.Add(new string[] { "Order", "0" });

            // Required Fields for opened form frmTreeNodeProperties to edit
            ValueListCollection _valueListCollection = new ValueListCollection();

            // The value lists limit IsLocked and IsEnabled to "0" and "1", the only values
            // SetNodeLayout and the toggle handlers distinguish.
            ValueList valueList_IsLocked = new ValueList();
            valueList_IsLocked.ValueListItems.Add("0");
            valueList_IsLocked.ValueListItems.Add("1");
            _valueListCollection.Add(new ValueListCollectionItem("IsLocked", valueList_IsLocked));

            ValueList valueList_IsEnabled = new ValueList();
            valueList_IsEnabled.ValueListItems.Add("0");
            valueList_IsEnabled.ValueListItems.Add("1");
            _valueListCollection.Add(new ValueListCollectionItem("IsEnabled", valueList_IsEnabled));

            //***** Start Form Dialog ******
            frmNodeProperties objfrmNodeProperties = new frmNodeProperties();

            objfrmNodeProperties.input_ColumnsHidden = _ColumnsHidden;
            objfrmNodeProperties.input_ColumnsDefaultValues = _ColumnsDefaultValues;
            objfrmNodeProperties.input_ColumnsValueLists = _valueListCollection;

            objfrmNodeProperties.input_Description = this.return_ToolStripMenuItem_AddNode.Text;
            // The form receives the same database, schema and table as the tree, so it writes to
            // the table the tree reads from.
            objfrmNodeProperties.input_Database = this.input_Database;
            objfrmNodeProperties.input_Schema = this.input_Schema;
            objfrmNodeProperties.input_Table = this.input_Table;
            objfrmNodeProperties.input_Parent = this.input_Parent;
            
            objfrmNodeProperties.input_DoCenterForm = true;

            // After OK the whole tree is reloaded from the database instead of inserting a single
            // node.
            if (objfrmNodeProperties.ShowDialog() == DialogResult.OK)
            {
                this.Load();
            }
        }

        /// <summary>
        /// Function to AddNode.
        /// All Attributes can change, however FK-ID is always the selected TreeNode ID.
        /// </summary>
        private void AddNode()
        {
            // Required Fields for opened form frmTreeNodeProperties to show
            List<string> _ColumnsHidden = new List<string>();
            // AddNode opens the same properties form as AddRootNode, but with the parent preset to
            // the selected node. The tree is reloaded only if the user confirms.
            _ColumnsHidden.Add("ID");
            _ColumnsHidden.Add("FK_ID");

            // Required Fields for opened form frmTreeNodeProperties to edit
            List<string[]> _ColumnsDefaultValues = new List<string[]>();
            // The new row's parent defaults to the selected node, so AddNode needs a selected
            // node.
            _ColumnsDefaultValues.Add(new string[] { "FK_ID", this.SelectedNode.ID.ToString() });
            // These are the same defaults as AddRootNode: unlocked, enabled and Order 0.
            _ColumnsDefaultValues.Add(new string[] { "IsLocked", "0" });
            _ColumnsDefaultValues.Add(new string[] { "IsEnabled", "1" });
            _ColumnsDefaultValues.Add(new string[] { "Order", "0" });

            // Required Fields for opened form frmTreeNodeProperties to edit
            ValueListCollection _valueListCollection = new ValueListCollection();

            ValueList valueList_IsLocked = new ValueList();
            valueList_IsLocked.ValueListItems.Add("0");
            valueList_IsLocked.ValueListItems.Add("1");
            _valueListCollection.Add(new ValueListCollectionItem("IsLocked", valueList_IsLocked));

            ValueList valueList_IsEnabled = new ValueList();
            valueList_IsEnabled.ValueListItems.Add("0");
            valueList_IsEnabled.ValueListItems.Add("1");
            _valueListCollection.Add(new ValueListCollectionItem("IsEnabled", valueList_IsEnabled));

            //***** Start Form Dialog ******
            frmNodeProperties objfrmNodeProperties = new frmNodeProperties();

            objfrmNodeProperties.input_ColumnsHidden = _ColumnsHidden;
            objfrmNodeProperties.input_ColumnsDefaultValues = _ColumnsDefaultValues;
            objfrmNodeProperties.input_ColumnsValueLists = _valueListCollection;

            // For example, "Add Node - Docs (12)" when node 12 is selected.
            objfrmNodeProperties.input_Description = this.return_ToolStripMenuItem_AddNode.Text + " - " + this.SelectedNode.Text;
            objfrmNodeProperties.input_Database = this.input_Database;
            objfrmNodeProperties.input_Schema = this.input_Schema;
            objfrmNodeProperties.input_Table = this.input_Table;
            objfrmNodeProperties.input_Parent = this.input_Parent;
            
            objfrmNodeProperties.input_DoCenterForm = true;

            // Cancelling leaves the table and the tree unchanged.
            if (objfrmNodeProperties.ShowDialog() == DialogResult.OK)
            {
                this.Load();
            }
        }

        /// <summary>
        /// Copy nodes and save them in the private_CopyPasteNodes object.
        /// </summary>
        private void NodesCopy()
        {
            // The selected subtree is cloned at copy time, so later edits to the tree do not
            // change what gets pasted.
            private_CopyPasteNodes = (ctlTreeNode) this.SelectedNode.Clone();
            // The flag lets MouseDown enable Paste. It is not reset by pasting, so the same copy
            // can be pasted repeatedly.
            private_HasCopiedNodes = true;
        }

        /// <summary>
        /// Paste nodes from the private_CopyPasteNodes object.
        /// </summary>
        private void NodesPaste()
        {
            // One session ID is appended to the names of all rows created by this paste. For
            // example, "Name" becomes "Name_" plus the ID, which sets the copies apart from their
            // source.
            string GUID = bradavel.foundation._Generic.GetUniqueSessionID();
            // OrderID becomes the top pasted row's Order. ParentID receives the level given to the
            // top pasted node and stays 0 in the top-level branch.
            int OrderID = 0;
            int ParentID = 0;
            bool PasteOnTopLevel = false;

            // An empty selection selects the top-level branch. The Paste menu handler requires a
            // selection, so menu pastes take the other branch.
            if (this.SelectedNodes.Count == 0) // Paste on top-Level
            {
                PasteOnTopLevel = true;
            }
            else // Paste under selected TreeNode
            {
                PasteOnTopLevel = false;
            }

            DataTable dataTable = new DataTable();
            ctlTreeNode RootNodeDestination = new ctlTreeNode();
            string sSQL;

            // Save NodeToPaste in Database and create new Node
            if (PasteOnTopLevel)
            {
                //***** INSERT NodeToPaste *****
                sSQL = "SELECT ISNULL(max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]), 0) AS MaxOrder ";
                // This looks at the root siblings only, the rows whose FK_ID is null.
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                dataTable = input_clsData.GetDataTable(sSQL);
                // The new node goes last among its siblings. ISNULL turns an empty sibling set
                // into 0, so the first child gets Order 1.
                OrderID = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString()) + 1;

                // FK_ID is not in the column list, so the inserted row's parent is left null.
                sSQL = "INSERT INTO [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "           ([" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Description.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) ";
                // For name "Docs" and session ID S the new name is "Docs_S". The description is
                // copied unchanged.
                sSQL = sSQL + "SELECT '" + EscapeSqlText(private_CopyPasteNodes.Key1) + "_" + GUID + "', ";
                sSQL = sSQL + "       '" + EscapeSqlText(private_CopyPasteNodes.Key2) + "', ";
                // Key3 and Key4 hold "0" or "1" text written by CreateNode or UpdateNode, and go
                // in as unquoted numbers.
                sSQL = sSQL + "       " + Convert.ToString(private_CopyPasteNodes.Key3) + ", ";
                sSQL = sSQL + "       " + Convert.ToString(private_CopyPasteNodes.Key4) + ", ";
                sSQL = sSQL + "       " + OrderID.ToString() + " ";

                // The new identity is read back in the same batch and becomes the parent ID for
                // the pasted children.
                sSQL = sSQL + "SELECT @@IDENTITY AS [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] ";
                // The last result set, the new ID, is read from the first row of the returned
                // table.
                dataTable = input_clsData.GetDataTable(sSQL);

                //***** Save NodeToPaste in Tree ******
                CreateRootNode(ref RootNodeDestination, Convert.ToInt32(dataTable.Rows[0][input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), 0, private_CopyPasteNodes.Key1 + "_" + GUID, private_CopyPasteNodes.Key2, Convert.ToInt32(private_CopyPasteNodes.Key3), Convert.ToInt32(private_CopyPasteNodes.Key4), OrderID);
            }
            else
            {
                //***** INSERT NodeToPaste *****
                sSQL = "SELECT ISNULL(max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]), 0) AS MaxOrder ";
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                // This counts only the selected node's children, for example "WHERE [FK_ID] = 12".
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.ID.ToString() + " ";
                dataTable = input_clsData.GetDataTable(sSQL);
                // This is the same max+1 rule as above, applied to the children of the selected
                // node.
                OrderID = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString()) + 1;

                sSQL = "INSERT INTO [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "           ([" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Description.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) ";
                // The selected node's ID is the new row's parent, so the copy becomes its last
                // child.
                sSQL = sSQL + "SELECT " + this.SelectedNode.ID.ToString() + ", ";
                sSQL = sSQL + "       '" + EscapeSqlText(private_CopyPasteNodes.Key1) + "_" + GUID + "', ";
                sSQL = sSQL + "       '" + EscapeSqlText(private_CopyPasteNodes.Key2) + "', ";
                sSQL = sSQL + "       " + Convert.ToString(private_CopyPasteNodes.Key3) + ", ";
                sSQL = sSQL + "       " + Convert.ToString(private_CopyPasteNodes.Key4) + ", ";
                sSQL = sSQL + "       " + OrderID.ToString() + " ";

                // The new row's ID is read back so its children can point to it.
                sSQL = sSQL + "SELECT @@IDENTITY AS [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] ";

                dataTable = input_clsData.GetDataTable(sSQL);

                //***** Save NodeToPaste in Tree ******
                ParentID = this.SelectedNode.Level + 1;
                // ParentID now holds the selected node's Level plus one. Pasting under a level-2
                // node creates a level-3 node, and its children get level 4.
                CreateNode(ref RootNodeDestination, Convert.ToInt32(dataTable.Rows[0][input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), this.SelectedNode.ID, private_CopyPasteNodes.Key1 + "_" + GUID, private_CopyPasteNodes.Key2, Convert.ToInt32(private_CopyPasteNodes.Key3), Convert.ToInt32(private_CopyPasteNodes.Key4), OrderID, ParentID);
            }
            
            // Save Childs in Database and create new Nodes
            foreach (ctlTreeNode chdNode in private_CopyPasteNodes.Nodes)
            {
                // Only the direct children of the copied node are handled here. PasteNodesChilds
                // then copies each one's descendants.
                ctlTreeNode TreeNodeChd = new ctlTreeNode();

                sSQL = "INSERT INTO [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "           ([" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Description.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) ";
                // Each direct child of the copied node is written under the newly created row, not
                // under the original parent.
                sSQL = sSQL + "SELECT " + RootNodeDestination.ID.ToString() + ", ";
                sSQL = sSQL + "       '" + EscapeSqlText(chdNode.Key1) + "_" + GUID + "', ";
                sSQL = sSQL + "       '" + EscapeSqlText(chdNode.Key2) + "', ";
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key3) + ", ";
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key4) + ", ";
                // Pasted children keep their original Order values. Only the top pasted node gets
                // a new max+1 order.
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key5) + " ";

                sSQL = sSQL + "SELECT @@IDENTITY AS [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] ";
                // The new child's ID is read back so its own children can be inserted under it.
                dataTable = input_clsData.GetDataTable(sSQL);

                // The child node's level is one below the pasted top node, for example level 1 for
                // a top-level paste.
                CreateNode(ref TreeNodeChd, Convert.ToInt32(dataTable.Rows[0][input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), RootNodeDestination.ID, chdNode.Key1 + "_" + GUID, chdNode.Key2, Convert.ToInt32(chdNode.Key3), Convert.ToInt32(chdNode.Key4), Convert.ToInt32(chdNode.Key5), ParentID + 1);

                //*** Now attach the sub first level child's ***
                PasteNodesChilds((ctlTreeNode)chdNode, ref TreeNodeChd, ParentID + 1, GUID);
                
                // The child is attached to the new top node only after its own descendants have
                // been pasted under it.
                RootNodeDestination.Nodes.Add(TreeNodeChd);
            }

            // The new subtree is added to the visible tree without a reload and expanded, so the
            // copies are shown under the node they were pasted into.
            this.SelectedNode.Nodes.Add(RootNodeDestination);
            this.SelectedNode.ExpandAll();
        }

        /// <summary>
        /// Paste the child nodes of a source node under a destination node.
        /// </summary>
        private void PasteNodesChilds(ctlTreeNode _SourceNode, ref ctlTreeNode _DestinationNode, int _Level, string _SessionID)
        {
            // PasteNodesChilds copies _SourceNode's children depth first. Each child is inserted
            // with _DestinationNode's ID as parent, and then its own children are pasted under its
            // new ID.
            string sSQL;
            DataTable dataTable = new DataTable();

            // For example, with copied B having child C and C having child D: C' is inserted under
            // B', and then D' under C'. Every new row carries the same _SessionID suffix.
            foreach (ctlTreeNode chdNode in _SourceNode.Nodes)
            {
                ctlTreeNode TreeNodeChd = new ctlTreeNode();
                sSQL = "";
                sSQL = "INSERT INTO [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "           ([" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Description.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "], ";
                sSQL = sSQL + "            [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) ";
                // The FK is the destination's new ID, not the source's parent ID, so the copied
                // branch links only to the new rows.
                sSQL = sSQL + "SELECT " + _DestinationNode.ID.ToString() + ", ";
                sSQL = sSQL + "       '" + EscapeSqlText(chdNode.Key1) + "_" + _SessionID + "', ";
                sSQL = sSQL + "       '" + EscapeSqlText(chdNode.Key2) + "', ";
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key3) + ", ";
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key4) + ", ";
                // The child keeps its original Order text, for example 3, so siblings within a
                // pasted branch keep their relative order.
                sSQL = sSQL + "       " + Convert.ToString(chdNode.Key5) + " ";

                sSQL = sSQL + "SELECT @@IDENTITY AS [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] ";
                dataTable = input_clsData.GetDataTable(sSQL);

                // _Level + 1 is the child's depth. Recursing with it gives each lower generation a
                // level one higher.
                CreateNode(ref TreeNodeChd, Convert.ToInt32(dataTable.Rows[0][input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()), _DestinationNode.ID, chdNode.Key1 + "_" + _SessionID, chdNode.Key2, Convert.ToInt32(chdNode.Key3), Convert.ToInt32(chdNode.Key4), Convert.ToInt32(chdNode.Key5), _Level + 1);

                //*** Now attach the sub first level child's ***
                PasteNodesChilds(chdNode, ref TreeNodeChd, _Level + 1, _SessionID);
                // The child is added after its own descendants, as in the other paste loops.
                _DestinationNode.Nodes.Add(TreeNodeChd);
            }
        }

        /// <summary>
        /// Move node : Super-low transporation.
        /// </summary>
        private void MoveNode()
        {
            string sSQL = "";
            // Update Source
            sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
            // Only the parent link changes. Order is left as it was, and the refresh below
            // rebuilds the tree from the database.
            sSQL = sSQL + "SET [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "]   = " + private_DestinationNode.ID.ToString() + " ";
            // Only the source row's parent is changed. Its descendants keep pointing at it, so the
            // whole branch moves with it.
            sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]    = " + private_SourceNode.ID.ToString() + " ";
            // This is run as a command without reading any result.
            input_clsData.ExecuteQuery(sSQL);

            // The refresh handler reloads from the database. If
            // input_ContextMenu_Refresh_OverrideMethod is set, no reload happens here, and the
            // tree shows only the Reposition done by DragDrop.
            this.return_ToolStripMenuItem_Refresh_Click(null, null);
        }

        /// <summary>
        /// Delete node from treenode
        /// </summary>
        /// <param name="_NodeID">CTLTreeNode ID to delete</param>
        private void DeleteNode(int _NodeID)
        {
            // First delete child nodes
            DataTable dataTable = new DataTable();
            
            // Reset Deleted Nodes IDs, if previous delete process
            private_DeletedNodesCollection.Clear();

            // The collection is cleared on every delete, so handlers only see the IDs from this
            // call.
            string sSQL = "";
            // This reuses input_SELECT, so a custom SELECT must return the ID column for the loop
            // below to read.
            sSQL = this.input_SELECT + " ";
            sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
            // Only direct children are listed here. DeleteNodeTree walks further down for each of
            // them.
            sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + _NodeID.ToString() + " ";

            // Execute SQL
            dataTable = input_clsData.GetDataTable(sSQL);

            foreach (DataRow dr in dataTable.Rows)
            {
                // Descendants are deleted before their parent, so no deleted row is still
                // referenced by a child. For example, node 5 with child 6, which has child 7, is
                // deleted in the order 7, 6, 5.
                DeleteNodeTree(Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()));

                //***** Now delete this Node ******
                sSQL = "DELETE FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                // The ID is written back as the text DataRow.ToString gives for the integer
                // column.
                sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] = " + dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString() + " ";
                input_clsData.ExecuteQuery(sSQL);
                // A child's ID is recorded after its own descendants, so the collection lists IDs
                // deepest first.
                private_DeletedNodesCollection.Add(Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()));
            }

            // Delete Node in Tree
            sSQL = "DELETE FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
            // The selected node's row goes last, after every row that referenced it.
            sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] = " + _NodeID.ToString() + " ";
            input_clsData.ExecuteQuery(sSQL);
            // For node 5 with children 6 (itself parent of 7) and 8, the collection ends up as 7,
            // 6, 8, 5.
            private_DeletedNodesCollection.Add(_NodeID);

            // The event fires only when a handler is attached. The removal of the node from the
            // visible tree happens afterwards, in the menu handler.
            if (this.AfterNodesDeleted != null)
            {
                // The event fires once, after every row is gone, and carries the IDs in deletion
                // order.
                this.AfterNodesDeleted(new AfterNodesDeleted_EventArguments(this.private_DeletedNodesCollection));
            }
        }

        /// <summary>
        /// Delete subnodes from treenode (recursive)
        /// </summary>
        /// <param name="_NodeID">CTLTreeNode ID to delete</param>
        private void DeleteNodeTree(int _NodeID)
        {
            // First delete child nodes
            DataTable dataTable = new DataTable();
            string sSQL = "";
            // DeleteNodeTree mirrors DeleteNode without clearing the collection or raising the
            // event. It appends to the collection that DeleteNode cleared.
            sSQL = this.input_SELECT + " ";
            sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
            sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + _NodeID.ToString() + " ";
           
            // Execute SQL
            dataTable = input_clsData.GetDataTable(sSQL);

            // This recursion deletes the deepest rows first and records each ID after its row is
            // deleted.
            foreach (DataRow dr in dataTable.Rows)
            {
                // Now delete this Node
                DeleteNodeTree(Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()));

                //***** Now delete this Node ******
                sSQL = "DELETE FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] = " + dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString() + " ";
                input_clsData.ExecuteQuery(sSQL);
                // The ID is added after the row's deletion has been sent.
                private_DeletedNodesCollection.Add(Convert.ToInt32(dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString()));
            }
        }

        /// <summary>
        /// Open popup for node properties.
        /// </summary>
        private void NodeProperties()
        {
            // Required Fields for opened form frmTreeNodeProperties to show
            List<string> _ColumnsHidden = new List<string>();
            // NodeProperties opens the properties form for the selected row with ID and FK_ID
            // hidden, so the user edits the other columns without re-parenting the node.
            _ColumnsHidden.Add("ID");
            _ColumnsHidden.Add("FK_ID");

            //***** Start Form Dialog ******
            frmNodeProperties objfrmNodeProperties = new frmNodeProperties();

            // Setting input_ID points the form at an existing row. The add methods leave it unset
            // and pass defaults instead.
            objfrmNodeProperties.input_ID = this.SelectedNode.ID;
            objfrmNodeProperties.input_ColumnsHidden = _ColumnsHidden;
            objfrmNodeProperties.input_Description = this.SelectedNode.Text;
            objfrmNodeProperties.input_Database = this.input_Database;
            objfrmNodeProperties.input_Schema = this.input_Schema;
            objfrmNodeProperties.input_Table = this.input_Table;
            objfrmNodeProperties.input_Parent = this.input_Parent;
            
            objfrmNodeProperties.input_DoCenterForm = true;

            // After OK the whole tree is reloaded, so edits to name, flags or order show up in
            // text, colour and position.
            if (objfrmNodeProperties.ShowDialog() == DialogResult.OK)
            {
                this.Load();
            }
        }

        /// <summary>
        /// Search a node in tree.
        /// Use this only for custom classed controls.
        /// </summary>
        /// <param name="_SearchText">Text to search</param>
        private void SearchNode(string _SearchText)
        {
            // The whole tree is expanded before searching, so matches deep in the tree are
            // visible.
            this.ExpandAll();
            // The search starts at each root and descends through SearchNodeChild.
            foreach (ctlTreeNode TreeNode in this.Nodes)
            {
                // Matches are found case-sensitively in the display text, the ID, the name or the
                // description. The subtree of a match is not searched further, and several nodes
                // may end up selected.
                if (TreeNode.Text.Contains(_SearchText) || TreeNode.ID.ToString().Contains(_SearchText) || TreeNode.Key1.Contains(_SearchText) || TreeNode.Key2.Contains(_SearchText))
                {
                    // For input "12", a node shown as "Docs (12)" matches through its text and its
                    // ID, is selected, and has its whole subtree expanded.
                    TreeNode.Selected = true;
                    TreeNode.ExpandAll();
                }
                else
                {
                    // A root that does not match has its children searched.
                    SearchNodeChild(TreeNode, _SearchText);
                }
            }
        }

        /// <summary>
        /// Search subnodes in tree.
        /// Use this only for custom classed controls.
        /// </summary>
        /// <param name="TreeNode">CTLTreeNode</param>
        /// <param name="_SearchText">Text to search</param>
        private void SearchNodeChild(ctlTreeNode TreeNode, string _SearchText)
        {
            // SearchNodeChild applies the same test one level down and recurses into each
            // non-matching child.
            foreach (ctlTreeNode ChildNode in TreeNode.Nodes)
            {
                if (ChildNode.Text.Contains(_SearchText) || ChildNode.ID.ToString().Contains(_SearchText) || ChildNode.Key1.Contains(_SearchText) || ChildNode.Key2.Contains(_SearchText))
                {
                    ChildNode.Selected = true;
                    ChildNode.ExpandAll();
                }
                else
                {
                    SearchNodeChild(ChildNode, _SearchText);
                }
            }
        }

        /// <summary>
        /// Sort Selected CTLTreeNode up.
        /// </summary>
        private void SortUp()
        {
            // SortUp swaps the selected node's Order with the nearest lower Order among its
            // siblings, then reloads. For example, with A at 1, B at 3 and C at 5 and C selected,
            // B becomes 5 and C becomes 3.
            DataTable dataTable = new DataTable();
            string sSQL = "";

            sSQL = "SELECT max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MaxOrder] ";
            sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

            // FK 0 marks a root, whose siblings are the rows with null FK_ID. Any other FK names
            // the shared parent.
            if (this.SelectedNode.FK == 0)
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
            }
            else
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
            }

            dataTable = input_clsData.GetDataTable(sSQL);
            // The sibling set includes the selected node itself, so MaxOrder is at least its own
            // Order.
            int MaxOrder = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString());

            // A maximum Order of 0 means this sibling set was never ordered. It is renumbered 1..n
            // by name instead of being swapped.
            if (MaxOrder == 0)
            {
                // ResetSort renumbers and reloads but does not move the node, so a second Up is
                // needed to swap.
                ResetSort();
            }
            else
            {
                sSQL = "SELECT min([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MinOrder] ";
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";


                if (this.SelectedNode.FK == 0)
                {
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                }
                else
                {
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                }


                dataTable = input_clsData.GetDataTable(sSQL);
                // This is the lowest Order among the siblings, which the selected node must exceed
                // before it can move up.
                int MinOrder = Convert.ToInt32(dataTable.Rows[0]["MinOrder"].ToString());

                // Nothing happens when the node already holds the lowest Order among its siblings.
                if (Convert.ToInt32(this.SelectedNode.Key5) > MinOrder)
                {
                    int MaxOrderUp = 0;
                    int IDUp = -1;

                    //***** Update Order (Up) *****
                    sSQL = "SELECT max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MaxOrder] ";
                    sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                    if (this.SelectedNode.FK == 0)
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                    }
                    else
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                    }

                    // Finds the nearest lower Order among the siblings. For example, with orders
                    // 1, 3 and 5 and the node at 5, the result is 3.
                    sSQL = sSQL + "AND [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "] < "+this.SelectedNode.Key5+"";

                    dataTable = input_clsData.GetDataTable(sSQL);
                    // The result is the nearest lower Order. For orders 1, 3 and 5 with the node
                    // at 5, it is 3.
                    MaxOrderUp = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString());


                    // If several siblings share that Order, the one with the highest ID is taken.
                    sSQL = "SELECT max([" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]) AS [ID] ";
                    sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                    if (this.SelectedNode.FK == 0)
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                    }
                    else
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                    }

                    sSQL = sSQL + "AND [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "] = " + MaxOrderUp.ToString() + "";

                    dataTable = input_clsData.GetDataTable(sSQL);
                    // The ID found is the sibling that will take the node's old Order.
                    IDUp = Convert.ToInt32(dataTable.Rows[0]["ID"].ToString());

                    //*** UpdateNodeUp - 1 ***
                    sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                    // The two nodes swap Order values: the neighbour takes the node's value, and
                    // the node takes the neighbour's.
                    sSQL = sSQL + "SET [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]    = " + this.SelectedNode.Key5 + " ";
                    sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]     = " + IDUp.ToString() + " ";
                    // The neighbour is written first, then the node. Until both commands have run,
                    // the two rows share one Order.
                    input_clsData.ExecuteQuery(sSQL);

                    //*** UpdateNodeDown - 1 ***
                    sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                    sSQL = sSQL + "SET [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]    = " + MaxOrderUp.ToString() + " ";
                    sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]     = " + this.SelectedNode.ID.ToString() + " ";
                    // The node now holds the neighbour's former Order, for example 3.
                    input_clsData.ExecuteQuery(sSQL);

                    // The tree is reloaded so it reflects the new ORDER BY result. If the Refresh
                    // override flag is set, the database changes but the tree does not.
                    this.return_ToolStripMenuItem_Refresh_Click(null, null);
                }
            }
        }

        /// <summary>
        /// Sort Selected CTLTreeNode Down.
        /// </summary>
        private void SortDown()
        {
            // SortDown mirrors SortUp. It swaps the selected node's Order with the nearest higher
            // Order among its siblings.
            DataTable dataTable = new DataTable();
            string sSQL = "";

            sSQL = "SELECT max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MaxOrder] ";
            sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

            if (this.SelectedNode.FK == 0)
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
            }
            else
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
            }

            dataTable = input_clsData.GetDataTable(sSQL);
            int MaxOrder = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString());

            if (MaxOrder == 0)
            {
                // This is the same rule as in SortUp: an all-zero ordering is first renumbered by
                // name.
                ResetSort();
            }
            else
            {
                sSQL = "SELECT max([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MaxOrder] ";
                sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                if (this.SelectedNode.FK == 0)
                {
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                }
                else
                {
                    sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                }

                dataTable = input_clsData.GetDataTable(sSQL);
                // This repeats the same maximum query, giving the last position among the
                // siblings.
                MaxOrder = Convert.ToInt32(dataTable.Rows[0]["MaxOrder"].ToString());

                // Nothing happens when the node is already last among its siblings.
                if (Convert.ToInt32(this.SelectedNode.Key5) < MaxOrder)
                {
                    int MinOrderDown = 0;
                    int IDDown = -1;

                    //***** Update Order (Down) *****
                    sSQL = "SELECT min([" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) AS [MinOrder] ";
                    sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                    if (this.SelectedNode.FK == 0)
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                    }
                    else
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                    }

                    // Finds the nearest higher Order among the siblings. For example, with orders
                    // 1, 3 and 5 and the node at 1, the result is 3.
                    sSQL = sSQL + "AND [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "] > " + this.SelectedNode.Key5 + "";

                    dataTable = input_clsData.GetDataTable(sSQL);
                    // For orders 1, 3 and 5 with the node at 1, this is 3.
                    MinOrderDown = Convert.ToInt32(dataTable.Rows[0]["MinOrder"].ToString());

                    sSQL = "SELECT max([" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]) AS [ID] ";
                    sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";

                    if (this.SelectedNode.FK == 0)
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
                    }
                    else
                    {
                        sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
                    }

                    sSQL = sSQL + "AND [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "] = " + MinOrderDown.ToString() + "";

                    dataTable = input_clsData.GetDataTable(sSQL);
                    // The highest ID is taken among siblings that share the target Order.
                    IDDown = Convert.ToInt32(dataTable.Rows[0]["ID"].ToString());

                    //*** UpdateNodeDown - 1 ***
                    sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                    // The values are swapped as in SortUp, but with the next sibling below.
                    sSQL = sSQL + "SET [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]    = " + this.SelectedNode.Key5 + " ";
                    sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]     = " + IDDown.ToString() + " ";

                    input_clsData.ExecuteQuery(sSQL);

                    //*** UpdateNodeUp - 1 ***
                    sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                    // The node takes the next higher Order. In the example the node goes from 1 to
                    // 3 and its neighbour from 3 to 1.
                    sSQL = sSQL + "SET [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]    = " + MinOrderDown.ToString() + " ";
                    sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]     = " + this.SelectedNode.ID.ToString() + " ";
                    input_clsData.ExecuteQuery(sSQL);

                    // The tree is reloaded through the Refresh handler, as after SortUp.
                    this.return_ToolStripMenuItem_Refresh_Click(null, null);
                }
            }
        }

        /// <summary>
        /// Resort the Control by Node Name.
        /// </summary>
        private void ResetSort()
        {
            DataTable dataTable = new DataTable();
            // Numbering starts at 1, so after a reset no sibling is left at 0 and SortUp and
            // SortDown can swap.
            int NodeResetOrder_Order = 1;
            string sSQL = "";

            sSQL = "SELECT [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] ";
            sSQL = sSQL + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
            // Only the selected node's siblings are renumbered. FK 0 selects the root level
            // through "is null".
            if (this.SelectedNode.FK == 0)
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] is null ";
            }
            else
            {
                sSQL = sSQL + "WHERE [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "] = " + this.SelectedNode.FK.ToString() + " ";
            }
            // Siblings get Order 1, 2, 3 and so on, alphabetically by name.
            sSQL = sSQL + "ORDER BY [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "] ";

            // Only the IDs are read. The name ordering comes from the SQL, so ties and case follow
            // the database's collation.
            dataTable = input_clsData.GetDataTable(sSQL);
            foreach (DataRow dr in dataTable.Rows)
            {
                sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                sSQL = sSQL + "SET [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]       = " + NodeResetOrder_Order.ToString() + " ";
                sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]        = " + dr[input_Attribute_ID.Replace("[", "").Replace("]", "")].ToString() + " ";
                input_clsData.ExecuteQuery(sSQL);
                // For siblings named Apple, Banana and Cherry the stored Orders become 1, 2 and 3.
                NodeResetOrder_Order=NodeResetOrder_Order+1;
            }

            // The tree is reloaded so the new positions show up.
            this.return_ToolStripMenuItem_Refresh_Click(null, null);
        }
        #endregion PrivateFunctions

        #region PrivateMouseEvents

        /// <summary>
        /// MouseDown records the drag start, moves the selection to the node under the pointer,
        /// restores node colours and updates every menu item's enabled, visible and text state
        /// before the context menu opens.
        /// </summary>
        private void ctlTreeView_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // Records the press point for both the drag rectangle and the drop source lookup.
                private_SourcePoint = new System.Drawing.Point(e.X, e.Y);
            }
            else
            {
                // Unselect the previouly selected node
                if (private_ctlTreeNodePreviousSelected != null)
                {
                    // For a right or middle press, the previously selected node is deselected
                    // first, so the node under the pointer ends up as the only one the menu acts
                    // on.
                    private_ctlTreeNodePreviousSelected.Selected = false;
                }
            }

            // Set Layout of the previously selected node
            if (private_ctlTreeNodePreviousSelected != null)
            {
                // Reapplies the normal colours to the previously selected node before the
                // selection moves.
                this.SetNodeLayout(private_ctlTreeNodePreviousSelected);
            }
            
            // The node under the pointer is looked up twice. A press on empty space leaves the
            // current selection unchanged.
            if (this.GetNodeFromPoint(new Point(e.X, e.Y)) != null)
            {
                // Any mouse button selects the node under the pointer, so a right click acts on
                // that node.
                this.GetNodeFromPoint(new Point(e.X, e.Y)).Selected = true;
            }

            if (this.SelectedNodes.Count != 0)
            {
                // The first selected node gets its layout reapplied, with colours based on its
                // now-selected state.
                this.SetNodeLayout((ctlTreeNode)this.SelectedNodes[0]);
            }

            // The menu items are enabled only when exactly one node is selected. Several of the
            // actions read SelectedNode's ID and Key fields.
            if (this.SelectedNodes.Count == 1)
            {
                if (this.input_ContextMenu_AddRootNode)
                {
                    this.return_ToolStripMenuItem_AddRootNode.Enabled = true;
                }
                if (this.input_ContextMenu_AddNode)
                {
                    this.return_ToolStripMenuItem_AddNode.Enabled = true;
                }
                if (this.input_ContextMenu_DeleteNode)
                {
                    this.return_ToolStripMenuItem_DeleteNode.Enabled = true;
                }
                if (this.input_ContextMenu_CopyNodes)
                {
                    this.return_ToolStripMenuItem_CopyNodes.Enabled = true;
                }
                if (this.input_ContextMenu_PasteNodes)
                {
                    // Paste is enabled only after a node has been copied, since the clipboard
                    // starts as an empty new node.
                    if (this.private_HasCopiedNodes)
                    {
                        this.return_ToolStripMenuItem_PasteNodes.Enabled = true;
                    }
                    else
                    {
                        this.return_ToolStripMenuItem_PasteNodes.Enabled = false;
                    }
                }
                if (this.input_ContextMenu_Search)
                {
                    this.return_ToolStripMenuItem_Search.Enabled = true;
                }
                if (this.input_ContextMenu_Refresh)
                {
                    this.return_ToolStripMenuItem_Refresh.Enabled = true;
                }
                if (this.input_ContextMenu_Properties)
                {
                    this.return_ToolStripMenuItem_Properties.Enabled = true;
                }
                if (this.input_ContextMenu_LoadFromFile)
                {
                    this.return_ToolStripMenuItem_LoadFromFile.Enabled = true;
                }
                if (this.input_ContextMenu_SaveAsFile)
                {
                    this.return_ToolStripMenuItem_SaveAsFile.Enabled = true;
                }

                // Locked is shown only when one node is selected, and its label follows that
                // node's current flag.
                if (this.input_ContextMenu_Locked)
                {
                    this.return_ToolStripMenuItem_Locked.Visible = true;

                    // Key3 "1" means locked, so the item offers Unlock. Any other value offers
                    // Lock.
                    if (this.SelectedNode.Key3 == "1")
                    {
                        return_ToolStripMenuItem_Locked.Image = private_clsResources.GetImage("unlock", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_Locked.Text = private_clsLanguages.GetText("global.Unlock", bradavel.foundation._Variables.static_LanguageNamespace, "Unlock");
                        return_ToolStripMenuItem_Locked.ToolTipText = private_clsLanguages.GetText("global.Unlock", bradavel.foundation._Variables.static_LanguageNamespace, "Unlock");
                    }
                    else
                    {
                        return_ToolStripMenuItem_Locked.Image = private_clsResources.GetImage("lock", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_Locked.Text = private_clsLanguages.GetText("global.Lock", bradavel.foundation._Variables.static_LanguageNamespace, "Lock");
                        return_ToolStripMenuItem_Locked.ToolTipText = private_clsLanguages.GetText("global.Lock", bradavel.foundation._Variables.static_LanguageNamespace, "Lock");
                    }
                }
                else
                {
                    // Locked is hidden when its menu flag is off.
                    this.return_ToolStripMenuItem_Locked.Visible = false;
                }

                if (this.input_ContextMenu_Enabled)
                {
                    this.return_ToolStripMenuItem_Enabled.Visible = true;

                    // Key4 "1" means enabled, so the item offers Disable.
                    if (this.SelectedNode.Key4 == "1")
                    {
                        return_ToolStripMenuItem_Enabled.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_Enabled.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable");
                        return_ToolStripMenuItem_Enabled.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable");

                    }
                    else
                    {
                        return_ToolStripMenuItem_Enabled.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_Enabled.Text = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable");
                        return_ToolStripMenuItem_Enabled.ToolTipText = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable");
                    }
                }
                else
                {
                    this.return_ToolStripMenuItem_Enabled.Visible = false;
                }

                // With the flag off the item is hidden, not just disabled. With it on the item is
                // enabled for this single selection.
                if (this.input_ContextMenu_Up)
                {
                    this.return_ToolStripMenuItem_Up.Enabled = true;
                }
                else
                {
                    this.return_ToolStripMenuItem_Up.Visible = false;
                }
                if (this.input_ContextMenu_Down)
                {
                    this.return_ToolStripMenuItem_Down.Enabled = true;
                }
                else
                {
                    this.return_ToolStripMenuItem_Down.Visible = false;
                }

                if (this.input_ContextMenu_ResetSort)
                {
                    this.return_ToolStripMenuItem_ResetSort.Enabled = true;
                }
                else
                {
                    this.return_ToolStripMenuItem_ResetSort.Visible = false;
                }
            }
            else
            {
                // With no selection or several selected nodes, only Add Root Node, Refresh and
                // Load from File are enabled. The node-specific items are disabled or hidden.
                if (this.input_ContextMenu_AddRootNode)
                {
                    this.return_ToolStripMenuItem_AddRootNode.Enabled = true;
                }
                if (this.input_ContextMenu_AddNode)
                {
                    this.return_ToolStripMenuItem_AddNode.Enabled = false;
                }
                if (this.input_ContextMenu_DeleteNode)
                {
                    this.return_ToolStripMenuItem_DeleteNode.Enabled = false;
                }
                if (this.input_ContextMenu_CopyNodes)
                {
                    this.return_ToolStripMenuItem_CopyNodes.Enabled = false;
                }
                if (this.input_ContextMenu_PasteNodes)
                {
                    this.return_ToolStripMenuItem_PasteNodes.Enabled = false;
                }
                if (this.input_ContextMenu_Refresh)
                {
                    this.return_ToolStripMenuItem_Refresh.Enabled = true;
                }
                if (this.input_ContextMenu_Properties)
                {
                    this.return_ToolStripMenuItem_Properties.Enabled = false;
                }
                if (this.input_ContextMenu_LoadFromFile)
                {
                    this.return_ToolStripMenuItem_LoadFromFile.Enabled = true;
                }
                if (this.input_ContextMenu_SaveAsFile)
                {
                    this.return_ToolStripMenuItem_SaveAsFile.Enabled = false;
                }
                // Lock and Enable labels depend on a single node, so both items are hidden here.
                if (this.input_ContextMenu_Locked)
                {
                    this.return_ToolStripMenuItem_Locked.Visible = false;
                }
                if (this.input_ContextMenu_Enabled)
                {
                    this.return_ToolStripMenuItem_Enabled.Visible = false;
                }
                if (this.input_ContextMenu_Up)
                {
                    this.return_ToolStripMenuItem_Up.Enabled = false;
                }
                else
                {
                    this.return_ToolStripMenuItem_Up.Visible = false;
                }
                if (this.input_ContextMenu_Down)
                {
                    this.return_ToolStripMenuItem_Down.Enabled = false;
                }
                else
                {
                    this.return_ToolStripMenuItem_Down.Visible = false;
                }
                if (this.input_ContextMenu_ResetSort)
                {
                    this.return_ToolStripMenuItem_ResetSort.Enabled = false;
                }
                else
                {
                    this.return_ToolStripMenuItem_ResetSort.Visible = false;
                }
            }

            // The click handlers only write the setting. The item's text and image, and
            // input_AutoSelect, are brought up to date here on the next press.
            if (this.input_ContextMenu_AutoSelect)
            {
                // The override field was cleared in Load when AutoSelect was not requested, so the
                // setting is then ignored here.
                if (this.private_AutoSelectOverride)
                {
                    if (private_clsSettings.GetSetting("string", this.Name + ".AutoSelect").ToString() != "")
                    {
                        if (private_clsSettings.GetSetting("string", this.Name + ".AutoSelect").ToString() == "1")
                        {
                            return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            this.input_AutoSelect = true;
                        }
                        else
                        {
                            return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                            this.input_AutoSelect = false;
                        }
                    }
                    else
                    {
                        return_ToolStripMenuItem_AutoSelect.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_AutoSelect.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                        return_ToolStripMenuItem_AutoSelect.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection");
                        this.input_AutoSelect = true;
                    }
                }
            }

            // The same refresh applies to tooltips, reading the Name + ".AutoToolTip" setting.
            if (this.input_ContextMenu_AutoToolTip)
            {
                if (this.private_AutoToolTipOverride)
                {
                    if (private_clsSettings.GetSetting("string", this.Name + ".AutoToolTip").ToString() != "")
                    {
                        if (private_clsSettings.GetSetting("string", this.Name + ".AutoToolTip").ToString() == "1")
                        {
                            return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            this.input_AutoToolTip = true;
                        }
                        else
                        {
                            return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("enable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                            return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                            this.input_AutoToolTip = false;
                        }
                    }
                    else
                    {
                        return_ToolStripMenuItem_AutoToolTip.Image = private_clsResources.GetImage("disable", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        return_ToolStripMenuItem_AutoToolTip.Text = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                        return_ToolStripMenuItem_AutoToolTip.ToolTipText = private_clsLanguages.GetText("global.Disable", bradavel.foundation._Variables.static_LanguageNamespace, "Disable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip");
                        // With no stored setting, tooltips default to on.
                        this.input_AutoToolTip = true;
                    }
                }
            }
            else
            {
                // With the AutoToolTip menu switched off, tooltips are turned off as well.
                this.input_AutoToolTip = false;
            }
        }

        /// <summary>
        /// MouseMove starts a drag while the left button is held, and otherwise, if enabled,
        /// selects the node under the pointer as it moves.
        /// </summary>
        private void ctlTreeView_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // A drag needs a selected node, since SelectedNode is passed as the drag data.
                if (this.SelectedNodes.Count != 0)
                {	
                    // Get the mouse point
                    Point p = new Point(e.X, e.Y);
                    
                    // Build the drag rectangle centered on the source point
                    Rectangle dragRect = new Rectangle(private_SourcePoint, SystemInformation.DragSize);
                    // Moves the system drag rectangle so it is centred on the point where the left
                    // button went down.
                    dragRect.X = dragRect.X - (SystemInformation.DragSize.Width / 2);
                    // If DragSize is 4×4 and the press was at (100, 50), the rectangle spans (98,
                    // 48) to (102, 52), and a move to (103, 50) starts the drag.
                    dragRect.Y = dragRect.Y - (SystemInformation.DragSize.Height / 2);
                    
                    // A drag starts only once the pointer has left that rectangle.
                    if (!dragRect.Contains(p))
                    {
                        // DoDragDrop blocks until the drop completes or is cancelled. All effects
                        // are allowed, and DragOver chooses between copy and move.
                        this.DoDragDrop(this.SelectedNode, DragDropEffects.All);
                    }
                }
            }
            else
            {
                // Hover selection needs the feature on and not overridden. It runs for any button
                // state other than left, including no button.
                if (this.input_AutoSelect && this.private_AutoSelectOverride)
                {
                    if (this.GetNodeFromPoint(new Point(e.X, e.Y)) != null)
                    {
                        // Hovering over a node selects it, which raises AfterSelect and so updates
                        // its colours and tooltip.
                        this.GetNodeFromPoint(new Point(e.X, e.Y)).Selected = true;
                    }
                }
            }
        }

        private void ctlTreeView_DragOver(object sender, DragEventArgs e)
        {
            // The drag event gives screen coordinates, so they are converted to client coordinates
            // before the hit test.
            ctlTreeNode TreeNodeDestination = (ctlTreeNode)this.GetNodeFromPoint(new Point(this.PointToClient(new Point(e.X, e.Y)).X, this.PointToClient(new Point(e.X, e.Y)).Y));
            if (TreeNodeDestination == null)
            {
                // With no node under the pointer the drop is refused, and no DragDrop event
                // follows for that spot.
                e.Effect = DragDropEffects.None;
            }
            else
            {
                // Copy Node if CTRL is pressed, else move it
                e.Effect = (e.KeyState & KEYSTATE_CONTROL) == KEYSTATE_CONTROL ? DragDropEffects.Copy : DragDropEffects.Move;

                // The hovered node is selected while dragging. When the drop comes, SelectedNode
                // is the destination, which NodesPaste relies on for a drag-copy.
                TreeNodeDestination.Selected = true;
                // Repainting shows the moving highlight while the drag continues.
                this.Refresh();
            }
        }

        private void ctlTreeView_DragDrop(object sender, DragEventArgs e)
        {
            // The destination is the node under the drop point, in client coordinates.
            private_DestinationNode = (ctlTreeNode)this.GetNodeFromPoint(new Point(this.PointToClient(new Point(e.X, e.Y)).X, this.PointToClient(new Point(e.X, e.Y)).Y));
            // The source is the node under the point recorded at MouseDown, not the dragged data
            // object.
            private_SourceNode = (ctlTreeNode)this.GetNodeFromPoint(private_SourcePoint);
            
            // The drop is ignored if either the destination or the source lookup finds no node.
            if (private_DestinationNode != null && private_SourceNode != null)
            {
                // Only a ctlTreeNode data object is accepted, as sent by MouseMove. Drops from
                // other sources do nothing.
                ctlTreeNode node = e.Data.GetData(typeof(ctlTreeNode)) as ctlTreeNode;
                if (node != null)
                {
                    // The destination becomes the active node before the confirmation dialog.
                    this.ActiveNode = private_DestinationNode;
                    
                    if ((e.KeyState & KEYSTATE_CONTROL) == KEYSTATE_CONTROL)
                    {
                        // The confirmation defaults to No, so pressing Enter cancels the copy.
                        if (MessageBox.Show(private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.CopyQuestion.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "Are you sure you like to copy node") + "\r\n'" + private_SourceNode.Text + "' " + private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.CopyQuestion.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "to") + " '" + private_DestinationNode.Text + "' " + private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.CopyQuestion.Part3", bradavel.foundation._Variables.static_LanguageNamespace, "") + " ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
                        {
                            // A drag-copy pastes the live source node found at the drag start
                            // point, not the clipboard clone.
                            private_CopyPasteNodes = (ctlTreeNode)this.GetNodeFromPoint(private_SourcePoint);
                            // The source replaces the stored copy, so a later Paste from the menu
                            // pastes this node as well. private_HasCopiedNodes is not changed
                            // here.
                            NodesPaste();
                        }
                    }
                    else if (!IsSameOrDescendant(private_DestinationNode, private_SourceNode))
                    {
                        // A move into the source itself or into its own subtree is skipped without
                        // a message. After confirmation, the node is repositioned in the tree and
                        // then re-parented in the table.
                        if (MessageBox.Show(private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.MoveQuestion.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "Are you sure you like to move node") + "\r\n'" + private_SourceNode.Text + "' " + private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.MoveQuestion.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "to") + " '" + private_DestinationNode.Text + "' " + private_clsLanguages.GetText("ctlTreeViewOnline.DragDrop.MoveQuestion.Part3", bradavel.foundation._Variables.static_LanguageNamespace, "") + " ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
                        {
                            // Reposition the source node
                            node.Reposition(private_DestinationNode.Nodes);
                            
                            // Move Node to Destination
                            MoveNode();
                        }
                    }
                }
            }
        }
        #endregion

        #region ContextMenu Events

        /// <summary>
        /// AddRootNode contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_AddRootNode_Click(object sender, EventArgs e)
        {
            // Every menu handler follows this pattern. When the override flag is set, the handler
            // returns at once, so a caller can add its own Click handler or override this method.
            if (this.input_ContextMenu_AddRootNode_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Add Root Node needs no selection.
                this.AddRootNode();
            }
        }

        /// <summary>
        /// AddNode contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_AddNode_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_AddNode_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Add Node needs exactly one selection, because the new row's parent is the
                // selected node's ID.
                if (this.SelectedNodes.Count == 1)
                {
                    this.AddNode();
                }
            }
        }

        /// <summary>
        /// DeleteNode contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_DeleteNode_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_DeleteNode_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // The first selected node is the one deleted, even when several are selected.
                if (this.SelectedNodes.Count != 0)
                {
                    // The confirmation defaults to Yes. The rows are deleted from the table first
                    // and then the node is removed from the tree, without a reload.
                    if (MessageBox.Show(private_clsLanguages.GetText("ToolStripMenuItem_DeleteNode_Click.DeleteQuestion.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "Are you sure you like to delete the selected node") + "\r\n'" + this.SelectedNode.Text + "' ?\r\n" + private_clsLanguages.GetText("ToolStripMenuItem_DeleteNode_Click.DeleteQuestion.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "All childs will be deleted") + " !", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                    {
                        // Delete Node recursive in Database, starting at the deepest level
                        DeleteNode(this.SelectedNode.ID);

                        // Remove Node
                        this.SelectedNode.Remove();
                    }
                }
            }
        }

        /// <summary>
        /// CopyNodes contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_CopyNodes_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_CopyNodes_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count != 0)
                {
                    // The first selected node's subtree is cloned into the copy buffer.
                    NodesCopy();
                }
            }
        }

        /// <summary>
        /// PasteNodes contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_PasteNodes_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_PasteNodes_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count != 0)
                {
                    // The copy goes under the selected node and becomes its last child.
                    NodesPaste();
                }
            }
        }

        /// <summary>
        /// Search contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Search_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Search_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                clsMessaging objMessaging = new clsMessaging();
                // The input prompt starts empty. An empty answer, for example from cancelling,
                // skips the search.
                string userinput = objMessaging.GetInput(private_clsLanguages.GetText("ToolStripMenuItem_Search_Click.GetSearchText", bradavel.foundation._Variables.static_LanguageNamespace, "Enter text to search"), "");
                if (userinput != "")
                {
                    this.SearchNode(userinput);
                }
            }
        }

        /// <summary>
        /// Refresh contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Refresh_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Refresh_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Refresh reloads from the database. Load skips the one-time setup, so SQL parts
                // and menu visibility stay as first built.
                this.Load();
            }
        }

        /// <summary>
        /// AutoSelect contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_AutoSelect_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_AutoSelect_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // The new state is read from the menu text. The text says "Enable ..." while the
                // feature is off, so clicking it turns the feature on and stores "1".
                if (return_ToolStripMenuItem_AutoSelect.Text == private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoSelect.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Automatic Selection"))
                {
                    // The setting is stored per control name, for example "tree1.AutoSelect" =
                    // "1". The item's label is updated on the next mouse press.
                    private_clsSettings.SetSetting("string", this.Name + ".AutoSelect", "1");
                    this.input_AutoSelect = true;
                }
                else
                {
                    // Any other label, for example "Disable Automatic Selection", stores "0" and
                    // switches hover selection off at once.
                    private_clsSettings.SetSetting("string", this.Name + ".AutoSelect", "0");
                    this.input_AutoSelect = false;
                }

            }
        }

        /// <summary>
        /// AutoToolTip contexmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_AutoToolTip_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_AutoToolTip_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Unlike AutoSelect, the menu flag is checked again here. MouseDown already forces
                // tooltips off when it is false.
                if (this.input_ContextMenu_AutoToolTip)
                {

                    // This uses the same rule as AutoSelect: the "Enable ..." text means tooltips
                    // are currently off.
                    if (return_ToolStripMenuItem_AutoToolTip.Text == private_clsLanguages.GetText("global.Enable", bradavel.foundation._Variables.static_LanguageNamespace, "Enable") + " " + private_clsLanguages.GetText("ToolStripMenuItem_AutoToolTip.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Show ToolTip"))
                    {
                        // This stores "1" under Name + ".AutoToolTip". AfterSelect shows the
                        // description on the next selection.
                        private_clsSettings.SetSetting("string", this.Name + ".AutoToolTip", "1");
                        this.input_AutoToolTip = true;
                    }
                    else
                    {
                        private_clsSettings.SetSetting("string", this.Name + ".AutoToolTip", "0");
                        this.input_AutoToolTip = false;
                    }
                }
            }
        }

        /// <summary>
        /// Locked contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Locked_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Locked_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Locking needs exactly one selected node.
                if (this.SelectedNodes.Count == 1)
                {
                    //***** Start Database Update ******
                    string sSQL = "";
                    // Flips IsLocked in the database first, then mirrors the new value on the
                    // node.
                    if (Convert.ToInt32(this.SelectedNode.Key3) == 1)
                    {
                        // If the node is locked (Key3 1), IsLocked is set to 0. For node 12 the
                        // command ends with "WHERE [ID] = 12".
                        sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                        sSQL = sSQL + "SET [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "]    = 0 ";
                        sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]        = " + this.SelectedNode.ID.ToString() + " ";
                        input_clsData.ExecuteQuery(sSQL);

                        // The node is updated in place with IsLocked 0 and all other values
                        // unchanged, so no reload is needed.
                        this.UpdateNode(this.SelectedNode, this.SelectedNode.ID, this.SelectedNode.FK, this.SelectedNode.Key1, this.SelectedNode.Key2, 0, Convert.ToInt32(this.SelectedNode.Key4), Convert.ToInt32(this.SelectedNode.Key5));
                    }
                    else
                    {
                        sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                        sSQL = sSQL + "SET [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "]    = 1 ";
                        sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]        = " + this.SelectedNode.ID.ToString() + " ";
                        input_clsData.ExecuteQuery(sSQL);

                        // The node now carries Key3 "1". SetNodeLayout gives it the locked colour
                        // once it is no longer selected.
                        this.UpdateNode(this.SelectedNode, this.SelectedNode.ID, this.SelectedNode.FK, this.SelectedNode.Key1, this.SelectedNode.Key2, 1, Convert.ToInt32(this.SelectedNode.Key4), Convert.ToInt32(this.SelectedNode.Key5));
                    }
                }
            }
        }

        /// <summary>
        /// Enabled contexmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Enabled_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Enabled_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // The enable toggle needs exactly one selected node.
                if (this.SelectedNodes.Count == 1)
                {
                    //***** Start Database Update ******
                    string sSQL = "";
                    // Flips IsEnabled in the database first, then mirrors the new value on the
                    // node.
                    if (Convert.ToInt32(this.SelectedNode.Key4) == 1)
                    {
                        // An enabled node (Key4 1) is set to 0 in the table.
                        sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                        sSQL = sSQL + "SET [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "]   = 0 ";
                        sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]        = " + this.SelectedNode.ID.ToString() + " ";
                        input_clsData.ExecuteQuery(sSQL);

                        // The node takes IsEnabled 0 and keeps its lock flag, name and order, and
                        // its colour follows on the next layout.
                        this.UpdateNode(this.SelectedNode, this.SelectedNode.ID, this.SelectedNode.FK, this.SelectedNode.Key1, this.SelectedNode.Key2, Convert.ToInt32(this.SelectedNode.Key3), 0, Convert.ToInt32(this.SelectedNode.Key5));
                    }
                    else
                    {
                        sSQL = "UPDATE [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                        sSQL = sSQL + "SET [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "]   = 1 ";
                        sSQL = sSQL + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "]        = " + this.SelectedNode.ID.ToString() + " ";
                        input_clsData.ExecuteQuery(sSQL);

                        // The node takes IsEnabled 1. Unless it is locked, it then gets the
                        // enabled colour.
                        this.UpdateNode(this.SelectedNode, this.SelectedNode.ID, this.SelectedNode.FK, this.SelectedNode.Key1, this.SelectedNode.Key2, Convert.ToInt32(this.SelectedNode.Key3), 1, Convert.ToInt32(this.SelectedNode.Key5));
                    }
                }
            }
        }

        /// <summary>
        /// Properties contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Properties_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Properties_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count == 1)
                {
                    // The properties form is opened for the single selected node. A double-click
                    // reaches the same method.
                    this.NodeProperties();
                }
            }
        }

        /// <summary>
        /// LoadFromFile contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_LoadFromFile_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_LoadFromFile_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // The confirmation warns that all current rows will be replaced and defaults to
                // Yes.
                if (MessageBox.Show(private_clsLanguages.GetText("ToolStripMenuItem_LoadFromFile_Click.LoadFromFileQuestion.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "Are you sure you like to load the data from a file") + " ?\r\n" + private_clsLanguages.GetText("ToolStripMenuItem_LoadFromFile_Click.LoadFromFileQuestion.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "All current data will be lost") + " !", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                {
                    OpenFileDialog objOpenFileDialog = new OpenFileDialog();

                    // The last directory is stored per control and per menu item, so Load and Save
                    // remember separate folders.
                    if (private_clsSettings.GetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
                    {
                        // sender must be the menu item, because its Name forms the key. For
                        // example, the key is
                        // "tree1.return_ToolStripMenuItem_LoadFromFile.InitialDirectory".
                        objOpenFileDialog.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
                    }
                    else
                    {
                        // Without a stored directory the dialog opens at the root of drive C.
                        objOpenFileDialog.InitialDirectory = @"c:\";
                    }
                    objOpenFileDialog.Filter = "XML " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.xml)|*.xml";
                    objOpenFileDialog.FilterIndex = 1;
                    // RestoreDirectory resets the process's current directory after the dialog
                    // closes. The chosen folder is stored separately below.
                    objOpenFileDialog.RestoreDirectory = true;

                    if (objOpenFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        Cursor.Current = Cursors.WaitCursor;

                        // The import needs both the chosen XML file and a schema file beside it,
                        // named with ".xsd" appended to the full file name. This is the pair that
                        // Save As File writes.
                        if (System.IO.File.Exists(objOpenFileDialog.FileName + ".xsd") == false)
                        {
                            MessageBox.Show(private_clsLanguages.GetText("global.FileNotExists.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "File") + " '" + objOpenFileDialog.FileName + ".xsd' " + private_clsLanguages.GetText("global.FileNotExists.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "does not exists") + " !", bradavel.foundation._Variables.static_Name, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                        }
                        else
                        {
                            // *** The structure of the DataSet
                            DataSet createDs = new DataSet();
                            // The schema is read first, so the columns get their types from the
                            // .xsd before the data is loaded.
                            createDs.ReadXmlSchema(objOpenFileDialog.FileName + ".xsd");
                            // The rows are read into the typed table. The first table of the
                            // DataSet is then used as the import source.
                            createDs.ReadXml(objOpenFileDialog.FileName);

                            // Set IDENTITY_INSERT = ON;
                            createDs.Tables[0].Columns[input_Attribute_ID.Replace("[", "").Replace("]", "")].AutoIncrement = true;
                            // Seeds the in-memory ID column one past the largest ID in the file.
                            // For example, IDs 1 to 7 give a seed of 8. The cast requires Max to
                            // return an int, so an empty table or a non-Int32 ID column throws
                            // here.
                            createDs.Tables[0].Columns[input_Attribute_ID.Replace("[", "").Replace("]", "")].AutoIncrementSeed = (int)createDs.Tables[0].Compute("Max(" + input_Attribute_ID.Replace("[", "").Replace("]", "") + ")", null) + 1;
                            // With the seed above and a step of 1, any row added to this in-memory
                            // table would get the next unused ID. The rows read from the file keep
                            // their own IDs.
                            createDs.Tables[0].Columns[input_Attribute_ID.Replace("[", "").Replace("]", "")].AutoIncrementStep = 1;

                            // Delete all existing Rows in Database
                            string sSQL = "";
                            // Every existing row is deleted before the file is read in, so the
                            // table ends up holding only the file's rows.
                            sSQL = "DELETE FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ";
                            // The delete runs before any insert. If an insert later fails, the
                            // rows deleted so far are not restored by this code.
                            input_clsData.ExecuteQuery(sSQL);
                            // Reseeds the identity to 0 after the table is emptied. Rows that are
                            // later inserted without an explicit ID then start right after the
                            // reseed value.
                            sSQL = "DBCC CHECKIDENT ('[" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "]', reseed, 0) ";
                            input_clsData.ExecuteQuery(sSQL);

                            //Import all Rows from XML-File
                            sSQL = "SET IDENTITY_INSERT [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ON";
                            // IDENTITY_INSERT ON lets the inserts set the ID column explicitly, so
                            // parent links stored in the file still match after the import.
                            input_clsData.ExecuteQuery(sSQL);
                            // One INSERT is run per row of the file, in file order.
                            foreach (DataRow drN in createDs.Tables[0].Rows)
                            {
                                sSQL = "INSERT INTO [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] ([" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_FK_ID.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_Name.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_Description.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_IsLocked.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_IsEnabled.Replace("[", "").Replace("]", "") + "], ";
                                sSQL = sSQL + "                                                                                                                                                                                        [" + input_Attribute_Order.Replace("[", "").Replace("]", "") + "]) ";
                                // The saved ID goes in unchanged, and FormatSqlInteger makes sure
                                // it is plain digits.
                                sSQL = sSQL + "SELECT " + FormatSqlInteger(drN[input_Attribute_ID.Replace("[", "").Replace("]", "")]) + ", ";
                                // An empty FK_ID means the row was a root when saved, so it is
                                // written as SQL null. LoadTree selects roots by "is null".
                                if (drN[input_Attribute_FK_ID.Replace("[", "").Replace("]", "")].ToString() == "")
                                {
                                    // A null FK_ID in the file reads back as empty text. Writing
                                    // it as SQL null keeps the row a root.
                                    sSQL = sSQL + "       null, ";
                                }
                                else
                                {
                                    sSQL = sSQL + "       " + FormatSqlInteger(drN[input_Attribute_FK_ID.Replace("[", "").Replace("]", "")]) + ", ";
                                }

                                // Text columns are quoted, with apostrophes doubled by
                                // EscapeSqlText.
                                sSQL = sSQL + "       '" + EscapeSqlText(drN[input_Attribute_Name.Replace("[", "").Replace("]", "")].ToString()) + "', ";
                                sSQL = sSQL + "       '" + EscapeSqlText(drN[input_Attribute_Description.Replace("[", "").Replace("]", "")].ToString()) + "', ";
                                // The flags and order go through FormatSqlInteger. A non-numeric
                                // value throws before the statement is sent.
                                sSQL = sSQL + "       " + FormatSqlInteger(drN[input_Attribute_IsLocked.Replace("[", "").Replace("]", "")]) + ", ";
                                sSQL = sSQL + "       " + FormatSqlInteger(drN[input_Attribute_IsEnabled.Replace("[", "").Replace("]", "")]) + ", ";
                                sSQL = sSQL + "       " + FormatSqlInteger(drN[input_Attribute_Order.Replace("[", "").Replace("]", "")]) + " ";
                                input_clsData.ExecuteQuery(sSQL);
                            }
                            sSQL = "SET IDENTITY_INSERT [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] OFF";
                            // IDENTITY_INSERT is switched off again after the last row.
                            input_clsData.ExecuteQuery(sSQL);

                            // The tree is reloaded from the newly imported rows, unless the
                            // Refresh override flag is set.
                            this.return_ToolStripMenuItem_Refresh_Click(null, null);
                        }

                        // The chosen directory is stored even when the schema file was missing, so
                        // the next dialog opens there.
                        private_clsSettings.SetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(objOpenFileDialog.FileName));
                    }
                }
                // Resets the wait cursor after the import or after the missing-schema message.
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// SaveAsFile contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_SaveAsFile_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_SaveAsFile_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // The export writes every row and column of the table, in the XML and .xsd pair
                // that Load from File reads back.
                SaveFileDialog objSaveFileDialog = new SaveFileDialog();

                // The directory is kept under the Save item's own key, separate from the one used
                // by Load from File.
                if (private_clsSettings.GetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
                {
                    objSaveFileDialog.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
                }
                else
                {
                    objSaveFileDialog.InitialDirectory = @"c:\";
                }
                objSaveFileDialog.Filter = "XML " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.xml)|*.xml";
                objSaveFileDialog.FilterIndex = 1;
                objSaveFileDialog.RestoreDirectory = true;
                if (objSaveFileDialog.ShowDialog() == DialogResult.OK)
                {
                    Cursor.Current = Cursors.WaitCursor;

                    DataSet objDataSet = new DataSet();
                    // SELECT * is used, so columns beyond the seven attributes are exported too.
                    // The DataTable is named after input_Table without brackets.
                    objDataSet = this.input_clsData.GetDataSet("SELECT * FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "]", input_Table.Replace("[", "").Replace("]", ""));
                    // WriteXml with a file name writes only the data. The schema goes to its own
                    // file on the next line.
                    objDataSet.WriteXml(objSaveFileDialog.FileName);
                    // The schema file name is the data file name plus ".xsd". For example,
                    // "tree.xml" gives "tree.xml.xsd", which is the name Load from File looks for.
                    objDataSet.WriteXmlSchema(objSaveFileDialog.FileName + ".xsd");

                    // The folder of the saved file is stored so the next Save dialog opens there.
                    private_clsSettings.SetSetting("string", this.Name + "." + ((ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(objSaveFileDialog.FileName));
                }
            }
        }

        /// <summary>
        /// ExpandNode contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_ExpandNode_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_ExpandNode_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count != 0)
                {
                    // ExpandAll opens the selected node and every node below it.
                    this.SelectedNode.ExpandAll();
                }
            }
        }

        /// <summary>
        /// ExpandAllNodes contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_ExpandAllNodes_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_ExpandAllNodes_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Every node in the tree is expanded.
                this.ExpandAll();
            }
        }

        /// <summary>
        /// CollapseNode contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_CollapseNode_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_CollapseNode_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count != 0)
                {
                    // The selected node and all of its descendants are collapsed.
                    this.SelectedNode.CollapseAll();
                }
            }

        }

        /// <summary>
        /// CollapseAllNodes contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_CollapseAllNodes_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_CollapseAllNodes_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // Every node in the tree is collapsed.
                this.CollapseAll();
            }
        }

        /// <summary>
        /// ChangeStyle contextmenu
        /// </summary>
        public virtual void toolStripComboBox_ChangeStyle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_ChangeStyle_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // These cases must match the combo box item strings exactly. Any other text leaves
                // the style unchanged.
                switch (return_ToolStripComboBox_ChangeStyle.SelectedItem.ToString())
                {
                    // "Standard" gives the usual indented tree.
                    case "Standard":
                        this.ViewStyle = ViewStyle.Standard;
                        break;

                    // "Grid" selects the grid view style.
                    case "Grid":
                        this.ViewStyle = ViewStyle.Grid;
                        break;

                    // "FreeForm" selects the free-form view style.
                    case "FreeForm":
                        this.ViewStyle = ViewStyle.FreeForm;
                        break;

                    // "OutlookExpress" selects that view style.
                    case "OutlookExpress":
                        this.ViewStyle = ViewStyle.OutlookExpress;
                        break;
                }
            }
        }

        /// <summary>
        /// PrintSelected contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_PrintSelected_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_PrintSelected_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count == 1)
                {
                    // A plain WinForms TreeView and ImageList receive the converted node. The
                    // converter fills the ImageList with the node's images.
                    TreeView objTreeView = new TreeView();
                    ImageList objImageList = new ImageList();
                    objTreeView.ImageList = objImageList;

                    TreeNode objTreeNode = new TreeNode();
                    clsConvert objConvert_TreeView = new clsConvert();
                    // The selected node is converted, with its subtree, into a standard TreeNode
                    // through TreeView.SelectedNode, which refers to this control.
                    objConvert_TreeView.ConvertUltraTreeNodeToTreeNode(this.TreeView.SelectedNode, ref objTreeNode, ref objImageList);
                    objTreeView.Nodes.Add(objTreeNode);
                }
            }
        }

        /// <summary>
        /// PrintAll contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_PrintAll_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_PrintAll_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                // A plain WinForms TreeView is the target for converting the whole tree.
                TreeView objTreeView = new TreeView();

                bradavel.windows.controls.trees.convert.clsConvert objConvert_TreeView = new bradavel.windows.controls.trees.convert.clsConvert();

                // The converter copies every node of this tree into the plain TreeView.
                objConvert_TreeView.ConvertUltraTreeViewToTreeView(this.TreeView, objTreeView);
            }
        }

        /// <summary>
        /// Up contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Up_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Up_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count == 1)
                {
                    // Moving up needs exactly one selected node, since SortUp reads SelectedNode's
                    // FK, ID and Key5.
                    this.SortUp();
                }
            }
        }

        /// <summary>
        /// Down contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_Down_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_Down_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count == 1)
                {
                    // Down
                    this.SortDown();
                }
            }
        }

        /// <summary>
        /// ResetSort contextmenu
        /// </summary>
        public virtual void return_ToolStripMenuItem_ResetSort_Click(object sender, EventArgs e)
        {
            if (this.input_ContextMenu_ResetSort_OverrideMethod)
            {
                // Do not execute base class function
            }
            else
            {
                if (this.SelectedNodes.Count == 1)
                {
                    // Only the selected node's siblings are renumbered, not the whole tree.
                    this.ResetSort();
                }
            }
        }
        #endregion

        #region Control Events

        /// <summary>
        /// InitializeDataNode event
        /// </summary>
        private void ctlTreeView_InitializeDataNode(object sender, InitializeDataNodeEventArgs e)
        {

        }

        /// <summary>
        /// AfterDataNodesCollectionPopulated event
        /// </summary>
        private void ctlTreeView_AfterDataNodesCollectionPopulated(object sender, AfterDataNodesCollectionPopulatedEventArgs e)
        {

        }

        /// <summary>
        /// AfterSelect event
        /// </summary>
        private void ctlTreeView_AfterSelect(object sender, SelectEventArgs e)
        {
            // UpdateNode also calls this handler with null sender and arguments, so it works only
            // from the control's own selection state.
            if (this.SelectedNodes.Count == 1)
            {
                // ToolTip
                if (this.input_AutoToolTip && this.private_AutoToolTipOverride)
                {
                    // The tooltip shows the node's description, Key2.
                    this.private_ToolTip_ctlTreeView.SetToolTip(this, this.SelectedNode.Key2);
                }

                // Reset the layout of the previously selected node
                if (private_ctlTreeNodePreviousSelected != null)
                {
                    // The previous node gets its normal colours back now that it is no longer
                    // selected.
                    this.SetNodeLayout(private_ctlTreeNodePreviousSelected);
                }

                // Set the layout of the selected node
                this.SetNodeLayout((ctlTreeNode)this.SelectedNodes[0]);

                // Store the selected node in a local variable
                private_ctlTreeNodePreviousSelected = (ctlTreeNode)this.SelectedNodes[0];
            }
        }

        /// <summary>
        /// DoubleClick event
        /// </summary>
        private void ctlTreeView_DoubleClick(object sender, EventArgs e)
        {
            // Double-click editing is off in load-on-demand and read-only modes.
            if (this.input_LoadOnDemand == false)
            {
                // Read-only mode turns off double-click editing. Menu actions are not affected by
                // input_IsReadOnly.
                if (this.input_IsReadOnly == false)
                {
                    if (this.input_DoubleClickToProperties)
                    {
                        // A double-click opens the form only with exactly one selected node.
                        if (this.SelectedNodes.Count == 1)
                        {
                            // The node is expanded before the form opens. Pressing OK then reloads
                            // the tree.
                            this.SelectedNode.ExpandAll();
                            this.NodeProperties();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// BeforeExpand event
        /// </summary>
        private void ctlTreeView_BeforeExpand(object sender, CancelableNodeEventArgs e)
        {

            // LoadOnDemand ?
            if (this.input_LoadOnDemand)
            {
                // Children are fetched only on the first expand of a node that has none. Nodes
                // with no rows in the database query again on every expand.
                if (e.TreeNode.Nodes.Count == 0)
                {
                    // The wait cursor shows while the node's children are queried.
                    Cursor.Current = Cursors.WaitCursor;
                    // The node's own level is passed. LoadTreeChild raises it by one, so children
                    // of a level-1 node become level 2.
                    LoadTreeChild((ctlTreeNode)e.TreeNode, ((ctlTreeNode)e.TreeNode).ID, ((ctlTreeNode)e.TreeNode).Level);
                }
            }
            // The cursor is reset on every expand, including expands where nothing was loaded.
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Resize event
        /// </summary>
        private void ctlTreeView_Resize(object sender, EventArgs e)
        {

        }
        #endregion ControlEvents
    }
}
