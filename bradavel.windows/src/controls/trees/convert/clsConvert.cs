/*
 * Copies an Infragistics tree into a standard WinForms TreeView, keeping each node's text, fore
 * color and an icon made from its first left image. The public entry creates top-level nodes and
 * hands each to the recursive method, which fills in that node and its children. All nodes share
 * one ImageList, and each node's ImageIndex points at the image added last for it.
 */
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using bradavel.windows.controls.trees.foundation;

namespace bradavel.windows.controls.trees.convert
{
	public class clsConvert
	{
		// ConvertUltraTreeViewToTreeView //

		public void ConvertUltraTreeViewToTreeView(UltraTree _SourceTreeView, TreeView _TargetTreeView)
		{
			// Image Lists //
			ImageList lImageList = new ImageList();
			// The target's image list is replaced by a new empty one; every node must be a
			// ctlTreeNode and have a Bitmap at LeftImages[0], or the casts throw.
			_TargetTreeView.ImageList = lImageList;

			// Loop through nodes //
			foreach (ctlTreeNode lItem in _SourceTreeView.Nodes)
			{
				// New node //
				TreeNode lTreeNode = new TreeNode();
				lTreeNode.Text = lItem.Text;
				lTreeNode.ForeColor = lItem.Override.NodeAppearance.ForeColor;
				lImageList.Images.Add(new bradavel.windows.convert.clsConvert().GetIconFromBitmap((System.Drawing.Bitmap)lItem.LeftImages[0]));
				lTreeNode.ImageIndex = lImageList.Images.Count - 1;
				ConvertUltraTreeNodeToTreeNode(lItem, ref lTreeNode, ref lImageList);
				_TargetTreeView.Nodes.Add(lTreeNode);
			}
		}

		/// <summary>
		/// Called with a node that already exists; it sets that node's fields again and then
		/// recurses into its children, going depth first.
		/// </summary>
		public void ConvertUltraTreeNodeToTreeNode(ctlTreeNode _SourceTreeNode, ref TreeNode _TargetTreeNode, ref ImageList _ImageList)
		{
			// Current node //
			_TargetTreeNode.Text = _SourceTreeNode.Text;
			_TargetTreeNode.ForeColor = _SourceTreeNode.Override.NodeAppearance.ForeColor;
			_ImageList.Images.Add(new bradavel.windows.convert.clsConvert().GetIconFromBitmap((System.Drawing.Bitmap)_SourceTreeNode.LeftImages[0]));
			// Images are added in visiting order, so Count - 1 is the index of the image just
			// added for this node.
			_TargetTreeNode.ImageIndex = _ImageList.Images.Count - 1;

			// Loop through nodes //
			foreach (ctlTreeNode lItem in _SourceTreeNode.Nodes)
			{
				// New node //
				TreeNode lTreeNode = new TreeNode();
				lTreeNode.Text = lItem.Text;
				lTreeNode.ForeColor = lItem.Override.NodeAppearance.ForeColor;
				_ImageList.Images.Add(new bradavel.windows.convert.clsConvert().GetIconFromBitmap((System.Drawing.Bitmap)lItem.LeftImages[0]));
				lTreeNode.ImageIndex = _ImageList.Images.Count - 1;
				// The list is passed by ref through every level, so every node's image lands in
				// the one list that is attached to the target tree.
				ConvertUltraTreeNodeToTreeNode(lItem, ref lTreeNode, ref _ImageList);
				_TargetTreeNode.Nodes.Add(lTreeNode);
			}
		}
	}
}
