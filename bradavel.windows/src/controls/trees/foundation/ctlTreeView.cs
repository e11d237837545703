/*
 * A tree control built on the Infragistics UltraTree that draws its colours and fonts from a
 * layout store and reports selection as a single typed node. SetLayout styles the whole tree. It
 * builds five new Appearance objects: the control's own, plus the node, active-node, selected-node
 * and expanded-node overrides. SetNodeLayout builds the four override appearances for one node,
 * reading the same "ctlTreeView.Override.*" keys. Each colour comes from clsLayout.GetLayout under
 * _Variables.static_LayoutNamespace, the font is added by SetFont, and only then is the object
 * assigned. The constructor sets only HideSelection, so no layout applies until one of these two
 * methods is called.
 */
namespace bradavel.windows.controls.trees.foundation
{
    using Infragistics.Win.UltraWinTree;
    using bradavel;
    using bradavel.languages.foundation;
    using _Variables = bradavel.windows._Variables;
    using bradavel.foundation.settings;
    using bradavel.layout.windows;
    using bradavel.windows.drawfilters;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    /// <summary>
    /// Adds typed single-node selection and layout loading on top of UltraTree. Every node cast in
    /// this class assumes the tree holds ctlTreeNode instances.
    /// </summary>
    public class ctlTreeView : UltraTree
    {
        public System.Windows.Forms.Form input_Parent;

        clsLanguages private_clsLanguages = new clsLanguages();
        clsSettings private_clsSettings = new clsSettings();
        /// <summary>
        /// This is the one layout source for both SetLayout and SetNodeLayout. Each control
        /// instance creates its own.
        /// </summary>
        clsLayout private_clsLayout = new clsLayout();


        public ctlTreeView()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Setting HideSelection to false keeps selected nodes highlighted after the control loses
        /// focus. ResumeLayout(false) resumes layout without forcing an immediate layout pass.
        /// </summary>
        private void InitializeComponent()
        {
            this.HideSelection = false;
            ((ISupportInitialize)this).EndInit();
            base.ResumeLayout(false);
        }

        private bool Initialize()
        {
            return true;
        }

