/*
 * Provides four typed list wrappers over CollectionBase, each paired with an item class that only
 * carries public fields: a query with a table name, a parent/child column relation with a nesting
 * flag, a header string and a footer string. Callers either build an item themselves or pass the
 * raw values to the second Add overload, which constructs the item for them. Reads come back
 * through the typed indexer, which casts the stored object. The wrappers share no state, and none
 * of them sorts, deduplicates or validates the strings.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace bradavel.data.collections
{
	/// <summary>
	/// Serves only as a container for the nested types and has no members of its own.
	/// </summary>
	public class clsCollections
	{

		/// <summary>
		/// Fields are public and writable after construction, so an item already held in a
		/// collection can be changed in place without adding it again.
		/// </summary>
		public class XMLQueryCollectionItem
		{

			public string return_Query = "";
			public string return_TableName = "";

			public XMLQueryCollectionItem(string Query, string TableName)
			{
				return_Query = Query;
				return_TableName = TableName;
			}
		}

		/// <summary>
		/// Remove, Contains and IndexOf compare by object identity, because the item class does not
		/// override Equals: a new item with the same Query and TableName is not found.
		/// </summary>
		public class XMLQueryCollection : System.Collections.CollectionBase
		{

			/// <summary>
			/// Adding null throws ArgumentNullException from CollectionBase's validation, so the
			/// list never holds a null item.
			/// </summary>
			public void Add(clsCollections.XMLQueryCollectionItem local_Item)
			{
				List.Add(local_Item);
			}

			public void Add(string Query, string TableName)
			{
				clsCollections.XMLQueryCollectionItem Item = new clsCollections.XMLQueryCollectionItem(Query, TableName);
				List.Add(Item);
			}

			/// <summary>
			/// Removing an item that is not in the list throws ArgumentException rather than doing
			/// nothing.
			/// </summary>
			public void Remove(clsCollections.XMLQueryCollectionItem local_item)
			{
				List.Remove(local_item);
			}

			public bool Contains(clsCollections.XMLQueryCollectionItem local_item)
			{
				return List.Contains(local_item);
			}

			public int IndexOf(clsCollections.XMLQueryCollectionItem local_item)
			{
				return List.IndexOf(local_item);
			}

			public void CopyTo(clsCollections.XMLQueryCollectionItem[] array, int index)
			{
				List.CopyTo(array, index);
			}

			/// <summary>
			/// The getter casts the stored object back to the item type; an index outside
			/// 0..Count-1 throws ArgumentOutOfRangeException.
			/// </summary>
			public clsCollections.XMLQueryCollectionItem this[int index]
			{
				get
				{
					return (clsCollections.XMLQueryCollectionItem)List[index];
				}
				set
				{
					List[index] = value;
				}
			}
		}

		/// <summary>
		/// return_NestedTables starts as true, but the only constructor always overwrites it with
		/// the caller's value.
		/// </summary>
		public class XMLRelationCollectionItem
		{

			public string return_ParentTableName = "";
			public string return_ParentColumn = "";
			public string return_ChildTableName = "";
			public string return_ChildColumn = "";
			public bool return_NestedTables = true;


			public XMLRelationCollectionItem(string ParentTableName, string ParentColumn, string ChildTableName, string ChildColumn, bool NestedTables)
			{
				return_ParentTableName = ParentTableName;
				return_ParentColumn = ParentColumn;
				return_ChildTableName = ChildTableName;
				return_ChildColumn = ChildColumn;
				return_NestedTables = NestedTables;
			}

		}
		/// <summary>
		/// Follows the same pattern as XMLQueryCollection: lookup by identity, null rejected on
		/// Add, and Remove throws for an absent item.
		/// </summary>
		public class XMLRelationCollection : System.Collections.CollectionBase
		{

			public void Add(clsCollections.XMLRelationCollectionItem local_Item)
			{
				List.Add(local_Item);
			}

			/// <summary>
			/// Values are stored as parent table, parent column, child table, child column, flag;
			/// swapping the table arguments reverses the relation.
			/// </summary>
			public void Add(string ParentTableName, string ParentColumn, string ChildTableName, string ChildColumn, bool NestedTables)
			{
				clsCollections.XMLRelationCollectionItem Item = new clsCollections.XMLRelationCollectionItem(ParentTableName, ParentColumn, ChildTableName, ChildColumn, NestedTables);
				List.Add(Item);
			}

			public void Remove(clsCollections.XMLRelationCollectionItem local_item)
			{
				List.Remove(local_item);
			}

			public bool Contains(clsCollections.XMLRelationCollectionItem local_item)
			{
				return List.Contains(local_item);
			}

			public int IndexOf(clsCollections.XMLRelationCollectionItem local_item)
			{
				return List.IndexOf(local_item);
			}

			public void CopyTo(clsCollections.XMLRelationCollectionItem[] array, int index)
			{
				List.CopyTo(array, index);
			}

			public clsCollections.XMLRelationCollectionItem this[int index]
			{
				get
				{
					return (clsCollections.XMLRelationCollectionItem)List[index];
				}
				set
				{
					List[index] = value;
				}
			}
		}

		public class XMLHeaderCollectionItem
		{

			public string return_Header = "";

			public XMLHeaderCollectionItem(string Header)
			{
				return_Header = Header;
			}
		}

		/// <summary>
		/// Headers keep insertion order, and the same text can be added more than once because each
		/// Add creates a distinct item.
		/// </summary>
		public class XMLHeaderCollection : System.Collections.CollectionBase
		{

			public void Add(clsCollections.XMLHeaderCollectionItem local_Item)
			{
				List.Add(local_Item);
			}

			public void Add(string Header)
			{
				clsCollections.XMLHeaderCollectionItem Item = new clsCollections.XMLHeaderCollectionItem(Header);
				List.Add(Item);
			}

			public void Remove(clsCollections.XMLHeaderCollectionItem local_item)
			{
				List.Remove(local_item);
			}

			public bool Contains(clsCollections.XMLHeaderCollectionItem local_item)
			{
				return List.Contains(local_item);
			}

			public int IndexOf(clsCollections.XMLHeaderCollectionItem local_item)
			{
				return List.IndexOf(local_item);
			}

			public void CopyTo(clsCollections.XMLHeaderCollectionItem[] array, int index)
			{
				List.CopyTo(array, index);
			}

			public clsCollections.XMLHeaderCollectionItem this[int index]
			{
				get
				{
					return (clsCollections.XMLHeaderCollectionItem)List[index];
				}
				set
				{
					List[index] = value;
				}
			}
		}

		public class XMLFooterCollectionItem
		{

			public string return_Footer = "";

			public XMLFooterCollectionItem(string Footer)
			{
				return_Footer = Footer;
			}
		}

		/// <summary>
		/// Mirrors XMLHeaderCollection for footer strings, with the same ordering and duplicate
		/// behaviour.
		/// </summary>
		public class XMLFooterCollection : System.Collections.CollectionBase
		{

			public void Add(clsCollections.XMLFooterCollectionItem local_Item)
			{
				List.Add(local_Item);
			}

			public void Add(string Footer)
			{
				clsCollections.XMLFooterCollectionItem Item = new clsCollections.XMLFooterCollectionItem(Footer);
				List.Add(Item);
			}

			public void Remove(clsCollections.XMLFooterCollectionItem local_item)
			{
				List.Remove(local_item);
			}

			public bool Contains(clsCollections.XMLFooterCollectionItem local_item)
			{
				return List.Contains(local_item);
			}

			public int IndexOf(clsCollections.XMLFooterCollectionItem local_item)
			{
				return List.IndexOf(local_item);
			}

			public void CopyTo(clsCollections.XMLFooterCollectionItem[] array, int index)
			{
				List.CopyTo(array, index);
			}

			public clsCollections.XMLFooterCollectionItem this[int index]
			{
				get
				{
					return (clsCollections.XMLFooterCollectionItem)List[index];
				}
				set
				{
					List[index] = value;
				}
			}
		}
	}
}
