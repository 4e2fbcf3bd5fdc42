// Stand-in for Infragistics.Win.ValueList / ValueListItem: a list of value/text pairs used by
// combo editors and grid columns as their drop-down list. Written from its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace Infragistics.Win
{
    public class ValueListItem
    {
        public ValueListItem() { }
        public ValueListItem(object dataValue) { DataValue = dataValue; }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; DisplayText = displayText; }

        string displayText;
        Appearance appearance;

        public object DataValue { get; set; }
        public string DisplayText { get { return displayText ?? (DataValue == null ? string.Empty : DataValue.ToString()); } set { displayText = value; } }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        public bool HasAppearance { get { return appearance != null; } }
        public int Index { get { return ValueList == null ? -1 : ValueList.ValueListItems.IndexOf(this); } }
        public ValueList ValueList { get; internal set; }
        public override string ToString() { return DisplayText; }
    }

    public class ValueListItemsCollection : IEnumerable<ValueListItem>, IEnumerable
    {
        readonly List<ValueListItem> items = new List<ValueListItem>();
        readonly ValueList owner;
        internal ValueListItemsCollection(ValueList owner) { this.owner = owner; }

        public int Count { get { return items.Count; } }
        public ValueListItem this[int index] { get { return items[index]; } }
        public event EventHandler Changed;
        void OnChanged() { if (owner.SortStyle != ValueListSortStyle.None) owner.SortItems(); if (Changed != null) Changed(this, EventArgs.Empty); }

        public ValueListItem Add(ValueListItem item) { item.ValueList = owner; items.Add(item); OnChanged(); return item; }
        public ValueListItem Add(object dataValue) { return Add(new ValueListItem(dataValue)); }
        public ValueListItem Add(object dataValue, string displayText) { return Add(new ValueListItem(dataValue, displayText)); }
        public void AddRange(ValueListItem[] range) { foreach (ValueListItem i in range) { i.ValueList = owner; items.Add(i); } OnChanged(); }
        public void Insert(int index, ValueListItem item) { item.ValueList = owner; items.Insert(index, item); OnChanged(); }
        public ValueListItem Insert(int index, object dataValue, string displayText) { ValueListItem i = new ValueListItem(dataValue, displayText); Insert(index, i); return i; }
        public void Remove(ValueListItem item) { items.Remove(item); OnChanged(); }
        public void Remove(int index) { items.RemoveAt(index); OnChanged(); }
        public void RemoveAt(int index) { items.RemoveAt(index); OnChanged(); }
        public void Clear() { items.Clear(); OnChanged(); }
        public bool Contains(ValueListItem item) { return items.Contains(item); }
        public int IndexOf(ValueListItem item) { return items.IndexOf(item); }
        public ValueListItem[] All { get { return items.ToArray(); } }
        internal void Sort(Comparison<ValueListItem> c) { items.Sort(c); }
        public IEnumerator<ValueListItem> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class ValueList
    {
        ValueListSortStyle sortStyle;
        Appearance appearance;

        public ValueList() { ValueListItems = new ValueListItemsCollection(this); }
        public ValueList(int id) : this() { }
        public ValueList(string key) : this() { Key = key; }

        public ValueListItemsCollection ValueListItems { get; private set; }
        public string Key { get; set; }
        public object Tag { get; set; }
        public int MaxDropDownItems { get; set; } = 8;
        public ValueListDisplayStyle DisplayStyle { get; set; }
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        public ValueListItem SelectedItem { get; set; }
        public int SelectedIndex { get { return SelectedItem == null ? -1 : ValueListItems.IndexOf(SelectedItem); } set { SelectedItem = value >= 0 && value < ValueListItems.Count ? ValueListItems[value] : null; } }

        public ValueListSortStyle SortStyle { get { return sortStyle; } set { sortStyle = value; SortItems(); } }

        internal void SortItems()
        {
            switch (sortStyle)
            {
                case ValueListSortStyle.Ascending: ValueListItems.Sort((a, b) => string.Compare(a.DisplayText, b.DisplayText, StringComparison.CurrentCultureIgnoreCase)); break;
                case ValueListSortStyle.Descending: ValueListItems.Sort((a, b) => -string.Compare(a.DisplayText, b.DisplayText, StringComparison.CurrentCultureIgnoreCase)); break;
                case ValueListSortStyle.AscendingByValue: ValueListItems.Sort((a, b) => Comparer.Default.Compare(a.DataValue, b.DataValue)); break;
                case ValueListSortStyle.DescendingByValue: ValueListItems.Sort((a, b) => -Comparer.Default.Compare(a.DataValue, b.DataValue)); break;
            }
        }

        public ValueListItem FindByDataValue(object dataValue)
        {
            foreach (ValueListItem i in ValueListItems)
                if (object.Equals(i.DataValue, dataValue) || (i.DataValue != null && dataValue != null && i.DataValue.ToString() == dataValue.ToString() && i.DataValue.GetType() == dataValue.GetType())) return i;
            return null;
        }

        public ValueListItem FindByDisplayText(string text)
        {
            foreach (ValueListItem i in ValueListItems) if (string.Equals(i.DisplayText, text, StringComparison.CurrentCultureIgnoreCase)) return i;
            return null;
        }

        public string GetText(object dataValue) { ValueListItem i = FindByDataValue(dataValue); return i == null ? (dataValue == null ? string.Empty : dataValue.ToString()) : i.DisplayText; }

        /// <summary>A list of the items a WinForms list control can bind to.</summary>
        public IList BindableList { get { return new List<ValueListItem>(ValueListItems); } }
    }

    public enum ValueListDisplayStyle { Default, DisplayText, DataValue, Picture, DisplayTextAndPicture }

    public class ValueListsCollection : IEnumerable<ValueList>, IEnumerable
    {
        readonly List<ValueList> lists = new List<ValueList>();
        public int Count { get { return lists.Count; } }
        public ValueList this[int index] { get { return lists[index]; } }
        public ValueList this[string key] { get { foreach (ValueList v in lists) if (v.Key == key) return v; return null; } }
        public ValueList Add(string key) { ValueList v = new ValueList(key); lists.Add(v); return v; }
        public ValueList Add(ValueList v) { lists.Add(v); return v; }
        public void AddRange(ValueList[] range) { lists.AddRange(range); }
        public void Remove(ValueList v) { lists.Remove(v); }
        public void Remove(string key) { ValueList v = this[key]; if (v != null) lists.Remove(v); }
        public void Clear() { lists.Clear(); }
        public bool Exists(string key) { return this[key] != null; }
        public IEnumerator<ValueList> GetEnumerator() { return lists.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return lists.GetEnumerator(); }
    }
}
