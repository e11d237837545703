/*
 * Carries the DeletedNodesCollection for an after-nodes-deleted event. The constructor stores the
 * given collection unchanged in a public field for handlers to read.
 */
using System.Windows.Forms;
using bradavel.windows.controls.trees.collections;

namespace bradavel.windows.controls.trees.events
{
    public class AfterNodesDeleted_EventArguments
    {
        public DeletedNodesCollection return_DeletedNodeIDs;

        public AfterNodesDeleted_EventArguments(DeletedNodesCollection _DeletedNodeIDs)
        {
            return_DeletedNodeIDs = _DeletedNodeIDs;
        }
    }
}
