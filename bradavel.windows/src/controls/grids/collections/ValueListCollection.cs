using System;
using System.Collections;
using Infragistics.Win;

namespace bradavel.windows.controls.grids.collections
{
	/// <summary>
	/// A value list for the cells of one column, named by the column.
	/// </summary>
	public class ValueListCollectionItem
	{
		public string return_CellName = "";
		public ValueList return_ValueList;

		public ValueListCollectionItem(string _CellName, ValueList _ValueList)
		{
			return_CellName = _CellName;
			return_ValueList = _ValueList;
		}
	}

	/// <summary>
	/// The value lists a grid puts on its columns, read by enumeration.
	/// </summary>
	public class ValueListCollection : System.Collections.CollectionBase
	{
		#region Index & Items:

		/// <summary>
		/// Duplicates are not rejected; the grid applies every item whose name matches.
		/// </summary>
		public void Add(ValueListCollectionItem _Item)
		{
			List.Add(_Item);
		}

		public void Add(string _CellName, ValueList _ValueList)
		{
			ValueListCollectionItem lItem = new ValueListCollectionItem(_CellName, _ValueList);
			List.Add(lItem);
		}

		#endregion
	}
}
