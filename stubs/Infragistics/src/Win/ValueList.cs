// Stand-in for Infragistics.Win ValueList: a list of value/text pairs that grid cells and filters offer as a drop-down.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Infragistics.Win
{
    public interface IValueList
    {
        /// <summary>The text shown for a data value, or null when the list does not hold it.</summary>
        string GetText(object dataValue);
    }

    public class ValueList : IValueList
    {
        private Appearance appearance;

        internal event EventHandler ItemsChanged;

        public ValueList()
        {
            ValueListItems = new ValueListItemsCollection(this);
        }

        public Appearance Appearance
        {
            get { return appearance ?? (appearance = new Appearance()); }
            set { appearance = value; }
        }

        public ValueListItemsCollection ValueListItems { get; private set; }

        internal void OnItemsChanged() { ItemsChanged?.Invoke(this, EventArgs.Empty); }

        public string GetText(object dataValue)
        {
            foreach (ValueListItem item in ValueListItems)
            {
                if (Equals(item.DataValue, dataValue) || (item.DataValue != null && dataValue != null && item.DataValue.ToString() == dataValue.ToString()))
                    return item.DisplayText;
            }
            return null;
        }
    }

    public class ValueListItem
    {
        private Appearance appearance;

        public ValueListItem() { }

        public ValueListItem(object dataValue) : this(dataValue, dataValue == null ? "" : dataValue.ToString()) { }

        public ValueListItem(object dataValue, string displayText)
        {
            DataValue = dataValue;
            DisplayText = displayText;
        }

        public object DataValue { get; set; }

        public string DisplayText { get; set; }

        public Appearance Appearance
        {
            get { return appearance ?? (appearance = new Appearance()); }
            set { appearance = value; }
        }

        public override string ToString() { return DisplayText ?? ""; }
    }

    public class ValueListItemsCollection : IEnumerable
    {
        private readonly ValueList owner;
        private readonly List<ValueListItem> items = new List<ValueListItem>();

        internal ValueListItemsCollection(ValueList owner) { this.owner = owner; }

        public int Count { get { return items.Count; } }

        public ValueListItem this[int index] { get { return items[index]; } }

        public ValueListItem Add(object dataValue) { return Add(new ValueListItem(dataValue)); }

        public ValueListItem Add(object dataValue, string displayText) { return Add(new ValueListItem(dataValue, displayText)); }

        public ValueListItem Add(ValueListItem item)
        {
            items.Add(item);
            owner.OnItemsChanged();
            return item;
        }

        public void Clear()
        {
            items.Clear();
            owner.OnItemsChanged();
        }

        public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }
    }
}
