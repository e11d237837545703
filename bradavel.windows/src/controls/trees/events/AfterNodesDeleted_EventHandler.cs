/*
 * Signature for handlers that receive the deleted-nodes event data and return nothing.
 */
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;

namespace bradavel.windows.controls.trees.events
{
    public delegate void AfterNodesDeleted_EventHandler(AfterNodesDeleted_EventArguments e);
}
