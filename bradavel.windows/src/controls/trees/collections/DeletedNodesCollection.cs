/*
 * Typed list of deleted tree node IDs, each held in a small wrapper item. Duplicate IDs are
 * allowed. Find walks the list and returns the first item with the ID, or null. Remove, Contains
 * and IndexOf compare by reference, so a new item with an existing ID is not found by them.
 */
using System;
using System.Collections;

namespace bradavel.windows.controls.trees.collections
{
	public class DeletedNodesCollectionItem
	{
		/// <summary>
		/// Public and writable, so an item's ID can change after it is added.
		/// </summary>
		public int return_NodeID = 0;
		
		public DeletedNodesCollectionItem(int _NodeID)
		{
			return_NodeID = _NodeID;
		}
	}

	public class DeletedNodesCollection : System.Collections.CollectionBase
	{
		#region Index & Items:

        public void Add(DeletedNodesCollectionItem _Item)
        {            
            List.Add(_Item);
        }

        /// <summary>
        /// Always adds a new wrapper; adding the same ID twice gives two entries.
        /// </summary>
        public void Add(int _NodeID) 
		{
            DeletedNodesCollectionItem lItem = new DeletedNodesCollectionItem(_NodeID);
			List.Add(lItem);
        }

        public void Remove(DeletedNodesCollectionItem _item)
        {            
            List.Remove(_item);
        }

        public bool Contains(DeletedNodesCollectionItem _item)
        {           
            return(List.Contains(_item));
        }

        /// <summary>
        /// Linear search; with IDs 5, 7, 5, Find(5) returns the item at index 0.
        /// </summary>
        public DeletedNodesCollectionItem Find(int _NodeID)
        {
            for (int i = 0; i < List.Count; i++)
			{
                if (((DeletedNodesCollectionItem)List[i]).return_NodeID == _NodeID)
                {
                    return (DeletedNodesCollectionItem)List[i];
                }
			}
			return null;
        }

        public int IndexOf(DeletedNodesCollectionItem _item)
        {
           return List.IndexOf(_item);
        }

        public void CopyTo(DeletedNodesCollectionItem[] _array,int _index)
        {
            List.CopyTo(_array, _index);
        }  

        public DeletedNodesCollectionItem this [int _index]
        {
            get 
            {
                // Each stored item is cast on read; anything that is not a
                // DeletedNodesCollectionItem throws here.
                return (DeletedNodesCollectionItem)List[_index];
            }
         
            set
            {                
                List[_index] = value;
            }
        }

		#endregion
	}
}
