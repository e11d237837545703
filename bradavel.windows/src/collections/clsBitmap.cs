using System;
using System.Drawing;
using System.Collections.Generic;
using System.Collections;
using bradavel.foundation;

namespace bradavel.windows.collections {
    /// <summary>
    /// Collection item. This is a bitmap.
    /// Use with "BitmapCollection" <see cref="bradavel.windows.collections.BitmapCollection"/>
    /// </summary>
    public class BitmapCollectionItem {
        
        public Bitmap return_Bitmap; 
        /// <summary>
        /// Stays 0 unless the (level, bitmap) constructor is used.
        /// </summary>
        public int return_Level = 0;

        /// <summary>
        /// Stays 0 unless the (bitmap, id) constructor is used, so 0 cannot tell "no ID" apart from
        /// a real ID of 0.
        /// </summary>
        public int return_ID = 0; 
        
        /// <summary>
        /// constructor
        /// </summary>
        public BitmapCollectionItem(int _Level, Bitmap _Bitmap) {
            return_Level=_Level;
            return_Bitmap = _Bitmap;
        }
        public BitmapCollectionItem(Bitmap _Bitmap) {
            return_Bitmap = _Bitmap;
        }
        public BitmapCollectionItem(Bitmap _Bitmap,int _ID) {
            return_ID = _ID;
            return_Bitmap = _Bitmap;
        }
    }

    /// <summary>
    /// Collection of Bitmaps
    /// Use with "BitmapCollectionItem.cs" <see cref="bradavel.windows.collections.BitmapCollectionItem"/>
    /// </summary>
    public class BitmapCollection : CollectionBase {

        /// <summary>
        /// add item
        /// </summary>
        /// <param name="_Item">Item you want to add</param>
        public void Add(BitmapCollectionItem _Item) {
            List.Add(_Item);
        }
        /// <summary>
        /// The order of the parameters picks the overload: (int, Bitmap) sets the level and
        /// (Bitmap, int) sets the ID.
        /// </summary>
        public void Add(int _Level, Bitmap _Bitmap) {
            BitmapCollectionItem _BitmapCollectionItem = new BitmapCollectionItem(_Level,_Bitmap);
            List.Add(_BitmapCollectionItem);
        }
        public void Add(Bitmap _Bitmap , int _ID) {
            BitmapCollectionItem _BitmapCollectionItem = new BitmapCollectionItem(_Bitmap,_ID);
            List.Add(_BitmapCollectionItem);
        }
        public void Add(Bitmap _Bitmap) {
            BitmapCollectionItem _BitmapCollectionItem = new BitmapCollectionItem(_Bitmap );
            List.Add(_BitmapCollectionItem);
        }

        /// <summary>
        /// Remove an item from the collection
        /// </summary>
        /// <param name="_item">item to remove.</param>
        public void Remove(BitmapCollectionItem _item) {
            List.Remove(_item);
        }
        public BitmapCollectionItem Find(int _Level) {
            for (int _i = 0; _i < List.Count; _i += 1) {
                // Returns the first item whose level matches. Items made without a level have
                // level 0, so Find(0) also matches those and picks the earliest one added.
                if (((BitmapCollectionItem)List[_i]).return_Level == _Level) {
                    return ((BitmapCollectionItem)List[_i]);
                }
            }
            // Null rather than an exception when nothing matches, so callers must check the
            // result.
            return null;
        }
        public BitmapCollectionItem GetItem(int _ID) {
            for (int _i = 0; _i < List.Count; _i += 1) {
                // The first match wins. Items made without an ID have ID 0, so GetItem(0) returns
                // the earliest such item rather than failing.
                if (((BitmapCollectionItem)List[_i]).return_ID == _ID) {
                    return (BitmapCollectionItem)List[_i];
                }
            }
            return null;
        }

        /// <summary>
        /// Check if the item you are making a reference to exists in the collection.
        /// </summary>
        /// <param name="_item">Item you are serching for</param>
        /// <returns>true=item found ; false=item not found</returns>
        public bool Contains(BitmapCollectionItem _item) {
            return List.Contains(_item);
        }

        /// <summary>
        /// Get index of item
        /// </summary>
        /// <param name="_item">item you are searching for</param>
        /// <returns>index of item. If not found it returns -1</returns>
        public int IndexOf(BitmapCollectionItem _item) {
            return List.IndexOf(_item);
        }

        /// <summary>
        /// Copy collection
        /// </summary>
        /// <param name="array">This is an array of BitmapCollectionItem</param>
        /// <param name="index">index</param>
        public void CopyTo(BitmapCollectionItem[] array, int index) {
            // Throws if the array is too short to hold Count items from index onward.
            List.CopyTo(array, index);
        }

        /// <summary>
        /// Get an item
        /// </summary>
        /// <param name="index">index of the item you want to get</param>
        /// <returns>item</returns>
        public BitmapCollectionItem this[int index] {
            get { return ((BitmapCollectionItem)List[index]); }
            set { List[index] = value; }
        }
    }
}
