// Stand-in for Infragistics.Win.UltraWinGrid.UltraGridBase: the data side shared by UltraGrid,
// UltraCombo and UltraDropDown (binding to DataSource/DataMember, bands and columns built from the
// bound list's item properties, rows over the list's items). Written from its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Binds a control to a data source and member through a BindingContext. Band 0's columns come
    /// from the resolved list's item properties, and its list-valued properties become child bands
    /// down to four levels below band 0. InitializeLayout is then raised once, followed by one
    /// InitializeRow per row. BeginInit defers binding until EndInit, and rows are rebuilt only
    /// when the list's items no longer match the cached rows by reference. Cell values go through
    /// each column's PropertyDescriptor, falling back to per-row unbound values, while sorting,
    /// filtering, drawing and key actions are left to overridable hooks that do nothing here.
    /// </summary>
    public interface IValueList { }

    [ToolboxItem(false)]
    public abstract class UltraGridBase : Control, ISupportInitialize
    {
        object dataSource;
        string dataMember = string.Empty;
        bool initializing, bindPending;
        protected IList BoundList;
        List<UltraGridRow> listRows;
        UltraGridUIElement root;

        protected UltraGridBase()
        {
            DisplayLayout = new UltraGridLayout(this);
            EventManager = new GridEventManager();
            KeyActionMappings = new GridKeyActionMappings();
            Selected = new Selected(this);
        }

        public UltraGridLayout DisplayLayout { get; private set; }
        public GridEventManager EventManager { get; private set; }
        public GridKeyActionMappings KeyActionMappings { get; private set; }
        public Selected Selected { get; private set; }
        public bool UseAppStyling { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool SupportThemes { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public ImageList ImageList { get; set; }
        public UpdateMode UpdateMode { get; set; }
        public bool SyncWithCurrencyManager { get; set; } = true;
        public string StyleSetName { get; set; }
        public object StyleLibraryName { get; set; }
        public Infragistics.Win.EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public bool IsUpdating { get; private set; }

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; if (bindPending) Bind(); }
        public void BeginUpdate() { IsUpdating = true; SuspendLayout(); }
        public void EndUpdate() { EndUpdate(true); }
        public void EndUpdate(bool invalidate) { IsUpdating = false; ResumeLayout(); if (invalidate) Invalidate(true); }

        [DefaultValue(null), AttributeProvider(typeof(IListSource))]
        public object DataSource { get { return dataSource; } set { dataSource = value; Bind(); } }
        [DefaultValue("")]
        public string DataMember { get { return dataMember; } set { dataMember = value ?? string.Empty; if (dataSource != null) Bind(); } }

        public void SetDataBinding(object dataSource, string dataMember) { this.dataSource = dataSource; this.dataMember = dataMember ?? string.Empty; Bind(); }
        /// <summary>
        /// hideNewColumns is ignored in this stub, unlike Infragistics, which hides columns new to
        /// the layout when it is true.
        /// </summary>
        public void SetDataBinding(object dataSource, string dataMember, bool hideNewColumns) { SetDataBinding(dataSource, dataMember); }
        /// <summary>
        /// hideNewColumns and hideNewBands are both ignored here, whereas Infragistics hides new
        /// columns and bands when they are true.
        /// </summary>
        public void SetDataBinding(object dataSource, string dataMember, bool hideNewColumns, bool hideNewBands) { SetDataBinding(dataSource, dataMember); }
        public void DataBind() { Bind(); }
        public void ResetDisplayLayout() { DisplayLayout.Reset(); LayoutChanged(); }

        /// <summary>The member bound: DataMember, or a DataSet's first table when none is named.</summary>
        internal string BoundMember
        {
            get { DataSet ds = dataSource as DataSet; return dataMember.Length == 0 && ds != null && ds.Tables.Count > 0 ? ds.Tables[0].TableName : dataMember; }
        }

        /// <summary>The list the grid shows, resolved from DataSource and DataMember.</summary>
        protected IList ResolveList()
        {
            if (dataSource == null) return null;
            try
            {
                BindingContext bc = BindingContext;
                if (bc != null) return ((CurrencyManager)bc[dataSource, BoundMember]).List;
            }
            catch (Exception) { }
            return ListBindingHelper.GetList(dataSource, BoundMember) as IList;
        }

        internal CurrencyManager Currency
        {
            get
            {
                if (dataSource == null || BindingContext == null) return null;
                try { return BindingContext[dataSource, BoundMember] as CurrencyManager; } catch (Exception) { return null; }
            }
        }

        protected void Bind()
        {
            if (initializing) { bindPending = true; return; }
            bindPending = false;
            if (dataSource != null && BindingContext == null) BindingContext = new BindingContext();
            BoundList = ResolveList();
            listRows = null;
            BuildBands();
            OnDataBound();
            FireInitializeLayout();
            ApplyLayout();
            FireInitializeRows();
        }

        /// <summary>Builds band 0 from the list's item properties and a band for each child list property
        /// (a DataSet's relations); without a DataSource band 0 stays, holding its unbound columns.</summary>
        void BuildBands()
        {
            List<UltraGridBand> bands = new List<UltraGridBand>();
            if (dataSource != null)
            {
                ITypedList tl = BoundList as ITypedList;
                PropertyDescriptorCollection props = tl != null ? tl.GetItemProperties(null) : ListBindingHelper.GetListItemProperties(BoundList ?? ListBindingHelper.GetList(dataSource, BoundMember));
                string key = tl != null ? tl.GetListName(null) : null;
                if (string.IsNullOrEmpty(key)) key = string.IsNullOrEmpty(BoundMember) ? (BoundList != null ? BoundList.GetType().Name : "Band 0") : BoundMember;
                AddBand(bands, key, props, null, 0, tl, new List<PropertyDescriptor>());
            }
            else
            {
                UltraGridBand b0 = DisplayLayout.Bands.Count > 0 ? DisplayLayout.Bands[0] : new UltraGridBand(DisplayLayout, string.Empty, 0, null);
                b0.ItemProperties = null;
                b0.Columns.Set(b0.Columns.List.FindAll(c => !c.IsBound));
                bands.Add(b0);
            }
            DisplayLayout.Bands.Set(bands);
        }

        void AddBand(List<UltraGridBand> bands, string key, PropertyDescriptorCollection props, UltraGridBand parent, int depth, ITypedList typed, List<PropertyDescriptor> path)
        {
            UltraGridBand old = DisplayLayout.Bands.Find(key);
            // band 0 laid out before any binding (its unbound columns) becomes the bound band 0
            if (old == null && depth == 0 && DisplayLayout.Bands.Count > 0 && DisplayLayout.Bands[0].ItemProperties == null) { old = DisplayLayout.Bands[0]; old.Key = key; }
            UltraGridBand band = old != null && old.Index == bands.Count ? old : new UltraGridBand(DisplayLayout, key, bands.Count, parent);
            band.ItemProperties = props;
            bands.Add(band);
            List<UltraGridColumn> cols = new List<UltraGridColumn>();
            List<PropertyDescriptor> children = new List<PropertyDescriptor>();
            if (props != null)
                foreach (PropertyDescriptor p in props)
                {
                    if (typeof(IList).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(byte[]) && !p.PropertyType.IsArray) { children.Add(p); continue; }
                    UltraGridColumn c = band.Columns.Find(p.Name);
                    if (c == null || !c.IsBound) c = new UltraGridColumn(band, p.Name, p); else c.Property = p;
                    if (c.DataType == typeof(string) || c.DataType == null) c.DataType = p.PropertyType;
                    cols.Add(c);
                }
            foreach (UltraGridColumn c in band.Columns) if (!c.IsBound && !cols.Contains(c)) cols.Add(c);
            band.Columns.Set(cols);
            if (depth < 4)
                foreach (PropertyDescriptor p in children)
                {
                    List<PropertyDescriptor> sub = new List<PropertyDescriptor>(path) { p };
                    // a typed list (a DataView) answers the child list's columns (a relation's child table) itself
                    PropertyDescriptorCollection cp = (typed != null ? typed.GetItemProperties(sub.ToArray()) : null) ?? ChildItemProperties(p.PropertyType);
                    AddBand(bands, p.Name, cp, band, depth + 1, typed, sub);
                }
        }

        /// <summary>The item properties of a child list type: those of the type its int indexer returns
        /// (Mono's ListBindingHelper takes a Type given to it for the list itself).</summary>
        static PropertyDescriptorCollection ChildItemProperties(Type listType)
        {
            for (Type t = listType; t != null; t = t.BaseType)
            {
                System.Reflection.PropertyInfo ix = t.GetProperty("Item", System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.DeclaredOnly, null, null, new[] { typeof(int) }, null);
                if (ix != null && ix.PropertyType != typeof(object)) return TypeDescriptor.GetProperties(ix.PropertyType);
            }
            return ListBindingHelper.GetListItemProperties(listType);
        }

        /// <summary>The child list a row's item holds under the given band key.</summary>
        internal static IList ChildList(object item, string key)
        {
            if (item == null) return null;
            DataRowView drv = item as DataRowView;
            if (drv != null)
            {
                DataRelation rel = drv.Row.Table.ChildRelations.Contains(key) ? drv.Row.Table.ChildRelations[key] : null;
                return rel == null ? null : drv.CreateChildView(rel);
            }
            PropertyDescriptor p = TypeDescriptor.GetProperties(item)[key];
            return p == null ? null : p.GetValue(item) as IList;
        }

        UltraGridRow templateRow;
        /// <summary>Band 0's template add-row: holds its cell values and appearance; the UltraGrid shows it as its new row.</summary>
        internal UltraGridRow TemplateRow
        {
            get
            {
                if (DisplayLayout.Bands.Count == 0) return null;
                if (templateRow == null || templateRow.Band != DisplayLayout.Bands[0]) templateRow = new UltraGridRow(this, DisplayLayout.Bands[0], null, -1, null, null) { IsTemplate = true };
                return templateRow;
            }
        }

        protected virtual void OnDataBound() { }
        protected internal virtual void ApplyLayout() { }
        internal virtual void LayoutChanged() { }
        internal virtual void ColumnChanged(UltraGridColumn c) { }
        internal virtual void ColumnAdded(UltraGridColumn c) { }
        internal virtual void ColumnRemoved(UltraGridColumn c) { }
        internal virtual void SortChanged(UltraGridColumn c) { ApplySort(c.Band); }
        internal virtual void ApplySort(UltraGridBand band) { }
        internal virtual void ApplyFilters() { }
        internal virtual void CellSettingsChanged(UltraGridCell cell) { }
        internal virtual void SetRowVisible(UltraGridRow row, bool visible) { }
        internal virtual void AutoResizeAll() { }
        internal virtual DataGridViewCell GridCellOf(UltraGridCell cell) { return null; }
        internal virtual UIElement ElementForRow(UltraGridRow row) { return null; }
        internal virtual UIElement ElementForCell(UltraGridCell cell) { return null; }
        internal virtual UIElement HitTestElement(UltraGridUIElement root, Point p) { return root; }

        internal UltraGridUIElement RootElement { get { if (root == null) root = new UltraGridUIElement(this, ClientRectangle); return root; } }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); root = null; }

        protected void FireInitializeLayout()
        {
            if (InitializeLayout != null && EventManager.IsEnabled(GridEventIds.InitializeLayout)) InitializeLayout(this, new InitializeLayoutEventArgs(DisplayLayout));
        }

        protected virtual void FireInitializeRows() { foreach (UltraGridRow r in Rows) FireInitializeRow(r, false); }

        internal void FireInitializeRow(UltraGridRow row, bool reInitialize)
        {
            if (InitializeRow != null && EventManager.IsEnabled(GridEventIds.InitializeRow)) InitializeRow(this, new InitializeRowEventArgs(row, reInitialize));
        }

        /// <summary>Rows over the bound list's items (the UltraGrid answers with its DataGridView's rows).</summary>
        public virtual RowsCollection Rows
        {
            get
            {
                UltraGridBand band = DisplayLayout.Bands.Count > 0 ? DisplayLayout.Bands[0] : null;
                return new RowsCollection(band, ListRows);
            }
        }

        List<UltraGridRow> ListRows()
        {
            IList l = BoundList;
            if (l == null || DisplayLayout.Bands.Count == 0) return new List<UltraGridRow>();
            if (listRows != null && listRows.Count == l.Count)
            {
                bool same = true;
                for (int i = 0; i < l.Count && same; i++) same = object.ReferenceEquals(listRows[i].ListObject, l[i]);
                if (same) return listRows;
            }
            listRows = new List<UltraGridRow>();
            for (int i = 0; i < l.Count; i++) listRows.Add(new UltraGridRow(this, DisplayLayout.Bands[0], l[i], i, null, null));
            return listRows;
        }

        public virtual UltraGridRow ActiveRow
        {
            get { CurrencyManager cm = Currency; if (cm == null || cm.Position < 0) return null; RowsCollection rows = Rows; return cm.Position < rows.Count ? rows[cm.Position] : null; }
            set { CurrencyManager cm = Currency; if (cm != null && value != null && value.ListIndex >= 0) cm.Position = value.ListIndex; }
        }
        /// <summary>
        /// The getter always gives null in this stub, unlike Infragistics, which returns the grid's
        /// active cell.
        /// </summary>
        public virtual UltraGridCell ActiveCell { get { return null; } set { if (value != null) ActiveRow = value.Row; } }

        public virtual object GetCellValue(UltraGridCell cell)
        {
            UltraGridColumn c = cell.Column;
            object item = cell.Row.ListObject;
            if (c.Property != null && item != null) { try { return c.Property.GetValue(item); } catch (Exception) { return null; } }
            object v; return cell.Row.UnboundValues.TryGetValue(c, out v) ? v : null;
        }

        public virtual void SetCellValue(UltraGridCell cell, object value)
        {
            UltraGridColumn c = cell.Column;
            object item = cell.Row.ListObject;
            if (c.Property != null && item != null && !c.Property.IsReadOnly) c.Property.SetValue(item, ConvertTo(value, c.Property.PropertyType));
            else cell.Row.UnboundValues[c] = value;
        }

        internal static object ConvertTo(object value, Type t)
        {
            if (value == null || value == DBNull.Value)
            {
                if (t == typeof(object) || !t.IsValueType || System.Nullable.GetUnderlyingType(t) != null) return t == typeof(DBNull) ? DBNull.Value : (value == DBNull.Value && t == typeof(object) ? value : null);
                return Activator.CreateInstance(t);
            }
            if (t.IsInstanceOfType(value)) return value;
            Type u = System.Nullable.GetUnderlyingType(t) ?? t;
            try
            {
                if (u.IsEnum) return value is string ? Enum.Parse(u, (string)value) : Enum.ToObject(u, value);
                if (u == typeof(Guid)) return value is string ? new Guid((string)value) : value;
                if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(u)) return Convert.ChangeType(value, u, CultureInfo.CurrentCulture);
                TypeConverter tc = TypeDescriptor.GetConverter(u);
                if (tc.CanConvertFrom(value.GetType())) return tc.ConvertFrom(null, CultureInfo.CurrentCulture, value);
            }
            catch (Exception) { }
            return value;
        }

        internal virtual void CommitRow(UltraGridRow row) { CurrencyManager cm = Currency; if (cm != null) try { cm.EndCurrentEdit(); } catch (Exception) { } }

        public event BeforeRowsDeletedEventHandler BeforeRowsDeleted;
        public event EventHandler AfterRowsDeleted;

        /// <summary>Deletes rows from the bound list after asking BeforeRowsDeleted (and the user when prompted).</summary>
        internal virtual bool DeleteRows(UltraGridRow[] rows, bool displayPrompt)
        {
            if (rows.Length == 0) return false;
            BeforeRowsDeletedEventArgs e = new BeforeRowsDeletedEventArgs(rows, displayPrompt);
            if (BeforeRowsDeleted != null) BeforeRowsDeleted(this, e);
            if (e.Cancel) return false;
            if (e.DisplayPromptMsg && MessageBox.Show(FindForm(), "You have selected " + rows.Length + " row(s) for deletion.\nChoose Yes to delete the row(s) or No to exit.", "Delete Rows", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes) return false;
            RemoveRows(rows);
            listRows = null;
            if (AfterRowsDeleted != null) AfterRowsDeleted(this, EventArgs.Empty);
            return true;
        }

        protected virtual void RemoveRows(UltraGridRow[] rows)
        {
            foreach (UltraGridRow r in rows)
            {
                IList l = r.ParentRow == null ? BoundList : ChildList(r.ParentRow.ListObject, r.Band.Key);
                if (r.ListObject is DataRowView) ((DataRowView)r.ListObject).Delete();
                else if (l != null && !l.IsReadOnly && !l.IsFixedSize) l.Remove(r.ListObject);
            }
        }

        public bool DeleteSelectedRows() { return DeleteSelectedRows(true); }
        public bool DeleteSelectedRows(bool displayPrompt) { return DeleteRows(Selected.Rows.All, displayPrompt); }

        /// <summary>The text a value list (ValueList, UltraDropDown or UltraCombo) shows for a value; null when none.</summary>
        internal static string ValueListText(object valueList, object value)
        {
            ValueList vl = valueList as ValueList;
            if (vl != null) { ValueListItem i = vl.FindByDataValue(value); return i == null ? null : i.DisplayText; }
            return null;
        }

        public void Export(object exporter) { }
        public virtual void UpdateData() { CommitRow(ActiveRow); }
        public virtual bool PerformAction(UltraGridAction action) { return PerformAction(action, false, false); }
        /// <summary>
        /// This stub does nothing and always returns false, unlike Infragistics, which carries out
        /// the given action, such as moving between rows or entering edit mode, and reports whether
        /// it did.
        /// </summary>
        public virtual bool PerformAction(UltraGridAction action, bool shift, bool ctrl) { return false; }
        /// <summary>
        /// This stub always reports Row, unlike Infragistics, which returns flags describing the
        /// grid's actual current state, such as an active cell or edit mode.
        /// </summary>
        public UltraGridState CurrentState { get { return UltraGridState.Row; } }
    }
}
