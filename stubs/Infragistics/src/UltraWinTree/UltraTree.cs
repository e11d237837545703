// Stand-in for the Infragistics UltraWinTree UltraTree: a WinForms TreeView inside, with nodes, selection, appearances and the tree's events.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void BeforeNodeChangedEventHandler(object sender, CancelableNodeEventArgs e);
    public delegate void InitializeDataNodeEventHandler(object sender, InitializeDataNodeEventArgs e);
    public delegate void AfterDataNodesCollectionPopulatedEventHandler(object sender, AfterDataNodesCollectionPopulatedEventArgs e);

    public enum NodeConnectorStyle { Default, None, Dotted, Dashed, Solid, Inset }

    public enum ViewStyle { Default, Standard, OutlookExpress, Grid, FreeForm }

    public class SelectEventArgs : EventArgs
    {
        internal SelectEventArgs() { }
    }

    public class CancelableNodeEventArgs : CancelEventArgs
    {
        internal CancelableNodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; private set; }
    }

    /// <summary>For a data-bound tree; the stand-in tree is filled by code and never raises the data events.</summary>
    public class InitializeDataNodeEventArgs : EventArgs
    {
        internal InitializeDataNodeEventArgs(UltraTreeNode node) { Node = node; }
        public UltraTreeNode Node { get; private set; }
    }

    public class AfterDataNodesCollectionPopulatedEventArgs : EventArgs
    {
        internal AfterDataNodesCollectionPopulatedEventArgs(TreeNodesCollection nodes) { Nodes = nodes; }
        public TreeNodesCollection Nodes { get; private set; }
    }

    /// <summary>Node appearances of the whole tree or of one node (a node's own settings win).</summary>
    public class Override
    {
        private readonly AppearanceSet appearances;

        internal Override(Action changed) { appearances = new AppearanceSet(changed); }

        internal Appearance Peek(string name) { return appearances.Peek(name); }

        public Appearance NodeAppearance { get { return appearances.Get("NodeAppearance"); } set { appearances.Set("NodeAppearance", value); } }
        public Appearance ActiveNodeAppearance { get { return appearances.Get("ActiveNodeAppearance"); } set { appearances.Set("ActiveNodeAppearance", value); } }
        public Appearance SelectedNodeAppearance { get { return appearances.Get("SelectedNodeAppearance"); } set { appearances.Set("SelectedNodeAppearance", value); } }
        public Appearance ExpandedNodeAppearance { get { return appearances.Get("ExpandedNodeAppearance"); } set { appearances.Set("ExpandedNodeAppearance", value); } }
    }

    public class UltraTree : Control, ISupportInitialize
    {
        private readonly TreeView view;
        private readonly ImageList images = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(16, 16) };
        private readonly Dictionary<Image, string> imageKeys = new Dictionary<Image, string>();
        private readonly AppearanceProperty appearance;
        private UIElementBorderStyle borderStyle;
        private NodeConnectorStyle connectorStyle;

        public UltraTree()
        {
            view = new TreeView { Dock = DockStyle.Fill, HideSelection = true, ImageList = images, ShowLines = true, ShowRootLines = true };
            Controls.Add(view);
            Nodes = new TreeNodesCollection(this, null, view.Nodes);
            SelectedNodes = new SelectedNodesCollection(this);
            Override = new Override(RefreshAppearances);
            appearance = new AppearanceProperty(this, a => { a.ApplyTo(view); });
            view.AfterSelect += (s, e) => { RefreshAppearances(); AfterSelect?.Invoke(this, new SelectEventArgs()); };
            view.BeforeExpand += (s, e) =>
            {
                UltraTreeNode n = UltraTreeNode.Of(e.Node);
                if (n == null || BeforeExpand == null) return;
                CancelableNodeEventArgs args = new CancelableNodeEventArgs(n);
                BeforeExpand(this, args);
                e.Cancel = args.Cancel;
            };
            view.AfterExpand += (s, e) => RefreshAppearances(UltraTreeNode.Of(e.Node));
            view.AfterCollapse += (s, e) => RefreshAppearances(UltraTreeNode.Of(e.Node));
            view.MouseDown += (s, e) => OnMouseDown(Translate(e));
            view.MouseUp += (s, e) => OnMouseUp(Translate(e));
            view.MouseMove += (s, e) => OnMouseMove(Translate(e));
            view.Click += (s, e) => OnClick(e);
            view.DoubleClick += (s, e) => OnDoubleClick(e);
            view.KeyDown += (s, e) => OnKeyDown(e);
            view.KeyUp += (s, e) => OnKeyUp(e);
            view.KeyPress += (s, e) => OnKeyPress(e);
            view.DragEnter += (s, e) => OnDragEnter(e);
            view.DragOver += (s, e) => OnDragOver(e);
            view.DragDrop += (s, e) => OnDragDrop(e);
            view.DragLeave += (s, e) => OnDragLeave(e);
        }

        public event AfterNodeSelectEventHandler AfterSelect;
        public event BeforeNodeChangedEventHandler BeforeExpand;
        /// <summary>Raised only by a data-bound tree; the stand-in tree is filled by code.</summary>
        public event InitializeDataNodeEventHandler InitializeDataNode;
        /// <summary>Raised only by a data-bound tree; the stand-in tree is filled by code.</summary>
        public event AfterDataNodesCollectionPopulatedEventHandler AfterDataNodesCollectionPopulated;

        internal TreeView View { get { return view; } }

        public TreeNodesCollection Nodes { get; private set; }

        public SelectedNodesCollection SelectedNodes { get; private set; }

        public Override Override { get; private set; }

        public Appearance Appearance { get { return appearance.Value; } set { appearance.Value = value; } }

        /// <summary>The node with the focus; setting it selects the node.</summary>
        public UltraTreeNode ActiveNode
        {
            get { return UltraTreeNode.Of(view.SelectedNode); }
            set { view.SelectedNode = value == null ? null : value.TreeNode; }
        }

        public new UIElementBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; view.BorderStyle = BorderStyles.ToWinForms(value, System.Windows.Forms.BorderStyle.Fixed3D); }
        }

        /// <summary>Kept; the TreeView draws its own focus.</summary>
        public IUIElementDrawFilter DrawFilter { get; set; }

        public bool FullRowSelect { get { return view.FullRowSelect; } set { view.FullRowSelect = value; } }
        public bool HideSelection { get { return view.HideSelection; } set { view.HideSelection = value; } }
        public bool ShowLines { get { return view.ShowLines; } set { view.ShowLines = value; } }
        public bool ShowRootLines { get { return view.ShowRootLines; } set { view.ShowRootLines = value; } }

        public NodeConnectorStyle NodeConnectorStyle
        {
            get { return connectorStyle; }
            set { connectorStyle = value; if (value == NodeConnectorStyle.None) view.ShowLines = false; }
        }

        /// <summary>The TreeView draws one style; the value is kept.</summary>
        public ViewStyle ViewStyle { get; set; }

        public Color ExpansionIndicatorColor { get; set; }
        public Image ExpansionIndicatorImageCollapsed { get; set; }
        public Image ExpansionIndicatorImageCollapsedHotTracked { get; set; }
        public Image ExpansionIndicatorImageExpanded { get; set; }
        public Image ExpansionIndicatorImageExpandedHotTracked { get; set; }

        public override bool AllowDrop
        {
            get { return base.AllowDrop; }
            set { base.AllowDrop = value; view.AllowDrop = value; }
        }

        public override ContextMenuStrip ContextMenuStrip
        {
            get { return base.ContextMenuStrip; }
            set { base.ContextMenuStrip = value; view.ContextMenuStrip = value; }
        }

        public void BeginUpdate() { view.BeginUpdate(); }

        public void EndUpdate() { view.EndUpdate(); }

        public void ExpandAll() { view.ExpandAll(); }

        public void CollapseAll() { view.CollapseAll(); }

        /// <summary>The node at a point in the tree's client coordinates, or null.</summary>
        public UltraTreeNode GetNodeFromPoint(Point point)
        {
            Point p = view.PointToClient(PointToScreen(point));
            return UltraTreeNode.Of(view.GetNodeAt(p));
        }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            view.Focus();
        }

        private MouseEventArgs Translate(MouseEventArgs e)
        {
            Point p = PointToClient(view.PointToScreen(e.Location));
            return new MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta);
        }

        /// <summary>The image-list key of an image, added on first use.</summary>
        internal string ImageKey(Image image)
        {
            if (image == null) return null;
            string key;
            if (!imageKeys.TryGetValue(image, out key))
            {
                key = "i" + imageKeys.Count;
                imageKeys[image] = key;
                images.Images.Add(key, image);
            }
            return key;
        }

        internal void RefreshAppearances()
        {
            foreach (TreeNode tn in view.Nodes) RefreshAppearances(UltraTreeNode.Of(tn), true);
        }

        internal void RefreshAppearances(UltraTreeNode node) { RefreshAppearances(node, false); }

        private void RefreshAppearances(UltraTreeNode node, bool deep)
        {
            if (node == null) return;
            node.ApplyLook(this);
            if (!deep) return;
            foreach (TreeNode child in node.TreeNode.Nodes) RefreshAppearances(UltraTreeNode.Of(child), true);
        }
    }

    public class UltraTreeNode
    {
        private readonly TreeNode treeNode;

        public UltraTreeNode() : this(null, "") { }

        public UltraTreeNode(string key) : this(key, key) { }

        public UltraTreeNode(string key, string text)
        {
            treeNode = new TreeNode(text ?? "") { Tag = this };
            Key = key;
            Nodes = new TreeNodesCollection(null, this, treeNode.Nodes);
            Override = new Override(() => { UltraTree t = Tree; if (t != null) ApplyLook(t); });
            LeftImages = new ImagesCollection(this);
        }

        internal TreeNode TreeNode { get { return treeNode; } }

        internal static UltraTreeNode Of(TreeNode tn) { return tn == null ? null : tn.Tag as UltraTreeNode; }

        /// <summary>The tree that shows the node, or null while it is not in a tree.</summary>
        internal UltraTree Tree { get { return treeNode.TreeView == null ? null : treeNode.TreeView.Parent as UltraTree; } }

        public string Key { get; set; }

        public string Text { get { return treeNode.Text; } set { treeNode.Text = value ?? ""; } }

        public TreeNodesCollection Nodes { get; private set; }

        public Override Override { get; private set; }

        public ImagesCollection LeftImages { get; private set; }

        public UltraTreeNode Parent { get { return Of(treeNode.Parent); } }

        public int Index { get { return treeNode.Index; } }

        public bool Selected
        {
            get { return treeNode.TreeView != null && treeNode.TreeView.SelectedNode == treeNode; }
            set
            {
                TreeView tv = treeNode.TreeView;
                if (tv == null) return;
                if (value) tv.SelectedNode = treeNode;
                else if (tv.SelectedNode == treeNode) tv.SelectedNode = null;
            }
        }

        public void ExpandAll() { treeNode.ExpandAll(); }

        public void CollapseAll() { treeNode.Collapse(false); }

        public void Remove() { treeNode.Remove(); }

        /// <summary>Moves the node to the end of another node collection.</summary>
        public void Reposition(TreeNodesCollection nodes)
        {
            treeNode.Remove();
            nodes.Add(this);
        }

        internal void ApplyLook(UltraTree tree)
        {
            Appearance own = Override.Peek("NodeAppearance"), all = tree.Override.Peek("NodeAppearance");
            Color fore = Pick(own, all, a => a.ForeColor), back = Pick(own, all, a => a.BackColor);
            if (treeNode.IsExpanded)
            {
                Appearance ownE = Override.Peek("ExpandedNodeAppearance"), allE = tree.Override.Peek("ExpandedNodeAppearance");
                Color f = Pick(ownE, allE, a => a.ForeColor), b = Pick(ownE, allE, a => a.BackColor);
                if (!f.IsEmpty) fore = f;
                if (!b.IsEmpty) back = b;
            }
            treeNode.ForeColor = fore;
            treeNode.BackColor = back.IsEmpty || back.A == 255 ? back : Color.FromArgb(255, back);
            Appearance fontSource = own != null && own.GetFont(tree.View.Font) != null ? own : all;
            treeNode.NodeFont = fontSource == null ? null : fontSource.GetFont(tree.View.Font);
            string key = tree.ImageKey(LeftImages.Count > 0 ? LeftImages[0] as Image : null);
            treeNode.ImageKey = key ?? "";
            treeNode.SelectedImageKey = key ?? "";
        }

        private static Color Pick(Appearance own, Appearance all, Func<Appearance, Color> get)
        {
            Color c = own == null ? Color.Empty : get(own);
            if (c.IsEmpty && all != null) c = get(all);
            return c;
        }

        public override string ToString() { return Text; }
    }

    public class TreeNodesCollection : IEnumerable
    {
        private readonly UltraTree tree;
        private readonly UltraTreeNode owner;
        private readonly TreeNodeCollection nodes;

        internal TreeNodesCollection(UltraTree tree, UltraTreeNode owner, TreeNodeCollection nodes)
        {
            this.tree = tree;
            this.owner = owner;
            this.nodes = nodes;
        }

        public int Count { get { return nodes.Count; } }

        public UltraTreeNode this[int index] { get { return UltraTreeNode.Of(nodes[index]); } }

        public UltraTreeNode Add(string text)
        {
            UltraTreeNode n = new UltraTreeNode(text, text);
            Add(n);
            return n;
        }

        /// <summary>Adds the node with its child nodes; returns its position.</summary>
        public int Add(UltraTreeNode node)
        {
            int index = nodes.Add(node.TreeNode);
            UltraTree t = tree ?? (owner == null ? null : owner.Tree);
            if (t != null) Look(t, node);
            return index;
        }

        private static void Look(UltraTree t, UltraTreeNode node)
        {
            node.ApplyLook(t);
            foreach (TreeNode child in node.TreeNode.Nodes) { UltraTreeNode n = UltraTreeNode.Of(child); if (n != null) Look(t, n); }
        }

        public void Clear() { nodes.Clear(); }

        public IEnumerator GetEnumerator()
        {
            List<UltraTreeNode> list = new List<UltraTreeNode>();
            foreach (TreeNode tn in nodes) { UltraTreeNode n = UltraTreeNode.Of(tn); if (n != null) list.Add(n); }
            return list.GetEnumerator();
        }
    }

    public class SelectedNodesCollection : IEnumerable
    {
        private readonly UltraTree tree;

        internal SelectedNodesCollection(UltraTree tree) { this.tree = tree; }

        private List<UltraTreeNode> Items
        {
            get
            {
                List<UltraTreeNode> list = new List<UltraTreeNode>();
                UltraTreeNode n = UltraTreeNode.Of(tree.View.SelectedNode);
                if (n != null) list.Add(n);
                return list;
            }
        }

        public int Count { get { return Items.Count; } }

        public UltraTreeNode this[int index] { get { return Items[index]; } }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    /// <summary>The images left of a node's text; the first is shown.</summary>
    public class ImagesCollection : IEnumerable
    {
        private readonly UltraTreeNode node;
        private readonly List<object> items = new List<object>();

        internal ImagesCollection(UltraTreeNode node) { this.node = node; }

        public int Count { get { return items.Count; } }

        public object this[int index] { get { return items[index]; } }

        public int Add(object image)
        {
            items.Add(image);
            Changed();
            return items.Count - 1;
        }

        public void Clear()
        {
            items.Clear();
            Changed();
        }

        private void Changed()
        {
            UltraTree t = node.Tree;
            if (t != null) node.ApplyLook(t);
        }

        public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }
    }
}