        /// <summary>
        /// Presents the multi-selection collection as one node. If several nodes are selected, only
        /// the one at index 0 is reported.
        /// </summary>
        public virtual ctlTreeNode SelectedNode
        {
            get
            {
                // An empty selection gives null rather than an index error.
                if (this.SelectedNodes.Count != 0)
                {
                    // The hard cast throws InvalidCastException if the first selected node is a
                    // plain UltraTreeNode rather than a ctlTreeNode.
                    return (ctlTreeNode)this.SelectedNodes[0];
                }
                return null;
            }
            set
            {
                if (value != null)
                {
                    if (this.Nodes.Count != 0)
                    {
                        // value itself is selected, at whatever level it sits. A null value or a
                        // tree with no root nodes leaves the current selection unchanged.
                        value.Selected = true;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the control itself, typed as ctlTreeView. Code that reaches the tree through
        /// this property gets the same instance.
        /// </summary>
        public ctlTreeView TreeView
        {
            get
            {
                return this;
            }
        }

        /// <summary>
        /// Builds each appearance from scratch rather than editing the existing one. Calling it
        /// again replaces all five Appearance objects.
        /// </summary>
        public void SetLayout()
        {
            // All lookups below go through this single instance, using full dotted keys under the
            // same namespace.
            clsLayout layout = this.private_clsLayout;

            // Installs a new NoFocusRect draw filter, replacing any draw filter set before this
            // call. BorderStyle None removes the control's outer border.
            this.DrawFilter = new NoFocusRect();
            base.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;

            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();

            // The current value goes in alongside the key, and the result is unboxed to Color. If
            // GetLayout returns null, the unboxing throws NullReferenceException; any other type
            // throws InvalidCastException. The reads come before the assignment to
            // this.Appearance, so they see the appearance in place before this call.
            appearance.BackColor = (Color)layout.GetLayout("ctlTreeView.Appearance.BackColor", this.Appearance.BackColor, _Variables.static_LayoutNamespace);
            appearance.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Appearance.BackColor2", this.Appearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance.ForeColor = (Color)layout.GetLayout("ctlTreeView.Appearance.ForeColor", this.Appearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance.BorderColor = (Color)layout.GetLayout("ctlTreeView.Appearance.BorderColor", this.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Appearance.BorderColor2", this.Appearance.BorderColor2, _Variables.static_LayoutNamespace);

            // SetFont gets the key prefix, not a full key. Because the appearance is passed by
            // ref, SetFont may replace the object itself, and the assignment below uses whatever
            // it leaves in the variable.
            layout.SetFont(ref appearance, "ctlTreeView.Appearance", _Variables.static_LayoutNamespace);

            this.Appearance = appearance;

            // The node override is the default look for every node that has no appearance of its
            // own.
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();

            appearance1.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BackColor", this.Override.NodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance1.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BackColor2", this.Override.NodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance1.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.ForeColor", this.Override.NodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance1.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BorderColor", this.Override.NodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance1.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BorderColor2", this.Override.NodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance1, "ctlTreeView.Override.NodeAppearance", _Variables.static_LayoutNamespace);

            // Assigning a new object replaces the override outright, dropping any property it set
            // that is not rebuilt above.
            this.Override.NodeAppearance = appearance1;


            // The active-node appearance is built the same way from its own key set. Its colours
            // are read from the current ActiveNodeAppearance before it is replaced.
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();

            appearance2.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BackColor", this.Override.ActiveNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance2.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BackColor2", this.Override.ActiveNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance2.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.ForeColor", this.Override.ActiveNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance2.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BorderColor", this.Override.ActiveNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance2.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BorderColor2", this.Override.ActiveNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance2, "ctlTreeView.Override.ActiveNodeAppearance", _Variables.static_LayoutNamespace);

            this.Override.ActiveNodeAppearance = appearance2;

            // The selected-node appearance follows the same five-colour-plus-font pattern.
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();

            appearance3.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BackColor", this.Override.SelectedNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance3.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BackColor2", this.Override.SelectedNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance3.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.ForeColor", this.Override.SelectedNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance3.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BorderColor", this.Override.SelectedNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance3.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BorderColor2", this.Override.SelectedNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance3, "ctlTreeView.Override.SelectedNodeAppearance", _Variables.static_LayoutNamespace);

            this.Override.SelectedNodeAppearance = appearance3;

            // Expanded-node styling is the last block, so it is the final override written on each
            // call.
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();

            appearance4.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BackColor", this.Override.ExpandedNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance4.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BackColor2", this.Override.ExpandedNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance4.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.ForeColor", this.Override.ExpandedNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance4.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BorderColor", this.Override.ExpandedNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance4.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BorderColor2", this.Override.ExpandedNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance4, "ctlTreeView.Override.ExpandedNodeAppearance", _Variables.static_LayoutNamespace);

            this.Override.ExpandedNodeAppearance = appearance4;
        }

        /// <summary>
        /// Styles one node with the same keys as the tree-wide overrides. The result differs from
        /// the tree's settings only where GetLayout makes use of the node's current value. A null
        /// node throws NullReferenceException at the first read of its Override.
        /// </summary>
        public void SetNodeLayout(ctlTreeNode _ctlTreeNode)
        {
            clsLayout layout = this.private_clsLayout;

            // These two tree-wide settings are reset on every call. Styling many nodes repeats
            // them once per node and leaves a fresh NoFocusRect each time.
            this.DrawFilter = new NoFocusRect();
            base.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;

            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();

            // The second argument is read from the node's own override, not the tree's. For a node
            // that has never been styled, this is whatever the node's Override holds by default.
            appearance.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BackColor", _ctlTreeNode.Override.NodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BackColor2", _ctlTreeNode.Override.NodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.ForeColor", _ctlTreeNode.Override.NodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BorderColor", _ctlTreeNode.Override.NodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.NodeAppearance.BorderColor2", _ctlTreeNode.Override.NodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            // The font prefix matches the tree-level node override, so tree and node fonts come
            // from the same settings.
            layout.SetFont(ref appearance, "ctlTreeView.Override.NodeAppearance", _Variables.static_LayoutNamespace);

            // Only this node's Override is replaced; sibling and parent nodes keep their
            // appearances.
            _ctlTreeNode.Override.NodeAppearance = appearance;

            // There is no control-level Appearance step here, so only the four override
            // appearances are rebuilt for the node.
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();

            appearance2.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BackColor", _ctlTreeNode.Override.ActiveNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance2.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BackColor2", _ctlTreeNode.Override.ActiveNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance2.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.ForeColor", _ctlTreeNode.Override.ActiveNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance2.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BorderColor", _ctlTreeNode.Override.ActiveNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance2.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ActiveNodeAppearance.BorderColor2", _ctlTreeNode.Override.ActiveNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance2, "ctlTreeView.Override.ActiveNodeAppearance", _Variables.static_LayoutNamespace);

            // Replacing the node's active appearance does not change which node is active.
            _ctlTreeNode.Override.ActiveNodeAppearance = appearance2;

            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();

            appearance3.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BackColor", _ctlTreeNode.Override.SelectedNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance3.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BackColor2", _ctlTreeNode.Override.SelectedNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);

            appearance3.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.ForeColor", _ctlTreeNode.Override.SelectedNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance3.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BorderColor", _ctlTreeNode.Override.SelectedNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance3.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.SelectedNodeAppearance.BorderColor2", _ctlTreeNode.Override.SelectedNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance3, "ctlTreeView.Override.SelectedNodeAppearance", _Variables.static_LayoutNamespace);

            // The node's selected appearance is written whether or not the node is currently
            // selected.
            _ctlTreeNode.Override.SelectedNodeAppearance = appearance3;

            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();

            appearance4.BackColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BackColor", _ctlTreeNode.Override.ExpandedNodeAppearance.BackColor, _Variables.static_LayoutNamespace);
            appearance4.BackColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BackColor2", _ctlTreeNode.Override.ExpandedNodeAppearance.BackColor2, _Variables.static_LayoutNamespace);
            // As in SetLayout, the expanded appearance is written even if the node has no children
            // to expand.
            appearance4.ForeColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.ForeColor", _ctlTreeNode.Override.ExpandedNodeAppearance.ForeColor, _Variables.static_LayoutNamespace);

            appearance4.BorderColor = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BorderColor", _ctlTreeNode.Override.ExpandedNodeAppearance.BorderColor, _Variables.static_LayoutNamespace);
            appearance4.BorderColor2 = (Color)layout.GetLayout("ctlTreeView.Override.ExpandedNodeAppearance.BorderColor2", _ctlTreeNode.Override.ExpandedNodeAppearance.BorderColor2, _Variables.static_LayoutNamespace);

            layout.SetFont(ref appearance4, "ctlTreeView.Override.ExpandedNodeAppearance", _Variables.static_LayoutNamespace);

            // After this line, all four override appearances on the node are new objects. Any
            // earlier appearance assigned to them by other code is gone.
            _ctlTreeNode.Override.ExpandedNodeAppearance = appearance4;
        }
    }
}
