// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadGrid's columns. Each column builds the
// controls of its cells (the same ones whether bound now or restored from view state) and fills them from data.
using System;
using System.Collections;
using System.Globalization;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public enum GridButtonColumnType { LinkButton, PushButton, ImageButton }
    public enum GridForceExtractValues { None, InEditMode, Always }
    public enum GridSortOrder { None, Ascending, Descending }

    public abstract class GridColumn
    {
        internal Hashtable state = new Hashtable();
        TableItemStyle itemStyle, headerStyle, footerStyle;

        protected T Get<T>(string key, T defaultValue) { object v = state[key]; return v == null ? defaultValue : (T)v; }
        protected void Set(string key, object value) { state[key] = value; }

        public GridTableView Owner { get; internal set; }
        public virtual string UniqueName
        {
            get { return Get<string>("UniqueName", null) ?? DefaultUniqueName; }
            set { Set("UniqueName", value); }
        }
        protected virtual string DefaultUniqueName { get { return ColumnType + (Owner != null ? Owner.Columns.IndexOf(this) : 0); } }
        public virtual string ColumnType { get { return GetType().Name; } }
        public string HeaderText { get { return Get("HeaderText", ""); } set { Set("HeaderText", value); } }
        public string HeaderTooltip { get { return Get("HeaderTooltip", ""); } set { Set("HeaderTooltip", value); } }
        /// <summary>
        /// Nothing in this stub reads HeaderImageUrl, so headers show only HeaderText or a sort
        /// link. Telerik draws the image in the header cell.
        /// </summary>
        public string HeaderImageUrl { get { return Get("HeaderImageUrl", ""); } set { Set("HeaderImageUrl", value); } }
        public string FooterText { get { return Get("FooterText", ""); } set { Set("FooterText", value); } }
        public bool Visible { get { return Get("Visible", true); } set { Set("Visible", value); } }
        public bool Display { get { return Get("Display", true); } set { Set("Display", value); } }
        public virtual string SortExpression { get { return Get("SortExpression", ""); } set { Set("SortExpression", value); } }
        public bool AllowSorting { get { return Get("AllowSorting", true); } set { Set("AllowSorting", value); } }
        public bool AllowFiltering { get { return Get("AllowFiltering", true); } set { Set("AllowFiltering", value); } }
        public bool AutoPostBackOnFilter { get { return Get("AutoPostBackOnFilter", false); } set { Set("AutoPostBackOnFilter", value); } }
        public string CurrentFilterFunction { get { return Get("CurrentFilterFunction", "NoFilter"); } set { Set("CurrentFilterFunction", value); } }
        public string CurrentFilterValue { get { return Get("CurrentFilterValue", ""); } set { Set("CurrentFilterValue", value); } }
        public Unit FilterControlWidth { get; set; }
        public bool ShowFilterIcon { get { return Get("ShowFilterIcon", true); } set { Set("ShowFilterIcon", value); } }
        public bool Resizable { get { return Get("Resizable", true); } set { Set("Resizable", value); } }
        public bool Reorderable { get { return Get("Reorderable", true); } set { Set("Reorderable", value); } }
        /// <summary>
        /// ShowSortIcon, SortAscImageUrl and SortDescImageUrl are stored but never read here.
        /// InitHeaderCell always appends a text arrow for a sorted column. In Telerik these
        /// settings decide whether a sort icon appears and which image it uses.
        /// </summary>
        public bool ShowSortIcon { get { return Get("ShowSortIcon", true); } set { Set("ShowSortIcon", value); } }
        public bool Groupable { get { return Get("Groupable", true); } set { Set("Groupable", value); } }
        public int OrderIndex { get { return Get("OrderIndex", -1); } set { Set("OrderIndex", value); } }
        public string SortAscImageUrl { get; set; }
        public string FilterImageUrl { get; set; }
        public string SortDescImageUrl { get; set; }
        public Type DataType
        {
            get { string t = Get<string>("DataType", null); return t == null ? typeof(string) : Type.GetType(t); }
            set { Set("DataType", value == null ? null : value.AssemblyQualifiedName); }
        }
        public TableItemStyle ItemStyle { get { return itemStyle ?? (itemStyle = new TableItemStyle()); } }
        public TableItemStyle HeaderStyle { get { return headerStyle ?? (headerStyle = new TableItemStyle()); } }
        public TableItemStyle FooterStyle { get { return footerStyle ?? (footerStyle = new TableItemStyle()); } }
        public virtual bool IsEditable { get { return false; } }
        internal bool HasStyles { get { return itemStyle != null || headerStyle != null; } }

        public virtual void Initialize() { }

        internal virtual void InitHeaderCell(TableCell cell)
        {
            string sort = SortExpression;
            GridTableView tv = Owner;
            bool sortable = tv != null && tv.AllowSorting && AllowSorting && !string.IsNullOrEmpty(sort);
            if (sortable)
            {
                LinkButton lb = new LinkButton();
                lb.Text = HttpUtility.HtmlEncode(HeaderText);
                lb.CommandName = RadGrid.SortCommandName;
                lb.CommandArgument = sort;
                lb.CausesValidation = false;
                if (!string.IsNullOrEmpty(HeaderTooltip)) lb.ToolTip = HeaderTooltip;
                cell.Controls.Add(lb);
                GridSortExpression se = tv.SortExpressions.Find(sort);
                if (se != null && se.SortOrder != GridSortOrder.None)
                    cell.Controls.Add(new LiteralControl(se.SortOrder == GridSortOrder.Ascending ? " &#9650;" : " &#9660;"));
            }
            else
            {
                cell.Text = HeaderText.Length > 0 ? HttpUtility.HtmlEncode(HeaderText) : "&nbsp;";
                if (!string.IsNullOrEmpty(HeaderTooltip)) cell.ToolTip = HeaderTooltip;
            }
        }

        /// <summary>Builds the controls of a data cell (editors when the item edits in place).</summary>
        internal virtual void InitCell(TableCell cell, GridItem item, bool editing) { }

        /// <summary>Fills the cell from item.DataItem.</summary>
        internal virtual void BindCell(TableCell cell, GridItem item, bool editing) { }

        internal virtual void InitEditorCell(TableCell cell, GridEditableItem item, bool insert) { }
        internal virtual void BindEditorCell(TableCell cell, GridEditableItem item) { }
        internal virtual void ExtractValues(IDictionary values, GridEditableItem item, TableCell cell) { }

        internal static string Format(object value, string format)
        {
            if (value == null || value is DBNull) return "";
            // the program gives both composite formats ("{0:d}") and bare specifiers ("d", "c3")
            if (!string.IsNullOrEmpty(format) && format.Contains("{")) return string.Format(CultureInfo.CurrentCulture, format, value);
            if (!string.IsNullOrEmpty(format) && value is IFormattable f) return f.ToString(format, CultureInfo.CurrentCulture);
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        internal static object Eval(object dataItem, string field)
        {
            if (dataItem == null || string.IsNullOrEmpty(field)) return null;
            try { return DataBinder.Eval(dataItem, field); }
            catch (HttpException) { return null; }
        }
    }

    public class GridColumnCollection : IEnumerable
    {
        readonly GridTableView owner;
        readonly ArrayList list = new ArrayList();
        internal GridColumnCollection(GridTableView owner) { this.owner = owner; }
        public int Count { get { return list.Count; } }
        public GridColumn this[int index] { get { return (GridColumn)list[index]; } }
        public void Add(GridColumn column) { column.Owner = owner; list.Add(column); }
        public void AddAt(int index, GridColumn column) { column.Owner = owner; list.Insert(index, column); }
        public void Insert(int index, GridColumn column) { AddAt(index, column); }
        public void Remove(GridColumn column) { list.Remove(column); }
        public void RemoveAt(int index) { list.RemoveAt(index); }
        public void Clear() { list.Clear(); }
        public bool Contains(GridColumn column) { return list.Contains(column); }
        public int IndexOf(GridColumn column) { return list.IndexOf(column); }
        public GridColumn FindByUniqueName(string uniqueName)
        {
            GridColumn c = FindByUniqueNameSafe(uniqueName);
            if (c == null) throw new GridException("Cannot find a column with UniqueName '" + uniqueName + "'");
            return c;
        }
        public GridColumn FindByUniqueNameSafe(string uniqueName)
        {
            foreach (GridColumn c in list) if (string.Equals(c.UniqueName, uniqueName, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }
        public GridColumn FindByDataField(string dataField)
        {
            foreach (GridColumn c in list) { var e = c as GridEditableColumn; if (e != null && e.DataField == dataField) return c; }
            return null;
        }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class GridException : Exception { public GridException(string message) : base(message) { } }

    /// <summary>Base of the columns that read a data field and can be edited.</summary>
    public abstract class GridEditableColumn : GridColumn
    {
        public virtual string DataField { get { return Get("DataField", ""); } set { Set("DataField", value); } }
        public bool ReadOnly { get { return Get("ReadOnly", false); } set { Set("ReadOnly", value); } }
        public GridForceExtractValues ForceExtractValue { get { return Get("ForceExtractValue", GridForceExtractValues.None); } set { Set("ForceExtractValue", value); } }
        public string ColumnEditorID { get; set; }
        public bool ConvertEmptyStringToNull { get { return Get("ConvertEmptyStringToNull", true); } set { Set("ConvertEmptyStringToNull", value); } }
        public string EmptyDataText { get { return Get("EmptyDataText", ""); } set { Set("EmptyDataText", value); } }
        public int EditFormColumnIndex { get; set; }
        public override bool IsEditable { get { return !ReadOnly; } }
        protected override string DefaultUniqueName { get { return DataField.Length > 0 ? DataField : base.DefaultUniqueName; } }
        public override string SortExpression { get { return Get<string>("SortExpression", null) ?? DataField; } set { Set("SortExpression", value); } }
    }

    public class GridBoundColumn : GridEditableColumn
    {
        public string DataFormatString { get { return Get("DataFormatString", ""); } set { Set("DataFormatString", value); } }
        public bool HtmlEncode { get { return Get("HtmlEncode", false); } set { Set("HtmlEncode", value); } }
        public int MaxLength { get { return Get("MaxLength", 0); } set { Set("MaxLength", value); } }
        public string DefaultInsertValue { get { return Get("DefaultInsertValue", ""); } set { Set("DefaultInsertValue", value); } }

        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            if (editing && !ReadOnly) InitEditorCell(cell, (GridEditableItem)item, item is GridDataInsertItem);
        }

        internal override void BindCell(TableCell cell, GridItem item, bool editing)
        {
            if (editing && !ReadOnly) { BindEditorCell(cell, (GridEditableItem)item); return; }
            string s = Format(Eval(item.DataItem, DataField), DataFormatString);
            if (s.Length == 0) s = EmptyDataText;
            cell.Text = s.Length == 0 ? "&nbsp;" : (HtmlEncode ? HttpUtility.HtmlEncode(s) : s);
        }

        internal override void InitEditorCell(TableCell cell, GridEditableItem item, bool insert)
        {
            TextBox tb = new TextBox();
            tb.ID = "TB_" + UniqueName;
            if (MaxLength > 0) tb.MaxLength = MaxLength;
            cell.Controls.Add(tb);
            item.EditManager.Register(this, new GridTextBoxColumnEditor(tb));
        }

        internal override void BindEditorCell(TableCell cell, GridEditableItem item)
        {
            var ed = item.EditManager.GetColumnEditor(this) as GridTextBoxColumnEditor;
            if (ed == null) return;
            object v = item.DataItem == null ? (object)DefaultInsertValue : Eval(item.DataItem, DataField);
            ed.Text = Format(v, null);
        }

        internal override void ExtractValues(IDictionary values, GridEditableItem item, TableCell cell)
        {
            var ed = item.EditManager.GetColumnEditor(this) as GridTextBoxColumnEditor;
            if (ed != null) values[DataField] = ConvertEmptyStringToNull && ed.Text.Length == 0 ? null : ed.Text;
        }
    }

    /// <summary>
    /// Here NumericType is stored and ignored, and the column edits through the plain TextBox of
    /// GridBoundColumn. In Telerik a GridNumericColumn edits with a numeric input control and uses
    /// NumericType to format it.
    /// </summary>
    public class GridNumericColumn : GridBoundColumn { public GridNumericColumnType NumericType { get; set; } }
    public enum GridNumericColumnType { Number, Currency, Percent }
    /// <summary>
    /// PickerType is stored and ignored in this stub, and editing falls back to the plain TextBox
    /// of GridBoundColumn. Telerik edits a GridDateTimeColumn with a date and time picker whose
    /// kind follows PickerType.
    /// </summary>
    public class GridDateTimeColumn : GridBoundColumn { public GridDateTimeColumnPickerType PickerType { get; set; } }
    public enum GridDateTimeColumnPickerType { DatePicker, DateTimePicker, TimePicker, None }

    public class GridCheckBoxColumn : GridEditableColumn
    {
        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            if (editing && !ReadOnly) { InitEditorCell(cell, (GridEditableItem)item, item is GridDataInsertItem); return; }
            CheckBox cb = new CheckBox();
            cb.Enabled = false;
            cell.Controls.Add(cb);
        }

        internal override void BindCell(TableCell cell, GridItem item, bool editing)
        {
            if (editing && !ReadOnly) { BindEditorCell(cell, (GridEditableItem)item); return; }
            object v = Eval(item.DataItem, DataField);
            if (cell.Controls.Count > 0) ((CheckBox)cell.Controls[0]).Checked = v is bool && (bool)v;
        }

        internal override void InitEditorCell(TableCell cell, GridEditableItem item, bool insert)
        {
            CheckBox cb = new CheckBox();
            cb.ID = "CB_" + UniqueName;
            cell.Controls.Add(cb);
            item.EditManager.Register(this, new GridCheckBoxColumnEditor(cb));
        }

        internal override void BindEditorCell(TableCell cell, GridEditableItem item)
        {
            var ed = item.EditManager.GetColumnEditor(this) as GridCheckBoxColumnEditor;
            object v = Eval(item.DataItem, DataField);
            if (ed != null) ed.CheckBoxControl.Checked = v is bool && (bool)v;
        }

        internal override void ExtractValues(IDictionary values, GridEditableItem item, TableCell cell)
        {
            var ed = item.EditManager.GetColumnEditor(this) as GridCheckBoxColumnEditor;
            if (ed != null) values[DataField] = ed.CheckBoxControl.Checked;
        }
    }

    public class GridTemplateColumn : GridEditableColumn
    {
        public ITemplate ItemTemplate { get; set; }
        public ITemplate EditItemTemplate { get; set; }
        public ITemplate InsertItemTemplate { get; set; }
        public ITemplate HeaderTemplate { get; set; }
        public ITemplate FooterTemplate { get; set; }
        public override bool IsEditable { get { return !ReadOnly && (EditItemTemplate != null || InsertItemTemplate != null); } }

        internal override void InitHeaderCell(TableCell cell)
        {
            if (HeaderTemplate != null) HeaderTemplate.InstantiateIn(cell); else base.InitHeaderCell(cell);
        }

        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            if (editing && IsEditable) { InitEditorCell(cell, (GridEditableItem)item, item is GridDataInsertItem); return; }
            if (ItemTemplate != null) ItemTemplate.InstantiateIn(cell);
        }

        internal override void BindCell(TableCell cell, GridItem item, bool editing)
        {
            if (ItemTemplate == null && !(editing && IsEditable))
            {
                string s = Format(Eval(item.DataItem, DataField), null);
                cell.Text = s.Length == 0 ? "&nbsp;" : HttpUtility.HtmlEncode(s);
            }
        }

        internal override void InitEditorCell(TableCell cell, GridEditableItem item, bool insert)
        {
            ITemplate t = insert && InsertItemTemplate != null ? InsertItemTemplate : (EditItemTemplate ?? ItemTemplate);
            if (t != null) t.InstantiateIn(cell);
            item.EditManager.Register(this, new GridTemplateColumnEditor(cell));
        }

        internal override void ExtractValues(IDictionary values, GridEditableItem item, TableCell cell)
        {
            ITemplate t = item.IsInsertItem && InsertItemTemplate != null ? InsertItemTemplate : EditItemTemplate;
            GridEditFormItem.ExtractFrom(t, cell, values);
        }
    }

    public class GridHyperLinkColumn : GridColumn
    {
        public string[] DataNavigateUrlFields { get { return Get<string[]>("DataNavigateUrlFields", null); } set { Set("DataNavigateUrlFields", value); } }
        public string DataNavigateUrlFormatString { get { return Get("DataNavigateUrlFormatString", ""); } set { Set("DataNavigateUrlFormatString", value); } }
        public string DataTextField { get { return Get("DataTextField", ""); } set { Set("DataTextField", value); } }
        public string DataTextFormatString { get { return Get("DataTextFormatString", ""); } set { Set("DataTextFormatString", value); } }
        public string NavigateUrl { get { return Get("NavigateUrl", ""); } set { Set("NavigateUrl", value); } }
        public string Text { get { return Get("Text", ""); } set { Set("Text", value); } }
        public string Target { get { return Get("Target", ""); } set { Set("Target", value); } }
        public string ImageUrl { get { return Get("ImageUrl", ""); } set { Set("ImageUrl", value); } }
        public override string SortExpression { get { return Get<string>("SortExpression", null) ?? DataTextField; } set { Set("SortExpression", value); } }

        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            HyperLink h = new HyperLink();
            cell.Controls.Add(h);
        }

        internal override void BindCell(TableCell cell, GridItem item, bool editing)
        {
            HyperLink h = (HyperLink)cell.Controls[0];
            h.Target = Target;
            if (ImageUrl.Length > 0) h.ImageUrl = ImageUrl;
            h.Text = DataTextField.Length > 0 ? Format(Eval(item.DataItem, DataTextField), DataTextFormatString) : Text;
            if (DataNavigateUrlFields != null && DataNavigateUrlFields.Length > 0)
            {
                object[] args = new object[DataNavigateUrlFields.Length];
                for (int i = 0; i < args.Length; i++) args[i] = Eval(item.DataItem, DataNavigateUrlFields[i]);
                h.NavigateUrl = DataNavigateUrlFormatString.Length > 0 ? string.Format(DataNavigateUrlFormatString, args) : Convert.ToString(args[0]);
            }
            else h.NavigateUrl = NavigateUrl;
        }
    }

    public class GridButtonColumn : GridColumn
    {
        public GridButtonColumnType ButtonType { get { return Get("ButtonType", GridButtonColumnType.LinkButton); } set { Set("ButtonType", value); } }
        public string CommandName { get { return Get("CommandName", ""); } set { Set("CommandName", value); } }
        public string CommandArgument { get { return Get("CommandArgument", ""); } set { Set("CommandArgument", value); } }
        public string Text { get { return Get("Text", ""); } set { Set("Text", value); } }
        public string ImageUrl { get { return Get("ImageUrl", ""); } set { Set("ImageUrl", value); } }
        public string DataTextField { get { return Get("DataTextField", ""); } set { Set("DataTextField", value); } }
        public string DataTextFormatString { get { return Get("DataTextFormatString", ""); } set { Set("DataTextFormatString", value); } }
        public string ConfirmText { get { return Get("ConfirmText", ""); } set { Set("ConfirmText", value); } }
        /// <summary>
        /// ConfirmTitle, ConfirmDialogType, ButtonCssClass and Description are kept but not used by
        /// InitCell or MakeButton. The confirm prompt is always the browser's confirm box, and no
        /// CSS class is set. In Telerik, ButtonCssClass goes on the rendered button and
        /// ConfirmDialogType can select a RadWindow dialog.
        /// </summary>
        public string ConfirmTitle { get; set; }
        public GridConfirmDialogType ConfirmDialogType { get; set; }
        public string ButtonCssClass { get; set; }
        public string Description { get; set; }

        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            cell.Controls.Add(GridEditCommandColumn.MakeButton(ButtonType, CommandName, Text, ImageUrl, CommandArgument, ConfirmText));
        }

        internal override void BindCell(TableCell cell, GridItem item, bool editing)
        {
            if (DataTextField.Length == 0 || cell.Controls.Count == 0) return;
            string t = Format(Eval(item.DataItem, DataTextField), DataTextFormatString);
            Control b = cell.Controls[0];
            if (b is LinkButton) ((LinkButton)b).Text = HttpUtility.HtmlEncode(t);
            else if (b is Button) ((Button)b).Text = t;
            else if (b is ImageButton) ((ImageButton)b).AlternateText = t;
        }
    }

    public enum GridConfirmDialogType { Classic, RadWindow }

    /// <summary>Edit button in display mode; Update/Insert and Cancel while the row edits in place.</summary>
    public class GridEditCommandColumn : GridColumn
    {
        public GridButtonColumnType ButtonType { get { return Get("ButtonType", GridButtonColumnType.LinkButton); } set { Set("ButtonType", value); } }
        public string EditText { get { return Get("EditText", "Edit"); } set { Set("EditText", value); } }
        public string UpdateText { get { return Get("UpdateText", "Update"); } set { Set("UpdateText", value); } }
        public string CancelText { get { return Get("CancelText", "Cancel"); } set { Set("CancelText", value); } }
        public string InsertText { get { return Get("InsertText", "Insert"); } set { Set("InsertText", value); } }
        public string EditImageUrl { get { return Get("EditImageUrl", ""); } set { Set("EditImageUrl", value); } }
        public string UpdateImageUrl { get { return Get("UpdateImageUrl", ""); } set { Set("UpdateImageUrl", value); } }
        public string CancelImageUrl { get { return Get("CancelImageUrl", ""); } set { Set("CancelImageUrl", value); } }
        public string InsertImageUrl { get { return Get("InsertImageUrl", ""); } set { Set("InsertImageUrl", value); } }

        internal override void InitCell(TableCell cell, GridItem item, bool editing)
        {
            if (!editing) { cell.Controls.Add(MakeButton(ButtonType, RadGrid.EditCommandName, EditText, EditImageUrl, "", "")); return; }
            AddUpdateCancel(cell, item is GridDataInsertItem || item is GridEditFormInsertItem);
        }

        internal void AddUpdateCancel(Control cell, bool insert)
        {
            if (insert) cell.Controls.Add(MakeButton(ButtonType, RadGrid.PerformInsertCommandName, InsertText, InsertImageUrl, "", ""));
            else cell.Controls.Add(MakeButton(ButtonType, RadGrid.UpdateCommandName, UpdateText, UpdateImageUrl, "", ""));
            cell.Controls.Add(new LiteralControl("&nbsp;"));
            Control cancel = MakeButton(ButtonType, RadGrid.CancelCommandName, CancelText, CancelImageUrl, "", "");
            cell.Controls.Add(cancel);
        }

        internal static Control MakeButton(GridButtonColumnType type, string command, string text, string imageUrl, string argument, string confirm)
        {
            string click = string.IsNullOrEmpty(confirm) ? null : "if(!confirm('" + RadWebControl.Js(confirm) + "'))return false;";
            bool validates = command == RadGrid.UpdateCommandName || command == RadGrid.PerformInsertCommandName;
            switch (type)
            {
                case GridButtonColumnType.ImageButton:
                    var ib = new ImageButton { CommandName = command, CommandArgument = argument, ImageUrl = imageUrl, AlternateText = text, ToolTip = text, CausesValidation = validates };
                    if (click != null) ib.OnClientClick = click;
                    return ib;
                case GridButtonColumnType.PushButton:
                    var b = new Button { CommandName = command, CommandArgument = argument, Text = text, CausesValidation = validates };
                    if (click != null) b.OnClientClick = click;
                    return b;
                default:
                    var lb = new LinkButton { CommandName = command, CommandArgument = argument, Text = HttpUtility.HtmlEncode(text), CausesValidation = validates };
                    if (!string.IsNullOrEmpty(imageUrl)) lb.Text = "<img src=\"" + HttpUtility.HtmlAttributeEncode(imageUrl.StartsWith("~") ? VirtualPathUtility.ToAbsolute(imageUrl) : imageUrl) + "\" alt=\"" + HttpUtility.HtmlAttributeEncode(text) + "\" border=\"0\" />";
                    if (click != null) lb.OnClientClick = click;
                    return lb;
            }
        }
    }

    /// <summary>
    /// These three columns have empty bodies here, so their cells stay empty. In Telerik,
    /// GridClientSelectColumn renders a selection checkbox in each row, and GridExpandColumn
    /// renders an expand or collapse button for hierarchical rows.
    /// </summary>
    public class GridRowIndicatorColumn : GridColumn { }
    public class GridExpandColumn : GridColumn { }
    public class GridClientSelectColumn : GridColumn { }

    public interface IGridColumnEditor { }

    public abstract class GridColumnEditorBase : IGridColumnEditor
    {
        public virtual Control ContainerControl { get; protected set; }
    }

    public class GridTextBoxColumnEditor : GridColumnEditorBase
    {
        public GridTextBoxColumnEditor() { }
        internal GridTextBoxColumnEditor(TextBox tb) { TextBoxControl = tb; ContainerControl = tb.Parent; }
        public TextBox TextBoxControl { get; private set; }
        public string Text { get { return TextBoxControl.Text; } set { TextBoxControl.Text = value; } }
        /// <summary>
        /// Each read returns a new TableItemStyle that is attached to nothing, so anything set on
        /// it is lost. In Telerik, TextBoxStyle is kept and applied to the editor's text box.
        /// </summary>
        public TableItemStyle TextBoxStyle { get { return new TableItemStyle(); } }
    }

    public class GridCheckBoxColumnEditor : GridColumnEditorBase
    {
        internal GridCheckBoxColumnEditor(CheckBox cb) { CheckBoxControl = cb; }
        public CheckBox CheckBoxControl { get; private set; }
        public bool Value { get { return CheckBoxControl.Checked; } set { CheckBoxControl.Checked = value; } }
    }

    public class GridTemplateColumnEditor : GridColumnEditorBase
    {
        internal GridTemplateColumnEditor(Control container) { ContainerControl = container; }
    }

    /// <summary>The editors of one editable item, by column.</summary>
    public class GridEditManager
    {
        readonly Hashtable editors = new Hashtable(StringComparer.OrdinalIgnoreCase);
        internal void Register(GridColumn column, IGridColumnEditor editor) { editors[column.UniqueName] = editor; }
        public IGridColumnEditor GetColumnEditor(string uniqueName) { return (IGridColumnEditor)editors[uniqueName]; }
        public IGridColumnEditor GetColumnEditor(GridColumn column) { return column == null ? null : GetColumnEditor(column.UniqueName); }
    }
}
