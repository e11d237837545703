using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;

namespace bradavel.windows.collections
{
    /// <summary>
    /// Collection item. This is a plug-in.
    /// Use with "PlugInInterfaceStandard" <see cref="bradavel.windows.collections.PlugInInterfaceStandard"/>
    /// </summary>
    public class PlugInInterfaceStandardItem
    {

        /// <summary>
        /// Null after the parameterless constructor; nothing in this class checks it before use.
        /// </summary>
        public bradavel.windows.interfaces.clsPlugInInterfaceStandard PlugIn;
        public string PathFile = "";
        /// <summary>
        /// Only stored here; this class does not load anything or act on the flag.
        /// </summary>
        public bool LoadInAppDomain = false;
        public string FileName = "";
        public string FileExtension = "";

        /// <summary>
        /// constructor
        /// </summary>
        public PlugInInterfaceStandardItem() { }

        /// <summary>
        /// constructor
        /// </summary>
        public PlugInInterfaceStandardItem(
            bradavel.windows.interfaces.clsPlugInInterfaceStandard _PlugIn,
            string _PathFile,
            bool _LoadInAppDomain,
            string _FileName,
            string _FileExtension
            )
        {

            PlugIn = _PlugIn;
            PathFile = _PathFile;
            LoadInAppDomain = _LoadInAppDomain;
            FileName = _FileName;
            FileExtension = _FileExtension;

        }

    }

    /// <summary>
    /// Collection of plug-ins
    /// Use with "PlugInInterfaceStandardItem" <see cref="bradavel.windows.collections.PlugInInterfaceStandardItem"/>
    /// </summary>
    public class PlugInInterfaceStandard : CollectionBase
    {

        /// <summary>
        /// add item
        /// </summary>
        /// <param name="_item">Item you want to add</param>
        public void Add(PlugInInterfaceStandardItem _item)
        {
            // Duplicates and null are both accepted; adding the same item twice stores two entries
            // that point to one instance.
            List.Add(_item);
        }

        /// <summary>
        /// Get index of item
        /// </summary>
        /// <param name="_item">item you are searching for</param>
        /// <returns>index of item. If not found it returns -1</returns>
        public int IndexOf(PlugInInterfaceStandardItem _item)
        {
            // Matching uses reference equality, because the item type does not override Equals, so
            // an item with equal field values but a different instance returns -1.
            return List.IndexOf(_item);
        }

        /// <summary>
        /// Remove an item from the collection
        /// </summary>
        /// <param name="_item">item to remove.</param>
        public void Remove(PlugInInterfaceStandardItem _item)
        {
            // Matching is by reference; removing an item that is not in the collection does
            // nothing and does not throw.
            List.Remove(_item);
        }

        /// <summary>
        /// Check if the item you are making a reference to exists in the collection.
        /// </summary>
        /// <param name="_item">Item you are serching for</param>
        /// <returns>true=item found ; false=item not found</returns>
        public bool Contains(PlugInInterfaceStandardItem _item)
        {
            return List.Contains(_item);
        }

        /// <summary>
        /// Get an item
        /// </summary>
        /// <param name="index">index of the item you want to get</param>
        /// <returns>item</returns>
        public PlugInInterfaceStandardItem this[int index]
        {
            // The cast throws InvalidCastException if an item of another type was stored through
            // the untyped IList of CollectionBase; an index outside 0..Count-1 throws
            // ArgumentOutOfRangeException.
            get { return (PlugInInterfaceStandardItem)List[index]; }
            set { List[index] = value; }
        }

    }

}
