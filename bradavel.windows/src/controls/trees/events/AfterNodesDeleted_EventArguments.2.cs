/*
 * Event data carrying the deleted tree nodes as an untyped ArrayList; the constructor stores the
 * caller's list by reference, and a public setter lets any holder replace it later.
 */
using System.Collections;
using Infragistics.Win.UltraWinTree;

namespace bradavel.windows.controls.trees.events
{
    public class AfterNodesDeleted_EventArguments
    {
        #region constructors

            public AfterNodesDeleted_EventArguments(ArrayList _DeletedNodesList)
            {
                this.input_DeletedNodesList = _DeletedNodesList;
            }
        
        #endregion

        #region properties
        
            public ArrayList input_DeletedNodesList
            {
                get;
                set;
            }
        #endregion
    }
}
