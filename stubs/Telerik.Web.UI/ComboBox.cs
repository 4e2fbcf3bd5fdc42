// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadComboBox over an HTML select.
using System;
using System.Collections;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>
    /// The combo keeps its items in an owned list rather than as child controls and saves each
    /// item's text, value and enabled flag in view state as Triplets. Each option is posted as "i:"
    /// plus its index. LoadPostData maps that index back to SelectedIndex and then raises the
    /// change events. A value set before its item exists is held in pendingValue and applied after
    /// DataBind or at PreRender. With an ItemsRequested handler, the list is rebuilt at PreRender.
    /// The selected entry is re-added if the handler leaves it out.
    /// </summary>
    public class RadComboBoxItem : ControlItem
    {
        public RadComboBoxItem() { }
        public RadComboBoxItem(string text) { Text = text; Value = text; }
        public RadComboBoxItem(string text, string value) { Text = text; Value = value; }
        public string ImageUrl { get; set; }
        public bool IsSeparator { get; set; }
        public RadComboBox ComboBoxParent { get; internal set; }
    }

    /// <summary>Items are held by the combo (not as child controls) and kept in its view state.</summary>
    public class RadComboBoxItemCollection : IEnumerable
    {
        readonly RadComboBox owner;
        readonly ArrayList list = new ArrayList();
        internal RadComboBoxItemCollection(RadComboBox owner) { this.owner = owner; }
        public int Count { get { return list.Count; } }
        public RadComboBoxItem this[int index] { get { return (RadComboBoxItem)list[index]; } }
        public void Add(RadComboBoxItem item) { item.ComboBoxParent = owner; list.Add(item); }
        public void Insert(int index, RadComboBoxItem item) { item.ComboBoxParent = owner; list.Insert(index, item); }
        public void AddRange(IEnumerable items) { foreach (RadComboBoxItem i in items) Add(i); }
        public void Remove(RadComboBoxItem item) { list.Remove(item); }
        public void RemoveAt(int index) { list.RemoveAt(index); }
        public void Clear() { list.Clear(); }
        public int IndexOf(RadComboBoxItem item) { return list.IndexOf(item); }
        public bool Contains(RadComboBoxItem item) { return list.Contains(item); }
        public RadComboBoxItem FindItemByValue(string value) { foreach (RadComboBoxItem i in list) if (i.Value == value) return i; return null; }
        public RadComboBoxItem FindItemByValue(string value, bool ignoreCase) { foreach (RadComboBoxItem i in list) if (string.Equals(i.Value, value, ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal)) return i; return null; }
        public RadComboBoxItem FindItemByText(string text) { foreach (RadComboBoxItem i in list) if (i.Text == text) return i; return null; }
        public RadComboBoxItem FindItemByText(string text, bool ignoreCase) { foreach (RadComboBoxItem i in list) if (string.Equals(i.Text, text, ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal)) return i; return null; }
        public int FindItemIndexByValue(string value) { var i = FindItemByValue(value); return i == null ? -1 : IndexOf(i); }
        public int FindItemIndexByText(string text) { var i = FindItemByText(text); return i == null ? -1 : IndexOf(i); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class RadComboBoxItemsRequestedEventArgs : EventArgs
    {
        public RadComboBoxItemsRequestedEventArgs() { }
        public RadComboBoxItemsRequestedEventArgs(string text, int numberOfItems) { Text = text; NumberOfItems = numberOfItems; }
        public string Text { get; set; }
        public int NumberOfItems { get; set; }
        public bool EndOfItems { get; set; } = true;
        public string Message { get; set; }
        public IDictionary Context { get; } = new Hashtable();
    }

    public class RadComboBoxSelectedIndexChangedEventArgs : EventArgs
    {
        public RadComboBoxSelectedIndexChangedEventArgs(string text, string oldText, string value, string oldValue)
        { Text = text; OldText = oldText; Value = value; OldValue = oldValue; }
        public string Text { get; private set; }
        public string OldText { get; private set; }
        public string Value { get; private set; }
        public string OldValue { get; private set; }
    }

    public delegate void RadComboBoxItemsRequestedEventHandler(object sender, RadComboBoxItemsRequestedEventArgs e);
    public delegate void RadComboBoxSelectedIndexChangedEventHandler(object sender, RadComboBoxSelectedIndexChangedEventArgs e);

    /// <summary>Renders a select of its items and reads the posted value. A combo that loads its items on
    /// demand (ItemsRequested) asks for its whole list before it renders, keeping the selected entry.</summary>
    public class RadComboBox : RadWebControl, IPostBackDataHandler
    {
        RadComboBoxItemCollection items;
        int selectedIndex = -1;
        string text;
        bool changed;
        string oldText, oldValue;

        public RadComboBox() : base(HtmlTextWriterTag.Select) { }

        public RadComboBoxItemCollection Items { get { return items ?? (items = new RadComboBoxItemCollection(this)); } }
        public object DataSource { get; set; }
        public string DataSourceID { get; set; }
        public string DataMember { get; set; }
        public string DataTextField { get; set; }
        public string DataValueField { get; set; }
        public string DataTextFormatString { get; set; }
        public bool AutoPostBack { get; set; }
        public bool CausesValidation { get; set; }
        public string ValidationGroup { get; set; }
        public bool MarkFirstMatch { get; set; }
        public bool ShowMoreResultsBox { get; set; }
        public bool EnableLoadOnDemand { get; set; }
        public bool EnableVirtualScrolling { get; set; }
        /// <summary>
        /// The combo renders as a select, so typed text is never posted. Only an option index comes
        /// back, unlike Telerik, where custom text is posted as Text.
        /// </summary>
        public bool AllowCustomText { get; set; }
        public bool AppendDataBoundItems { get; set; }
        public bool OpenDropDownOnLoad { get; set; }
        public bool ShowToggleImage { get; set; }
        public bool ShowDropDownOnTextboxClick { get; set; }
        public bool EnableTextSelection { get; set; }
        public bool IsCaseSensitive { get; set; }
        public int ItemRequestTimeout { get; set; }
        public int MaxLength { get; set; }
        public string EmptyMessage { get; set; }
        public string NoWrap { get; set; }
        public Unit DropDownWidth { get; set; }
        public Unit Height2 { get; set; }
        public string OnClientSelectedIndexChanged { get; set; }
        public string OnClientSelectedIndexChanging { get; set; }
        public string OnClientItemsRequesting { get; set; }
        public string OnClientDropDownOpening { get; set; }
        public string OnClientLoad { get; set; }
        public RadComboBoxFilter Filter { get; set; }
        public ITemplate ItemTemplate { get; set; }
        public ITemplate HeaderTemplate { get; set; }

        public event RadComboBoxItemsRequestedEventHandler ItemsRequested;
        public event RadComboBoxSelectedIndexChangedEventHandler SelectedIndexChanged;
        public event EventHandler TextChanged;

        public int SelectedIndex
        {
            get { return selectedIndex < Items.Count ? selectedIndex : -1; }
            set
            {
                selectedIndex = value;
                for (int i = 0; i < Items.Count; i++) Items[i].Selected = i == value;
                if (value >= 0 && value < Items.Count) text = Items[value].Text;
            }
        }

        public RadComboBoxItem SelectedItem { get { int i = SelectedIndex; return i >= 0 ? Items[i] : null; } }

        public string SelectedValue
        {
            get { var i = SelectedItem; return i != null ? i.Value : ""; }
            set
            {
                int k = Items.FindItemIndexByValue(value);
                SelectedIndex = k;
                if (k < 0) pendingValue = value;
            }
        }
        string pendingValue;

        public virtual string Text
        {
            get { var i = SelectedItem; return i != null ? i.Text : (text ?? ""); }
            set
            {
                text = value;
                int k = Items.FindItemIndexByText(value);
                if (k >= 0) SelectedIndex = k;
            }
        }

        /// <summary>
        /// In this stub this always returns a new empty list, unlike Telerik, which returns the
        /// items whose check box is checked.
        /// </summary>
        public System.Collections.Generic.IList<RadComboBoxItem> CheckedItems { get { return new System.Collections.Generic.List<RadComboBoxItem>(); } }

        public void ClearSelection() { SelectedIndex = -1; text = null; }
        public RadComboBoxItem FindItemByValue(string value) { return Items.FindItemByValue(value); }
        public RadComboBoxItem FindItemByText(string text) { return Items.FindItemByText(text); }
        public int FindItemIndexByValue(string value) { return Items.FindItemIndexByValue(value); }
        public int FindItemIndexByText(string text) { return Items.FindItemIndexByText(text); }
        /// <summary>
        /// In this stub this does nothing, unlike Telerik, which sorts the items.
        /// </summary>
        public void SortItems() { }

        public override void DataBind()
        {
            OnDataBinding(EventArgs.Empty);
            IEnumerable src = DataSource as IEnumerable;
            if (DataSource is IListSource) src = ((IListSource)DataSource).GetList();
            if (DataSource is System.Data.DataTable) src = ((System.Data.DataTable)DataSource).DefaultView;
            if (src == null) return;
            string keep = SelectedIndex >= 0 ? SelectedValue : pendingValue;
            if (!AppendDataBoundItems) Items.Clear();
            foreach (object o in src)
            {
                string t = string.IsNullOrEmpty(DataTextField) ? Convert.ToString(o) : Convert.ToString(DataBinder.Eval(o, DataTextField));
                if (!string.IsNullOrEmpty(DataTextFormatString)) t = string.Format(DataTextFormatString, t);
                string v = string.IsNullOrEmpty(DataValueField) ? t : Convert.ToString(DataBinder.Eval(o, DataValueField));
                var item = new RadComboBoxItem(t, v);
                item.DataItem = o;
                Items.Add(item);
            }
            if (keep != null) SelectedValue = keep;
        }

        protected override object SaveViewState()
        {
            ArrayList a = new ArrayList();
            foreach (RadComboBoxItem i in Items) a.Add(new Triplet(i.Text, i.Value, i.Enabled));
            return new object[] { base.SaveViewState(), a, SelectedIndex, text };
        }

        protected override void LoadViewState(object savedState)
        {
            object[] s = savedState as object[];
            if (s == null) { base.LoadViewState(savedState); return; }
            base.LoadViewState(s[0]);
            Items.Clear();
            foreach (Triplet t in (ArrayList)s[1])
            {
                var i = new RadComboBoxItem((string)t.First, (string)t.Second);
                i.Enabled = (bool)t.Third;
                Items.Add(i);
            }
            SelectedIndex = (int)s[2];
            text = (string)s[3];
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            if (Page != null) Page.RegisterRequiresPostBack(this);
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            string posted = postCollection[UniqueID];
            if (posted == null) return false;
            oldText = Text; oldValue = SelectedValue;
            int k = -1;
            if (posted.StartsWith("i:"))
            {
                int.TryParse(posted.Substring(2), out k);
                if (k >= Items.Count) k = -1;
            }
            if (k != SelectedIndex) { SelectedIndex = k; changed = true; }
            return changed;
        }

        public void RaisePostDataChangedEvent()
        {
            if (SelectedIndexChanged != null)
                SelectedIndexChanged(this, new RadComboBoxSelectedIndexChangedEventArgs(Text, oldText, SelectedValue, oldValue));
            if (TextChanged != null) TextChanged(this, EventArgs.Empty);
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            if (ItemsRequested != null)
            {
                RadComboBoxItem sel = SelectedItem;
                string keepValue = sel != null ? sel.Value : pendingValue;
                string keepText = sel != null ? sel.Text : text;
                ArrayList before = new ArrayList();
                foreach (RadComboBoxItem i in Items) before.Add(i);
                Items.Clear();
                var args = new RadComboBoxItemsRequestedEventArgs("", 0);
                // The handler is called on every render with empty text and zero items, not on a
                // client request carrying typed text as in Telerik. If it adds nothing, the
                // previous items are put back.
                ItemsRequested(this, args);
                if (Items.Count == 0) foreach (RadComboBoxItem i in before) Items.Add(i);
                if (!string.IsNullOrEmpty(keepValue) && Items.FindItemByValue(keepValue) == null)
                    Items.Insert(0, new RadComboBoxItem(keepText ?? keepValue, keepValue));
                if (keepValue != null) SelectedValue = keepValue;
            }
            else if (pendingValue != null && SelectedIndex < 0) SelectedValue = pendingValue;
        }

        protected override void AddAttributesToRender(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            if (AutoPostBack && Page != null)
                w.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(this, ""));
            base.AddAttributesToRender(w);
        }

        protected override void RenderContents(HtmlTextWriter w)
        {
            if (!string.IsNullOrEmpty(EmptyMessage) && SelectedIndex < 0)
            {
                w.AddAttribute(HtmlTextWriterAttribute.Value, "");
                w.AddAttribute(HtmlTextWriterAttribute.Selected, "selected");
                w.RenderBeginTag(HtmlTextWriterTag.Option); w.WriteEncodedText(EmptyMessage); w.RenderEndTag();
            }
            else if (SelectedIndex < 0 && !string.IsNullOrEmpty(text))
            {
                w.AddAttribute(HtmlTextWriterAttribute.Value, "");
                w.AddAttribute(HtmlTextWriterAttribute.Selected, "selected");
                w.RenderBeginTag(HtmlTextWriterTag.Option); w.WriteEncodedText(text); w.RenderEndTag();
            }
            for (int k = 0; k < Items.Count; k++)
            {
                RadComboBoxItem i = Items[k];
                if (!i.Visible) continue;
                w.AddAttribute(HtmlTextWriterAttribute.Value, "i:" + k);
                if (k == SelectedIndex) w.AddAttribute(HtmlTextWriterAttribute.Selected, "selected");
                if (!i.Enabled) w.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled");
                w.RenderBeginTag(HtmlTextWriterTag.Option);
                w.WriteEncodedText(i.Text);
                w.RenderEndTag();
            }
        }
    }

    public enum RadComboBoxFilter { None, Contains, StartsWith }
}
