// Stand-in for the Infragistics.Win.UltraWinGrid layout objects (layout, override, bands, columns,
// headers, sorting, filters), written from their callers. The grid control reads these settings
// and lays them onto its DataGridView whenever they change.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGridOverride
    {
        public UltraGridOverride() { }
        internal UltraGridLayout Layout { get; set; }
        void Changed() { if (Layout != null && Layout.Grid != null) Layout.Grid.LayoutChanged(); }

        DefaultableBoolean allowUpdate, allowDelete, allowColSizingB;
        AllowAddNew allowAddNew;
        SelectType selectTypeRow, selectTypeCell;
        CellClickAction cellClickAction;
        HeaderClickAction headerClickAction;
        DefaultableBoolean rowSelectors;
        Appearance rowAppearance, rowAlternateAppearance, cellAppearance, headerAppearance, activeRowAppearance, selectedRowAppearance,
            templateAddRowAppearance, addRowAppearance, rowSelectorAppearance, cellButtonAppearance, activeCellAppearance, selectedCellAppearance,
            specialRowSeparatorAppearance, filterRowAppearance, groupByRowAppearance, editCellAppearance, fixedHeaderAppearance, summaryValueAppearance, summaryFooterAppearance, rowPreviewAppearance;

        public DefaultableBoolean AllowUpdate { get { return allowUpdate; } set { allowUpdate = value; Changed(); } }
        public DefaultableBoolean AllowDelete { get { return allowDelete; } set { allowDelete = value; Changed(); } }
        public AllowAddNew AllowAddNew { get { return allowAddNew; } set { allowAddNew = value; Changed(); } }
        public SelectType SelectTypeRow { get { return selectTypeRow; } set { selectTypeRow = value; Changed(); } }
        public SelectType SelectTypeCell { get { return selectTypeCell; } set { selectTypeCell = value; Changed(); } }
        public SelectType SelectTypeCol { get; set; }
        public SelectType SelectTypeGroupByRow { get; set; }
        public CellClickAction CellClickAction { get { return cellClickAction; } set { cellClickAction = value; Changed(); } }
        public HeaderClickAction HeaderClickAction { get { return headerClickAction; } set { headerClickAction = value; Changed(); } }
        public DefaultableBoolean RowSelectors { get { return rowSelectors; } set { rowSelectors = value; Changed(); } }
        public DefaultableBoolean AllowColSizingBool { get { return allowColSizingB; } set { allowColSizingB = value; } }
        public AllowColSizing AllowColSizing { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public AllowGroupBy AllowGroupBy { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public DefaultableBoolean AllowMultiCellOperations { get; set; }
        public Activation CellActivation { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleHeader { get; set; }
        public UIElementBorderStyle BorderStyleRowSelector { get; set; }
        public UIElementBorderStyle BorderStyleTemplateAddRow { get; set; }
        public UIElementBorderStyle BorderStyleSpecialRowSeparator { get; set; }
        public int CellPadding { get; set; }
        public int CellSpacing { get; set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public ButtonDisplayStyle ButtonStyle { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public ColumnSizingArea ColumnSizingArea { get; set; }
        public int DefaultRowHeight { get; set; }
        public int DefaultColWidth { get; set; }
        public int MinRowHeight { get; set; }
        public RowSizing RowSizing { get; set; }
        public RowSizingArea RowSizingArea { get; set; }
        public int RowSpacingBefore { get; set; }
        public int RowSpacingAfter { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public HeaderPlacement HeaderPlacement { get; set; }
        public UIElementButtonStyle ButtonStyleResolved { get; set; }
        public DefaultableBoolean FixedHeaderIndicator { get; set; }
        public FilterUIType FilterUIType { get; set; }
        public DefaultableBoolean RowSelectorNumberStyle { get; set; }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }
        public int RowSelectorWidth { get; set; }
        public SpecialRowSeparator SpecialRowSeparator { get; set; }
        public int SpecialRowSeparatorHeight { get; set; }
        public string TemplateAddRowPrompt { get; set; }
        public DefaultableBoolean WrapHeaderText { get; set; }
        public ShowExpansionIndicator ExpansionIndicator { get; set; }
        public ShowExpansionIndicator ShowExpansionIndicator { get; set; }
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }
        public DefaultableBoolean SupportDataErrorInfo { get; set; }
        public Infragistics.Win.UltraWinGrid.Nullable NullableDefault { get; set; }
        public InvalidValueBehavior InvalidValueBehavior { get; set; }

        static Appearance A(ref Appearance a) { if (a == null) a = new Appearance(); return a; }
        public Appearance RowAppearance { get { return A(ref rowAppearance); } set { rowAppearance = value; } }
        public Appearance RowAlternateAppearance { get { return A(ref rowAlternateAppearance); } set { rowAlternateAppearance = value; } }
        public Appearance CellAppearance { get { return A(ref cellAppearance); } set { cellAppearance = value; } }
        public Appearance HeaderAppearance { get { return A(ref headerAppearance); } set { headerAppearance = value; } }
        public Appearance ActiveRowAppearance { get { return A(ref activeRowAppearance); } set { activeRowAppearance = value; } }
        public Appearance ActiveCellAppearance { get { return A(ref activeCellAppearance); } set { activeCellAppearance = value; } }
        public Appearance SelectedRowAppearance { get { return A(ref selectedRowAppearance); } set { selectedRowAppearance = value; } }
        public Appearance SelectedCellAppearance { get { return A(ref selectedCellAppearance); } set { selectedCellAppearance = value; } }
        public Appearance TemplateAddRowAppearance { get { return A(ref templateAddRowAppearance); } set { templateAddRowAppearance = value; } }
        public Appearance AddRowAppearance { get { return A(ref addRowAppearance); } set { addRowAppearance = value; } }
        public Appearance RowSelectorAppearance { get { return A(ref rowSelectorAppearance); } set { rowSelectorAppearance = value; } }
        public Appearance CellButtonAppearance { get { return A(ref cellButtonAppearance); } set { cellButtonAppearance = value; } }
        public Appearance SpecialRowSeparatorAppearance { get { return A(ref specialRowSeparatorAppearance); } set { specialRowSeparatorAppearance = value; } }
        public Appearance FilterRowAppearance { get { return A(ref filterRowAppearance); } set { filterRowAppearance = value; } }
        public Appearance GroupByRowAppearance { get { return A(ref groupByRowAppearance); } set { groupByRowAppearance = value; } }
        public Appearance EditCellAppearance { get { return A(ref editCellAppearance); } set { editCellAppearance = value; } }
        public Appearance FixedHeaderAppearance { get { return A(ref fixedHeaderAppearance); } set { fixedHeaderAppearance = value; } }
        public Appearance SummaryValueAppearance { get { return A(ref summaryValueAppearance); } set { summaryValueAppearance = value; } }
        public Appearance SummaryFooterAppearance { get { return A(ref summaryFooterAppearance); } set { summaryFooterAppearance = value; } }
        public Appearance CardAreaAppearance { get; set; } = new Appearance();
        public Appearance HotTrackRowAppearance { get; set; } = new Appearance();
        public Appearance HotTrackCellAppearance { get; set; } = new Appearance();
        public Appearance RowPreviewAppearance { get { return A(ref rowPreviewAppearance); } set { rowPreviewAppearance = value; } }
        internal Appearance RowAppearanceOrNull { get { return rowAppearance; } }
        internal Appearance RowAlternateAppearanceOrNull { get { return rowAlternateAppearance; } }
        internal Appearance CellAppearanceOrNull { get { return cellAppearance; } }
    }

    public enum RowSizingArea { Default, RowSelectorsOnly, RowBordersOnly, EntireRow }
    public enum SpecialRowSeparator { Default, None, TemplateAddRow, FixedRows, FilterRow, SummaryRow, All }
    [Flags] public enum SummaryDisplayAreas { Default = 0, None = 1, Top = 2, Bottom = 4, TopFixed = 8, BottomFixed = 16, InGroupByRows = 32, GroupByRowsFooter = 64, RootRowsFootersOnly = 128 }

    public enum AllowRowSummaries { Default, False, True, SingleSummary, SingleSummaryBasedOnDataType, BasedOnDataType }
    /// <summary>Which settings a layout load restores.</summary>
    [Flags] public enum PropertyCategories { None = 0, AppearanceCollection = 1, Bands = 2, Columns = 4, ColScrollRegions = 8, Groups = 16, RowScrollRegions = 32, SortedColumns = 64, UnboundColumns = 128, ValueLists = 256, Summaries = 512, ColumnFilters = 1024, CaptionAppearance = 2048, All = 0xFFFF }

    public class UltraGridLayout
    {
        Appearance appearance, captionAppearance, groupByBoxAppearance;
        UltraGridOverride ovr;
        AutoFitStyle autoFitStyle;

        public UltraGridLayout() { Bands = new BandsCollection(this); ValueLists = new ValueListsCollection(); GroupByBox = new GroupByBox(); ScrollBounds = ScrollBounds.ScrollToLastItem; }
        internal UltraGridLayout(UltraGridBase grid) : this() { Grid = grid; Bands.Set(new List<UltraGridBand> { new UltraGridBand(this, string.Empty, 0, null) }); }

        public UltraGridBase Grid { get; internal set; }
        public BandsCollection Bands { get; private set; }
        public ValueListsCollection ValueLists { get; private set; }
        public GroupByBox GroupByBox { get; private set; }
        public UltraGridOverride Override { get { if (ovr == null) ovr = new UltraGridOverride { Layout = this }; return ovr; } set { ovr = value; if (ovr != null) ovr.Layout = this; } }
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        public Appearance CaptionAppearance { get { if (captionAppearance == null) captionAppearance = new Appearance(); return captionAppearance; } set { captionAppearance = value; } }
        public AppearancesCollection Appearances { get; } = new AppearancesCollection();
        public DefaultableBoolean CaptionVisible { get; set; }
        public AutoFitStyle AutoFitStyle { get { return autoFitStyle; } set { autoFitStyle = value; if (Grid != null) Grid.LayoutChanged(); } }
        public bool AutoFitColumns { get { return autoFitStyle == AutoFitStyle.ResizeAllColumns; } set { AutoFitStyle = value ? AutoFitStyle.ResizeAllColumns : AutoFitStyle.None; } }
        public ViewStyle ViewStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public Infragistics.Win.UltraWinScrollBar.ScrollBarLook ScrollBarLook { get; } = new Infragistics.Win.UltraWinScrollBar.ScrollBarLook();
        public UIElementBorderStyle BorderStyle { get; set; }
        public UIElementBorderStyle BorderStyleCaption { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        /// <summary>How many bands deep the grid shows; the grid shows its first band, the others through the rows' child bands.</summary>
        public int MaxBandDepth { get; set; }
        public int InterBandSpacing { get; set; }
        public TabNavigation TabNavigation { get; set; }
        public EmptyRowSettings EmptyRowSettings { get; } = new EmptyRowSettings();
        public DefaultableBoolean UseFixedHeaders { get; set; }
        public object LoadStyle { get; set; }
        public object ColumnChooserEnabled { get; set; }
        public RowConnectorStyle RowConnectorStyle { get; set; }
        public Color RowConnectorColor { get; set; }

        /// <summary>The root element of the grid; hit tests against its rows, cells and headers.</summary>
        public UIElement UIElement { get { return Grid == null ? null : Grid.RootElement; } }

        public RowsCollection Rows { get { return Grid == null ? null : Grid.Rows; } }
        public UltraGridRow ActiveRow { get { return Grid == null ? null : Grid.ActiveRow; } set { if (Grid != null) Grid.ActiveRow = value; } }
        public UltraGridCell ActiveCell { get { return Grid == null ? null : Grid.ActiveCell; } set { if (Grid != null) Grid.ActiveCell = value; } }
        public AddNewBox AddNewBox { get; } = new AddNewBox();
        public void Reset() { Bands.ResetSettings(); }
        public void PerformAutoResizeColumns(bool sibling, PerformAutoSizeType type) { if (Grid != null) Grid.AutoResizeAll(); }

        /// <summary>Saves the column settings (hidden, width, position, caption) of each band.</summary>
        public void Save(System.IO.Stream stream) { LayoutSerializer.Save(this, stream); }
        public void Load(System.IO.Stream stream) { LayoutSerializer.Load(this, stream); }
        public void Save(string fileName) { using (System.IO.Stream s = System.IO.File.Create(fileName)) Save(s); }
        public void Load(string fileName) { using (System.IO.Stream s = System.IO.File.OpenRead(fileName)) Load(s); }
        public void SaveAsXml(System.IO.Stream stream) { LayoutSerializer.Save(this, stream); }
        public void LoadFromXml(System.IO.Stream stream) { LayoutSerializer.Load(this, stream); }
        /// <summary>Loads the saved settings when the categories take bands or columns (all a saved layout holds).</summary>
        public void Load(System.IO.Stream stream, PropertyCategories categories) { if ((categories & (PropertyCategories.Bands | PropertyCategories.Columns)) != 0) Load(stream); }
    }

    public class AddNewBox
    {
        public bool Hidden { get; set; } = true;
        public string Prompt { get; set; }
        public AddNewBoxStyle Style { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance ButtonAppearance { get; set; } = new Appearance();
    }
    public enum AddNewBoxStyle { Full, Compact }

    public enum RowConnectorStyle { Default, None, Dotted, Dashed, Solid, Inset, Raised }
    public enum PerformAutoSizeType { None, VisibleRows, AllRowsInBand }

    public class EmptyRowSettings
    {
        public bool ShowEmptyRows { get; set; }
        public EmptyRowStyle Style { get; set; }
    }
    public enum EmptyRowStyle { AlignWithDataRows, ExtendFirstCell, ExtendRowSelector, HideRowSelector, PrefixWithEmptyCell }

    public class GroupByBox
    {
        public bool Hidden { get; set; } = true;
        public string Prompt { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance PromptAppearance { get; set; } = new Appearance();
        public Appearance BandLabelAppearance { get; set; } = new Appearance();
    }

    public class AppearancesCollection : IEnumerable
    {
        readonly List<Appearance> list = new List<Appearance>();
        public Appearance Add(string key) { Appearance a = new Appearance(key); list.Add(a); return a; }
        public Appearance this[string key] { get { foreach (Appearance a in list) if (a.Key == key) return a; return null; } }
        public Appearance this[int i] { get { return list[i]; } }
        public bool Exists(string key) { return this[key] != null; }
        public int Count { get { return list.Count; } }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class BandsCollection : IEnumerable<UltraGridBand>, IEnumerable
    {
        readonly List<UltraGridBand> bands = new List<UltraGridBand>();
        readonly UltraGridLayout layout;
        internal BandsCollection(UltraGridLayout layout) { this.layout = layout; }

        public int Count { get { return bands.Count; } }
        public UltraGridBand this[int index] { get { return bands[index]; } }
        public UltraGridBand this[string key] { get { foreach (UltraGridBand b in bands) if (b.Key == key) return b; throw new ArgumentException(key); } }
        public bool Exists(string key) { foreach (UltraGridBand b in bands) if (b.Key == key) return true; return false; }
        internal UltraGridBand Find(string key) { foreach (UltraGridBand b in bands) if (b.Key == key) return b; return null; }
        internal void Set(List<UltraGridBand> newBands) { bands.Clear(); bands.AddRange(newBands); }
        internal void ResetSettings() { foreach (UltraGridBand b in bands) foreach (UltraGridColumn c in b.Columns) c.ResetSettings(); }
        internal UltraGridLayout Layout { get { return layout; } }
        public IEnumerator<UltraGridBand> GetEnumerator() { return bands.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return bands.GetEnumerator(); }
    }

    public class UltraGridBand
    {
        UltraGridOverride ovr;
        internal UltraGridBand(UltraGridLayout layout, string key, int index, UltraGridBand parent)
        {
            Layout = layout; Key = key; Index = index; ParentBand = parent;
            Columns = new ColumnsCollection(this);
            SortedColumns = new SortedColumnsCollection(this);
            ColumnFilters = new ColumnFiltersCollection(this);
            Summaries = new SummarySettingsCollection(this);
            ColHeadersVisible = true;
        }

        public UltraGridLayout Layout { get; private set; }
        public string Key { get; internal set; }
        public int Index { get; private set; }
        public UltraGridBand ParentBand { get; private set; }
        public ColumnsCollection Columns { get; private set; }
        public SortedColumnsCollection SortedColumns { get; private set; }
        public ColumnFiltersCollection ColumnFilters { get; private set; }
        public SummarySettingsCollection Summaries { get; private set; }
        public UltraGridOverride Override { get { if (ovr == null) ovr = new UltraGridOverride { Layout = Layout }; return ovr; } set { ovr = value; if (ovr != null) ovr.Layout = Layout; } }
        internal UltraGridOverride OverrideOrNull { get { return ovr; } }
        public bool Hidden { get; set; }
        public bool ColHeadersVisible { get; set; }
        public bool CardView { get; set; }
        public string AddButtonCaption { get; set; }
        public string ScrollTipField { get; set; }
        public string AddButtonToolTipText { get; set; }
        public bool UseRowLayout { get; set; }
        public RowLayoutStyle RowLayoutStyle { get; set; }
        public int Indentation { get; set; }
        public string Header_Caption { get; set; }
        public BandHeader Header { get { if (header == null) header = new BandHeader { Band = this }; return header; } }
        BandHeader header;
        internal PropertyDescriptorCollection ItemProperties { get; set; }

        /// <summary>Resolves a setting of the band's override, falling back to the layout's.</summary>
        internal T Resolve<T>(Func<UltraGridOverride, T> get, T notSet)
        {
            if (ovr != null) { T v = get(ovr); if (!object.Equals(v, notSet)) return v; }
            if (Layout != null) return get(Layout.Override);
            return notSet;
        }
    }

    public enum RowLayoutStyle { None, ColumnLayout, GroupLayout }

    public class BandHeader
    {
        internal UltraGridBand Band;
        public string Caption { get; set; }
        /// <summary>Height of the header row shown over the band's rows (the inner grid's column headers).</summary>
        public int Height
        {
            get
            {
                DataGridView dgv = (Band?.Layout?.Grid as UltraGrid)?.InnerGrid;
                return dgv != null && dgv.ColumnHeadersVisible ? dgv.ColumnHeadersHeight : 0;
            }
        }
        public Appearance Appearance { get; } = new Appearance();
        public bool Enabled { get; set; }
    }

    public class ColumnHeader
    {
        readonly UltraGridColumn column;
        string caption;
        int visiblePosition = -1;
        Appearance appearance;
        internal ColumnHeader(UltraGridColumn column) { this.column = column; }
        public UltraGridColumn Column { get { return column; } }
        public UltraGridBand Band { get { return column.Band; } }
        public string Caption { get { return caption ?? column.Key; } set { caption = value; column.Changed(); } }
        public int VisiblePosition { get { return visiblePosition < 0 ? column.Index : visiblePosition; } set { visiblePosition = value; column.Changed(); } }
        internal bool VisiblePositionSet { get { return visiblePosition >= 0; } }
        internal void ResetSettings() { caption = null; visiblePosition = -1; }
        public string ToolTipText { get; set; }
        public object Tag { get; set; }
        public bool Fixed { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Selected { get; set; }
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        public HeaderCheckBoxVisibility CheckBoxVisibility { get; set; }
        public void Activate() { }
    }

    public enum HeaderCheckBoxVisibility { Default, Never, Always, WhenUsingCheckEditor }

    public class ColumnsCollection : IEnumerable<UltraGridColumn>, IEnumerable
    {
        readonly List<UltraGridColumn> cols = new List<UltraGridColumn>();
        readonly UltraGridBand band;
        internal ColumnsCollection(UltraGridBand band) { this.band = band; }

        public int Count { get { return cols.Count; } }
        public UltraGridColumn this[int index] { get { return cols[index]; } }
        public UltraGridColumn this[string key]
        {
            get
            {
                UltraGridColumn c = Find(key);
                if (c == null) throw new ArgumentException("Key not found: " + key);
                return c;
            }
        }
        internal UltraGridColumn Find(string key)
        {
            foreach (UltraGridColumn c in cols) if (string.Equals(c.Key, key, StringComparison.Ordinal)) return c;
            foreach (UltraGridColumn c in cols) if (string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }
        public bool Exists(string key) { return Find(key) != null; }
        public int IndexOf(UltraGridColumn c) { return cols.IndexOf(c); }
        public int IndexOf(string key) { UltraGridColumn c = Find(key); return c == null ? -1 : cols.IndexOf(c); }

        /// <summary>Adds an unbound column.</summary>
        public UltraGridColumn Add(string key) { return Add(key, key); }
        public UltraGridColumn Add(string key, string caption)
        {
            UltraGridColumn c = Find(key);
            if (c == null) { c = new UltraGridColumn(band, key, null); cols.Add(c); }
            c.Header.Caption = caption;
            if (band.Layout != null && band.Layout.Grid != null) band.Layout.Grid.ColumnAdded(c);
            return c;
        }
        public void Remove(UltraGridColumn c) { cols.Remove(c); if (band.Layout != null && band.Layout.Grid != null) band.Layout.Grid.ColumnRemoved(c); }
        public void Remove(string key) { UltraGridColumn c = Find(key); if (c != null) Remove(c); }
        public void ClearUnbound() { foreach (UltraGridColumn c in cols.ToArray()) if (!c.IsBound) Remove(c); }
        internal void Set(List<UltraGridColumn> list) { cols.Clear(); cols.AddRange(list); }
        internal List<UltraGridColumn> List { get { return cols; } }
        public UltraGridColumn[] All { get { return cols.ToArray(); } }
        public IEnumerator<UltraGridColumn> GetEnumerator() { return cols.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return cols.GetEnumerator(); }
    }

    public class UltraGridColumn
    {
        bool hidden;
        int width;
        string format;
        ColumnStyle style;
        object valueList;
        Activation cellActivation;
        CellClickAction cellClickAction;
        EmbeddableEditorBase editor;
        Appearance cellAppearance, cellButtonAppearance, headerAppearanceUnused;
        SortIndicator sortIndicator;
        Type dataType;

        internal UltraGridColumn(UltraGridBand band, string key, PropertyDescriptor property)
        {
            Band = band; Key = key; Property = property;
            Header = new ColumnHeader(this);
            dataType = property == null ? typeof(string) : property.PropertyType;
            Width = 100;
        }

        internal PropertyDescriptor Property { get; set; }
        public PropertyDescriptor PropertyDescriptor { get { return Property; } }
        internal DataGridViewColumn GridColumn { get; set; }
        internal void Changed() { UltraGridBase g = Band.Layout == null ? null : Band.Layout.Grid; if (g != null) g.ColumnChanged(this); }
        internal void ResetSettings() { hidden = false; format = null; style = ColumnStyle.Default; valueList = null; cellActivation = Activation.AllowEdit; editor = null; cellAppearance = null; Header.ResetSettings(); }

        public UltraGridBand Band { get; private set; }
        public string Key { get; private set; }
        public int Index { get { return Band.Columns.IndexOf(this); } }
        public bool IsBound { get { return Property != null; } }
        public ColumnHeader Header { get; private set; }
        public Type DataType { get { return dataType; } set { dataType = value; Changed(); } }
        public bool Hidden { get { return hidden; } set { if (hidden != value) { hidden = value; Changed(); } } }
        public int Width { get { return GridColumn != null ? GridColumn.Width : width; } set { width = value; if (GridColumn != null && value > 0) GridColumn.Width = value; } }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        public string Format { get { return format; } set { format = value; Changed(); } }
        public IFormatProvider FormatInfo { get; set; }
        public string MaskInput { get; set; }
        public string MaskDisplayMode { get; set; }
        public ColumnStyle Style { get { return style; } set { if (style != value) { style = value; Changed(); } } }
        /// <summary>The drop-down list of the column: a ValueList, an UltraDropDown or an UltraCombo.</summary>
        public object ValueList { get { return valueList; } set { valueList = value; Changed(); } }
        public Activation CellActivation { get { return cellActivation; } set { cellActivation = value; Changed(); } }
        public CellClickAction CellClickAction { get { return cellClickAction; } set { cellClickAction = value; Changed(); } }
        public EmbeddableEditorBase Editor { get { return editor; } set { editor = value; Changed(); } }
        public object EditorComponent { get { return editorComponent; } set { editorComponent = value; Changed(); } }
        object editorComponent;
        public EmbeddableEditorBase EditorResolved { get { return editor ?? DefaultEditor(dataType); } }
        internal static EmbeddableEditorBase DefaultEditor(Type t)
        {
            t = System.Nullable.GetUnderlyingType(t ?? typeof(string)) ?? t ?? typeof(string);
            if (t == typeof(DateTime)) return new DateTimeEditor();
            if (t == typeof(bool)) return new CheckEditor();
            return new EditorWithMask();
        }
        public Appearance CellAppearance { get { if (cellAppearance == null) cellAppearance = new Appearance(); return cellAppearance; } set { cellAppearance = value; } }
        internal Appearance CellAppearanceOrNull { get { return cellAppearance; } }
        public Appearance CellButtonAppearance { get { if (cellButtonAppearance == null) cellButtonAppearance = new Appearance(); return cellButtonAppearance; } set { cellButtonAppearance = value; } }
        public SortIndicator SortIndicator { get { return sortIndicator; } set { sortIndicator = value; if (Band.Layout != null && Band.Layout.Grid != null) Band.Layout.Grid.SortChanged(this); } }
        internal void SetSortIndicatorQuiet(SortIndicator s) { sortIndicator = s; }
        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }
        public DefaultableBoolean CellMultiLine { get; set; }
        public bool VertScrollBar { get; set; }
        public CharacterCasing Case { get; set; }
        public int MaxLength { get; set; }
        public DefaultableBoolean TabStop { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public DefaultableBoolean AllowGroupBy { get; set; }
        public DefaultableBoolean AutoSizeEdit { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public Infragistics.Win.UltraWinGrid.Nullable Nullable { get; set; }
        public object NullText { get; set; }
        public object DefaultCellValue { get; set; }
        public bool LockedWidth { get; set; }
        public AutoCompleteMode AutoCompleteMode { get; set; }
        public SortComparisonType SortComparisonType { get; set; }
        public IComparer SortComparer { get; set; }
        public object Tag { get; set; }
        public bool IsChaptered { get { return Property != null && typeof(IList).IsAssignableFrom(Property.PropertyType); } }
        public InvalidValueBehavior InvalidValueBehavior { get; set; }
        public ExcludeFromColumnChooser ExcludeFromColumnChooser { get; set; }
        public bool IsVisibleInLayout { get { return !hidden; } }
        public RowLayoutColumnInfo RowLayoutColumnInfo { get; } = new RowLayoutColumnInfo();

        public void PerformAutoResize() { if (GridColumn != null && GridColumn.DataGridView != null) GridColumn.DataGridView.AutoResizeColumn(GridColumn.Index, DataGridViewAutoSizeColumnMode.AllCells); }
        public void PerformAutoResize(PerformAutoSizeType type) { PerformAutoResize(); }
        public void PerformAutoResize(PerformAutoSizeType type, bool includeHeader) { PerformAutoResize(); }
        public int CalculateAutoResizeWidth(PerformAutoSizeType type, bool includeHeader) { return GridColumn != null ? GridColumn.GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, true) : width; }
        public override string ToString() { return Key; }
    }

    public enum ExcludeFromColumnChooser { Default, True, False }
    public class RowLayoutColumnInfo
    {
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public int SpanX { get; set; }
        public int SpanY { get; set; }
        public Size PreferredCellSize { get; set; }
        public Size PreferredLabelSize { get; set; }
        public LabelPosition LabelPosition { get; set; }
    }
    public enum LabelPosition { Default, None, Left, Right, Top, Bottom, LabelOnly }

    public class SortedColumnsCollection : IEnumerable<UltraGridColumn>, IEnumerable
    {
        readonly List<UltraGridColumn> list = new List<UltraGridColumn>();
        readonly UltraGridBand band;
        internal SortedColumnsCollection(UltraGridBand band) { this.band = band; }
        public int Count { get { return list.Count; } }
        public UltraGridColumn this[int i] { get { return list[i]; } }
        public UltraGridColumn this[string key] { get { foreach (UltraGridColumn c in list) if (c.Key == key) return c; return null; } }
        public bool Exists(string key) { return this[key] != null; }
        public int Add(UltraGridColumn c, bool descending) { return Add(c, descending, false); }
        public int Add(string key, bool descending) { return Add(band.Columns[key], descending, false); }
        public int Add(string key, bool descending, bool groupBy) { return Add(band.Columns[key], descending, groupBy); }
        public int Add(UltraGridColumn c, bool descending, bool groupBy)
        {
            if (!list.Contains(c)) list.Add(c);
            c.SortIndicator = descending ? SortIndicator.Descending : SortIndicator.Ascending;
            return list.IndexOf(c);
        }
        public void Remove(UltraGridColumn c) { list.Remove(c); c.SetSortIndicatorQuiet(SortIndicator.None); }
        public void Clear() { foreach (UltraGridColumn c in list) c.SetSortIndicatorQuiet(SortIndicator.None); list.Clear(); }
        internal void SetOnly(UltraGridColumn c) { foreach (UltraGridColumn o in list) if (o != c) o.SetSortIndicatorQuiet(SortIndicator.None); list.Clear(); if (c != null) list.Add(c); }
        public void RefreshSort(bool regroup) { if (band.Layout != null && band.Layout.Grid != null) band.Layout.Grid.ApplySort(band); }
        public IEnumerator<UltraGridColumn> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    [Serializable]
    public class FilterCondition : System.Runtime.Serialization.ISerializable
    {
        public FilterCondition() { }
        protected FilterCondition(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            ComparisionOperator = (FilterComparisionOperator)info.GetInt32("Operator");
            CompareValue = info.GetValue("Value", typeof(object));
        }
        public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            info.AddValue("Operator", (int)ComparisionOperator);
            info.AddValue("Value", CompareValue);
        }
        /// <summary>Tests the row's value of this condition's column.</summary>
        public virtual bool MeetsCriteria(UltraGridRow row) { return Column == null || MeetsCriteria(row.Cells[Column].Value); }
        public FilterCondition(FilterComparisionOperator op, object value) { ComparisionOperator = op; CompareValue = value; }
        public FilterCondition(UltraGridColumn column, FilterComparisionOperator op, object value) : this(op, value) { Column = column; }
        public UltraGridColumn Column { get; set; }
        public FilterComparisionOperator ComparisionOperator { get; set; }
        public object CompareValue { get; set; }

        /// <summary>Tests a cell value against this condition.</summary>
        public bool MeetsCriteria(object value)
        {
            object cv = CompareValue;
            string s = value == null || value == DBNull.Value ? string.Empty : value.ToString();
            string c = cv == null || cv == DBNull.Value ? string.Empty : cv.ToString();
            int cmp;
            try { cmp = value is IComparable && cv != null && value.GetType() == cv.GetType() ? ((IComparable)value).CompareTo(cv) : string.Compare(s, c, StringComparison.CurrentCultureIgnoreCase); }
            catch (ArgumentException) { cmp = string.Compare(s, c, StringComparison.CurrentCultureIgnoreCase); }
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.Equals: return cmp == 0;
                case FilterComparisionOperator.NotEquals: return cmp != 0;
                case FilterComparisionOperator.LessThan: return cmp < 0;
                case FilterComparisionOperator.LessThanOrEqualTo: return cmp <= 0;
                case FilterComparisionOperator.GreaterThan: return cmp > 0;
                case FilterComparisionOperator.GreaterThanOrEqualTo: return cmp >= 0;
                case FilterComparisionOperator.StartsWith: return s.StartsWith(c, StringComparison.CurrentCultureIgnoreCase);
                case FilterComparisionOperator.EndsWith: return s.EndsWith(c, StringComparison.CurrentCultureIgnoreCase);
                case FilterComparisionOperator.Contains: return s.IndexOf(c, StringComparison.CurrentCultureIgnoreCase) >= 0;
                case FilterComparisionOperator.DoesNotContain: return s.IndexOf(c, StringComparison.CurrentCultureIgnoreCase) < 0;
                case FilterComparisionOperator.Like: return Like(s, c);
                case FilterComparisionOperator.NotLike: return !Like(s, c);
                case FilterComparisionOperator.Match: return Regex(s, c);
                case FilterComparisionOperator.DoesNotMatch: return !Regex(s, c);
                default: return true;
            }
        }
        static bool Like(string s, string pattern)
        {
            string re = "^" + System.Text.RegularExpressions.Regex.Escape(pattern).Replace("\\*", ".*").Replace("\\?", ".") + "$";
            return System.Text.RegularExpressions.Regex.IsMatch(s, re, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
        }
        static bool Regex(string s, string pattern)
        {
            try { return System.Text.RegularExpressions.Regex.IsMatch(s, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase); }
            catch (ArgumentException) { return false; }
        }
    }

    public class FilterConditionsCollection : IEnumerable<FilterCondition>, IEnumerable
    {
        readonly List<FilterCondition> list = new List<FilterCondition>();
        readonly ColumnFilter owner;
        internal FilterConditionsCollection(ColumnFilter owner) { this.owner = owner; }
        public int Count { get { return list.Count; } }
        public FilterCondition this[int i] { get { return list[i]; } }
        public FilterCondition Add(FilterComparisionOperator op, object value) { FilterCondition f = new FilterCondition(owner.Column, op, value); list.Add(f); owner.Changed(); return f; }
        public int Add(FilterCondition f) { list.Add(f); owner.Changed(); return list.Count - 1; }
        public void Remove(FilterCondition f) { list.Remove(f); owner.Changed(); }
        public void Clear() { list.Clear(); owner.Changed(); }
        public IEnumerator<FilterCondition> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class ColumnFilter
    {
        internal ColumnFilter(UltraGridColumn column) { Column = column; FilterConditions = new FilterConditionsCollection(this); }
        public ColumnFilter(UltraGridColumn column, FilterLogicalOperator logicalOperator) : this(column) { LogicalOperator = logicalOperator; }
        public UltraGridColumn Column { get; private set; }
        public FilterConditionsCollection FilterConditions { get; private set; }
        public FilterLogicalOperator LogicalOperator { get; set; }
        public void ClearFilterConditions() { FilterConditions.Clear(); }
        internal void Changed() { if (Column.Band.Layout != null && Column.Band.Layout.Grid != null) Column.Band.Layout.Grid.ApplyFilters(); }

        public bool Passes(UltraGridRow row)
        {
            if (FilterConditions.Count == 0) return true;
            bool and = LogicalOperator == FilterLogicalOperator.And;
            foreach (FilterCondition f in FilterConditions)
            {
                if (f.Column == null) f.Column = Column;
                bool ok = f.MeetsCriteria(row);
                if (and && !ok) return false;
                if (!and && ok) return true;
            }
            return and;
        }
    }

    public class ColumnFiltersCollection : IEnumerable<ColumnFilter>, IEnumerable
    {
        readonly Dictionary<UltraGridColumn, ColumnFilter> map = new Dictionary<UltraGridColumn, ColumnFilter>();
        readonly UltraGridBand band;
        internal ColumnFiltersCollection(UltraGridBand band) { this.band = band; }
        public ColumnFilter this[UltraGridColumn c] { get { ColumnFilter f; if (!map.TryGetValue(c, out f)) { f = new ColumnFilter(c); map[c] = f; } return f; } }
        public ColumnFilter this[string key] { get { return this[band.Columns[key]]; } }
        public ColumnFilter this[int index] { get { return this[band.Columns[index]]; } }
        public int Count { get { return band.Columns.Count; } }
        public void ClearAllFilters() { foreach (ColumnFilter f in map.Values) f.FilterConditions.Clear(); }
        public LogicalOperator LogicalOperator { get; set; }
        internal IEnumerable<ColumnFilter> Active { get { foreach (ColumnFilter f in map.Values) if (f.FilterConditions.Count > 0) yield return f; } }
        public IEnumerator<ColumnFilter> GetEnumerator() { foreach (UltraGridColumn c in band.Columns) yield return this[c]; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
    public enum LogicalOperator { And, Or }

    public class SummarySettings
    {
        public string Key { get; set; }
        public SummaryType SummaryType { get; set; }
        public UltraGridColumn SourceColumn { get; set; }
        public string DisplayFormat { get; set; }
        public Appearance Appearance { get; } = new Appearance();
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }
    }
    public class SummarySettingsCollection : IEnumerable<SummarySettings>, IEnumerable
    {
        readonly List<SummarySettings> list = new List<SummarySettings>();
        readonly UltraGridBand band;
        internal SummarySettingsCollection(UltraGridBand band) { this.band = band; }
        public SummarySettings Add(string key, SummaryType type, UltraGridColumn source) { SummarySettings s = new SummarySettings { Key = key, SummaryType = type, SourceColumn = source }; list.Add(s); return s; }
        public SummarySettings Add(SummaryType type, UltraGridColumn source) { return Add(null, type, source); }
        public void Clear() { list.Clear(); }
        public int Count { get { return list.Count; } }
        public IEnumerator<SummarySettings> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }
    public class SummaryValue
    {
        public SummaryValue(SummarySettings s, object value) { SummarySettings = s; Value = value; }
        public SummarySettings SummarySettings { get; private set; }
        public object Value { get; private set; }
        public Appearance Appearance { get; } = new Appearance();
    }

    public enum UltraGridState { Row = 1, Cell = 2, InEdit = 4, IsCheckbox = 8, IsDroppedDown = 16, FirstRow = 32, LastRow = 64, AddRow = 128, RowDirty = 256, CellFirst = 512, CellLast = 1024 }

    public class GridKeyActionMapping
    {
        public GridKeyActionMapping(Keys keyCode, UltraGridAction action, UltraGridState stateDisallowed, UltraGridState stateRequired, SpecialKeys specialKeysDisallowed, SpecialKeys specialKeysRequired)
        {
            KeyCode = keyCode; ActionCode = action; StateDisallowed = stateDisallowed; StateRequired = stateRequired; SpecialKeysDisallowed = specialKeysDisallowed; SpecialKeysRequired = specialKeysRequired;
        }
        public Keys KeyCode { get; set; }
        public UltraGridAction ActionCode { get; set; }
        public UltraGridState StateDisallowed { get; set; }
        public UltraGridState StateRequired { get; set; }
        public SpecialKeys SpecialKeysDisallowed { get; set; }
        public SpecialKeys SpecialKeysRequired { get; set; }
    }
    [Flags] public enum SpecialKeys { Alt = 1, Ctrl = 2, Shift = 4, AltCtrl = 3, AltShift = 5, CtrlShift = 6, All = 7 }

    public class GridKeyActionMappings : IEnumerable<GridKeyActionMapping>, IEnumerable
    {
        readonly List<GridKeyActionMapping> list = new List<GridKeyActionMapping>();
        public int Add(GridKeyActionMapping m) { list.Add(m); return list.Count - 1; }
        public void Remove(GridKeyActionMapping m) { list.Remove(m); }
        public void Clear() { list.Clear(); }
        public int Count { get { return list.Count; } }
        public GridKeyActionMapping this[int i] { get { return list[i]; } }
        public IEnumerator<GridKeyActionMapping> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>Turns grid events off and on.</summary>
    public class GridEventManager
    {
        readonly HashSet<GridEventIds> disabled = new HashSet<GridEventIds>();
        bool allDisabled;
        public void SetEnabled(GridEventIds id, bool enabled) { if (enabled) disabled.Remove(id); else disabled.Add(id); }
        public bool IsEnabled(GridEventIds id) { return !allDisabled && !disabled.Contains(id); }
        public void AllEventsEnabled(bool enabled) { allDisabled = !enabled; }
        public bool InProgress(GridEventIds id) { return false; }
    }

    /// <summary>Saves and loads the column settings of a layout as plain XML.</summary>
    static class LayoutSerializer
    {
        public static void Save(UltraGridLayout layout, System.IO.Stream stream)
        {
            var doc = new System.Xml.XmlDocument();
            var root = doc.CreateElement("Layout"); doc.AppendChild(root);
            foreach (UltraGridBand b in layout.Bands)
                foreach (UltraGridColumn c in b.Columns)
                {
                    var e = doc.CreateElement("Column");
                    e.SetAttribute("Band", b.Key ?? ""); e.SetAttribute("Key", c.Key);
                    e.SetAttribute("Hidden", c.Hidden.ToString()); e.SetAttribute("Width", c.Width.ToString());
                    e.SetAttribute("Position", c.Header.VisiblePosition.ToString()); e.SetAttribute("Sort", c.SortIndicator.ToString());
                    root.AppendChild(e);
                }
            doc.Save(stream);
        }
        public static void Load(UltraGridLayout layout, System.IO.Stream stream)
        {
            var doc = new System.Xml.XmlDocument();
            doc.Load(stream);
            foreach (System.Xml.XmlElement e in doc.DocumentElement.SelectNodes("Column"))
            {
                UltraGridBand b = layout.Bands.Find(e.GetAttribute("Band"));
                UltraGridColumn c = b == null ? null : b.Columns.Find(e.GetAttribute("Key"));
                if (c == null) continue;
                c.Hidden = bool.Parse(e.GetAttribute("Hidden"));
                c.Width = int.Parse(e.GetAttribute("Width"));
                c.Header.VisiblePosition = int.Parse(e.GetAttribute("Position"));
                SortIndicator s; if (Enum.TryParse(e.GetAttribute("Sort"), out s) && (s == SortIndicator.Ascending || s == SortIndicator.Descending)) b.SortedColumns.Add(c, s == SortIndicator.Descending);
            }
        }
    }
}
