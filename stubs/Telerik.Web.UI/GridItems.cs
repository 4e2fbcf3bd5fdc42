// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadGrid's items (table rows) and event data.
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>
    /// Grid rows and their event data: each GridItem belongs to a GridTableView, keeps selection as
    /// string indexes in that view's SelectedIndexes, and turns a bubbled CommandEventArgs into a
    /// GridCommandEventArgs before passing it further up. Editable items look cells up by column
    /// unique name, ignoring case, and read data key values from view state under a "k:" prefix.
    /// Index and sort lists save to and load from delimited strings.
    /// </summary>
    public enum GridItemType { Item, AlternatingItem, Header, Footer, Pager, EditItem, EditFormItem, CommandItem, NoRecordsItem, FilteringItem, SelectedItem, Unknown }

    /// <summary>A row of the grid's table. A naming container, so controls of its cells are found with FindControl.</summary>
    public class GridItem : TableRow, INamingContainer, IDataItemContainer
    {
        internal GridItem(GridTableView owner, GridItemType type, int index)
        {
            OwnerTableView = owner; ItemType = type; ItemIndex = index;
        }
        public GridTableView OwnerTableView { get; private set; }
        public GridItemType ItemType { get; private set; }
        public int ItemIndex { get; internal set; }
        public int DataSetIndex { get { return (int?)ViewState["dsi"] ?? ItemIndex; } internal set { ViewState["dsi"] = value; } }
        /// <summary>
        /// Gives only this item's own index, with no parent levels, unlike Telerik, where the value
        /// also places the item within its parent tables.
        /// </summary>
        public string ItemIndexHierarchical { get { return ItemIndex.ToString(); } }
        public object DataItem { get; set; }
        public bool IsDataBound { get { return DataItem != null; } }
        public virtual bool IsInEditMode { get { return false; } }
        public bool Expanded { get; set; }
        public bool Display { get { return Style["display"] != "none"; } set { if (value) Style.Remove("display"); else Style["display"] = "none"; } }
        public virtual bool Selected
        {
            get { return OwnerTableView != null && ItemIndex >= 0 && OwnerTableView.SelectedIndexes.Contains(ItemIndex.ToString()); }
            set
            {
                if (OwnerTableView == null || ItemIndex < 0) return;
                if (value) { if (!OwnerTableView.OwnerGrid.AllowMultiRowSelection) OwnerTableView.SelectedIndexes.Clear(); OwnerTableView.SelectedIndexes.Add(ItemIndex); }
                else OwnerTableView.SelectedIndexes.Remove(ItemIndex.ToString());
            }
        }
        public virtual bool Edit { get { return false; } set { } }
        public bool IsInsertItem { get { return this is GridDataInsertItem || this is GridEditFormInsertItem; } }

        int IDataItemContainer.DataItemIndex { get { return DataSetIndex; } }
        int IDataItemContainer.DisplayIndex { get { return ItemIndex; } }

        public void FireCommandEvent(string commandName, object commandArgument)
        {
            RaiseBubbleEvent(this, new GridCommandEventArgs(this, this, new CommandEventArgs(commandName, commandArgument)));
        }

        protected override bool OnBubbleEvent(object source, EventArgs args)
        {
            if (args is GridCommandEventArgs) return false;
            CommandEventArgs ce = args as CommandEventArgs;
            if (ce == null) return false;
            RaiseBubbleEvent(this, new GridCommandEventArgs(this, source, ce));
            return true;
        }
    }

    public class GridHeaderItem : GridItem
    {
        internal GridHeaderItem(GridTableView o) : base(o, GridItemType.Header, -1) { }
        /// <summary>The header cell of the column named (header cells stand in the order of the columns).</summary>
        public TableCell this[string columnUniqueName]
        {
            get
            {
                GridColumnCollection cols = OwnerTableView.Columns;
                for (int i = 0; i < cols.Count && i < Cells.Count; i++)
                    if (string.Equals(cols[i].UniqueName, columnUniqueName, StringComparison.OrdinalIgnoreCase)) return Cells[i];
                throw new GridException("Cannot find a header cell for column name '" + columnUniqueName + "'");
            }
        }
    }
    public class GridFooterItem : GridItem { internal GridFooterItem(GridTableView o) : base(o, GridItemType.Footer, -1) { } }
    public class GridCommandItem : GridItem { internal GridCommandItem(GridTableView o) : base(o, GridItemType.CommandItem, -1) { } }
    public class GridNoRecordsItem : GridItem { internal GridNoRecordsItem(GridTableView o) : base(o, GridItemType.NoRecordsItem, -1) { } }
    public class GridFilteringItem : GridItem { internal GridFilteringItem(GridTableView o) : base(o, GridItemType.FilteringItem, -1) { } }
    public class GridPagerItem : GridItem { internal GridPagerItem(GridTableView o) : base(o, GridItemType.Pager, -1) { } }

    /// <summary>An item with editors: cells by column, the column editors, and the values they hold.</summary>
    public abstract class GridEditableItem : GridItem
    {
        readonly GridEditManager editManager = new GridEditManager();
        internal readonly Hashtable cellsByColumn = new Hashtable(StringComparer.OrdinalIgnoreCase);
        internal GridEditableItem(GridTableView o, GridItemType t, int index) : base(o, t, index) { }

        public GridEditManager EditManager { get { return editManager; } }
        public TableCell this[GridColumn column] { get { return column == null ? null : this[column.UniqueName]; } }
        public TableCell this[string columnUniqueName]
        {
            get
            {
                TableCell c = (TableCell)cellsByColumn[columnUniqueName];
                if (c == null) throw new GridException("Cannot find a cell bound to column name '" + columnUniqueName + "'");
                return c;
            }
        }

        /// <summary>Key and forced values saved at bind time, kept in view state.</summary>
        internal Hashtable SavedValues
        {
            get { Hashtable h = (Hashtable)ViewState["sv"]; if (h == null) ViewState["sv"] = h = new Hashtable(); return h; }
        }

        public object GetDataKeyValue(string keyName) { return SavedValues["k:" + keyName]; }
        /// <summary>
        /// Always a new empty table in this stub, unlike Telerik, which returns the values saved
        /// for the item before editing.
        /// </summary>
        public IDictionary SavedOldValues { get { return new Hashtable(); } }
        public IDictionary KeyValues { get { Hashtable h = new Hashtable(); foreach (DictionaryEntry e in SavedValues) if (((string)e.Key).StartsWith("k:")) h[((string)e.Key).Substring(2)] = e.Value; return h; } }

        public virtual void ExtractValues(IDictionary newValues)
        {
            OwnerTableView.ExtractValuesFromItem(newValues, this);
        }

        public void UpdateValues(object dataItem)
        {
            Hashtable h = new Hashtable();
            ExtractValues(h);
            foreach (DictionaryEntry e in h)
            {
                var p = dataItem.GetType().GetProperty((string)e.Key);
                if (p != null && p.CanWrite) p.SetValue(dataItem, e.Value == null ? null : System.ComponentModel.TypeDescriptor.GetConverter(p.PropertyType).ConvertFrom(null, System.Globalization.CultureInfo.CurrentCulture, e.Value), null);
            }
        }
    }

    public class GridDataItem : GridEditableItem
    {
        internal GridDataItem(GridTableView o, int index, bool edit) : base(o, index % 2 == 0 ? GridItemType.Item : GridItemType.AlternatingItem, index) { editFlag = edit; }
        internal GridDataItem(GridTableView o, GridItemType t, int index) : base(o, t, index) { }
        bool editFlag;
        public override bool IsInEditMode { get { return editFlag; } }
        /// <summary>Setting it marks the item for editing; the grid shows the editors when it binds again.</summary>
        public override bool Edit
        {
            get { return editFlag; }
            set { editFlag = value; OwnerTableView.SetEditIndex(ItemIndex, value); }
        }
        public GridEditFormItem EditFormItem { get; internal set; }
    }

    public class GridDataInsertItem : GridDataItem
    {
        internal GridDataInsertItem(GridTableView o) : base(o, GridItemType.EditItem, -1) { }
        public override bool IsInEditMode { get { return true; } }
    }

    /// <summary>The form under an edited row: the edit form template, or an editor per editable column.</summary>
    public class GridEditFormItem : GridEditableItem
    {
        internal GridEditFormItem(GridTableView o, int index) : base(o, GridItemType.EditFormItem, index) { }
        public GridDataItem ParentItem { get; internal set; }
        public TableCell EditFormCell { get { return Cells.Count > 0 ? Cells[0] : null; } }
        public override bool IsInEditMode { get { return true; } }
        public override bool Edit { get { return true; } set { if (ParentItem != null) ParentItem.Edit = value; } }

        internal static void ExtractFrom(ITemplate template, Control container, IDictionary values)
        {
            IBindableTemplate bt = template as IBindableTemplate;
            if (bt == null) return;
            IOrderedDictionary d = bt.ExtractValues(container);
            if (d == null) return;
            foreach (DictionaryEntry e in d) values[e.Key] = e.Value;
        }
    }

    public class GridEditFormInsertItem : GridEditFormItem
    {
        internal GridEditFormInsertItem(GridTableView o) : base(o, -1) { }
    }

    public class GridDataItemCollection : ReadOnlyCollectionBase
    {
        internal GridDataItemCollection(ICollection items) { InnerList.AddRange(items); }
        public GridDataItem this[int index] { get { return (GridDataItem)InnerList[index]; } }
    }

    public class GridItemCollection : ReadOnlyCollectionBase
    {
        internal GridItemCollection(ICollection items) { InnerList.AddRange(items); }
        public GridItem this[int index] { get { return (GridItem)InnerList[index]; } }
    }

    /// <summary>Indexes (as strings, like "0") of selected or edited items.</summary>
    public class GridIndexCollection : IEnumerable
    {
        readonly ArrayList list = new ArrayList();
        public int Count { get { return list.Count; } }
        public string this[int index] { get { return (string)list[index]; } }
        public void Add(int index) { Add(index.ToString()); }
        public void Add(string index) { if (!list.Contains(index)) list.Add(index); }
        public void Remove(string index) { list.Remove(index); }
        public void Remove(int index) { list.Remove(index.ToString()); }
        public bool Contains(string index) { return list.Contains(index); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
        internal string Save() { return string.Join(",", (string[])list.ToArray(typeof(string))); }
        internal void Load(string s) { list.Clear(); if (!string.IsNullOrEmpty(s)) foreach (string p in s.Split(',')) Add(p); }
    }

    public enum GridRebindReason { InitialLoad, PostBackEvent, ExplicitRebind, PostbackViewStateNotPersisted, DetailTableBinding }

    public class GridNeedDataSourceEventArgs : EventArgs
    {
        public GridNeedDataSourceEventArgs(GridRebindReason reason) { RebindReason = reason; }
        public GridRebindReason RebindReason { get; private set; }
        /// <summary>
        /// Fixed at false in this stub, unlike Telerik, where it is true when the event binds a
        /// detail table.
        /// </summary>
        public bool IsFromDetailTable { get { return false; } }
    }

    public class GridItemEventArgs : EventArgs
    {
        public GridItemEventArgs(GridItem item) { Item = item; }
        public GridItem Item { get; private set; }
        public bool Canceled { get; set; }
    }

    public class GridCommandEventArgs : CommandEventArgs
    {
        public GridCommandEventArgs(GridItem item, object commandSource, CommandEventArgs originalArgs) : base(originalArgs)
        {
            Item = item; CommandSource = commandSource;
        }
        public GridItem Item { get; private set; }
        public object CommandSource { get; private set; }
        public bool Canceled { get; set; }
        /// <summary>
        /// Does nothing and gives false in this stub, unlike Telerik, where the call runs the
        /// command on the grid.
        /// </summary>
        public bool ExecuteCommand(object source) { return false; }
    }

    public class GridPageChangedEventArgs : GridCommandEventArgs
    {
        public GridPageChangedEventArgs(GridItem item, object source, CommandEventArgs args, int newPageIndex) : base(item, source, args) { NewPageIndex = newPageIndex; }
        public int NewPageIndex { get; private set; }
    }

    public class GridSortCommandEventArgs : GridCommandEventArgs
    {
        public GridSortCommandEventArgs(GridItem item, object source, CommandEventArgs args, string expr, GridSortOrder oldOrder, GridSortOrder newOrder)
            : base(item, source, args) { SortExpression = expr; OldSortOrder = oldOrder; NewSortOrder = newOrder; }
        public string SortExpression { get; private set; }
        public GridSortOrder OldSortOrder { get; private set; }
        public GridSortOrder NewSortOrder { get; private set; }
    }

    public delegate void GridNeedDataSourceEventHandler(object sender, GridNeedDataSourceEventArgs e);
    public delegate void GridItemEventHandler(object sender, GridItemEventArgs e);
    public delegate void GridCommandEventHandler(object sender, GridCommandEventArgs e);
    public delegate void GridPageChangedEventHandler(object sender, GridPageChangedEventArgs e);
    public delegate void GridSortCommandEventHandler(object sender, GridSortCommandEventArgs e);

    public class GridSortExpression
    {
        public GridSortExpression() { }
        public GridSortExpression(string fieldName, GridSortOrder order) { FieldName = fieldName; SortOrder = order; }
        public string FieldName { get; set; }
        public GridSortOrder SortOrder { get; set; }
    }

    public class GridSortExpressionCollection : CollectionBase
    {
        public GridSortExpression this[int index] { get { return (GridSortExpression)List[index]; } }
        public void Add(GridSortExpression e) { List.Add(e); }
        public void AddSortExpression(string expression)
        {
            string[] p = expression.Trim().Split(' ');
            Add(new GridSortExpression(p[0], p.Length > 1 && p[1].ToUpperInvariant() == "DESC" ? GridSortOrder.Descending : GridSortOrder.Ascending));
        }
        public GridSortExpression Find(string fieldName) { foreach (GridSortExpression e in List) if (e.FieldName == fieldName) return e; return null; }
        internal string Save() { var sb = new System.Text.StringBuilder(); foreach (GridSortExpression e in List) sb.Append(e.FieldName).Append('\u0001').Append((int)e.SortOrder).Append('\u0002'); return sb.ToString(); }
        internal void Load(string s)
        {
            Clear();
            if (string.IsNullOrEmpty(s)) return;
            foreach (string p in s.Split(new[] { '\u0002' }, StringSplitOptions.RemoveEmptyEntries))
            { string[] f = p.Split('\u0001'); Add(new GridSortExpression(f[0], (GridSortOrder)int.Parse(f[1]))); }
        }
    }
}
