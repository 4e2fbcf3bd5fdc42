// Stand-in for the Infragistics.Win.UltraWinGrid rows and cells (UltraGridRow, UltraGridCell,
// RowsCollection, Selected, the grid's UI elements), written from their callers. A row wraps one
// item of the bound list (and, in an UltraGrid, the DataGridView row that shows it).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Rows, cells, child bands and selection lists that read their state from the owning grid each
    /// time they are asked. A row with a DataGridViewRow at a nonnegative index keeps its selection
    /// and visibility there, and otherwise in its own fields. Row lists are fetched again through a
    /// delegate on each access. The row and cell selection lists are rebuilt by scanning the grid's
    /// rows or the inner grid's selected cells.
    /// </summary>
    public enum RefreshRow { RefreshDisplay, FireInitializeRow, ReloadData }

    public class UltraGridRow
    {
        Appearance appearance, cellAppearance, rowSelectorAppearance;
        CellsCollection cells;
        ChildBandsCollection childBands;
        bool selected, hidden;
        internal readonly Dictionary<UltraGridColumn, object> UnboundValues = new Dictionary<UltraGridColumn, object>();

        internal UltraGridRow(UltraGridBase grid, UltraGridBand band, object listObject, int listIndex, DataGridViewRow gridRow, UltraGridRow parent)
        {
            Grid = grid; Band = band; ListObject = listObject; ListIndex = listIndex; GridRow = gridRow; ParentRow = parent;
        }

        internal UltraGridBase Grid { get; private set; }
        internal DataGridViewRow GridRow { get; set; }
        public UltraGridBand Band { get; private set; }
        public object ListObject { get; internal set; }
        public int ListIndex { get; internal set; }
        public UltraGridRow ParentRow { get; private set; }
        public int Index { get { return GridRow != null ? GridRow.Index : ListIndex; } }
        /// <summary>
        /// In this stub the visible index is the same as Index, even when hidden or filtered rows
        /// come before it; Infragistics counts only visible rows.
        /// </summary>
        public int VisibleIndex { get { return Index; } }
        public object Tag { get; set; }
        public string Description { get; set; }
        public string ToolTipText { get; set; }
        public Activation Activation { get; set; }
        /// <summary>
        /// In this stub a row with no DataGridViewRow reports a fixed height of 20, and setting the
        /// height is ignored.
        /// </summary>
        public int Height { get { return GridRow != null ? GridRow.Height : 20; } set { if (GridRow != null) GridRow.Height = value; } }
        public bool IsAddRow { get { return GridRow != null && GridRow.IsNewRow; } }
        internal bool IsTemplate;
        public bool IsTemplateAddRow { get { return IsTemplate || GridRow != null && GridRow.IsNewRow; } }
        /// <summary>
        /// In this stub this matches IsTemplateAddRow even after the template row has been edited;
        /// in Infragistics it turns false once the row is modified.
        /// </summary>
        public bool IsUnmodifiedTemplateAddRow { get { return IsTemplateAddRow; } }
        /// <summary>
        /// In this stub this is always false, and grouping rows are never produced; Infragistics
        /// returns true for group-by rows.
        /// </summary>
        public bool IsGroupByRow { get { return false; } }
        public bool IsDataRow { get { return !IsAddRow; } }
        public bool IsFilterRow { get { return false; } }
        public bool IsFilteredOut { get { return GridRow != null && !GridRow.Visible && !hidden; } }
        public bool IsActiveRow { get { return Grid != null && Grid.ActiveRow == this; } }
        public bool DataChanged { get { return Grid is UltraGrid && ((UltraGrid)Grid).InnerGrid.IsCurrentRowDirty && IsActiveRow; } }
        public bool Expanded { get; set; }
        public bool HasChild() { return ChildBands.Count > 0 && ChildBands[0].Rows.Count > 0; }
        /// <summary>
        /// The includeHidden argument is ignored in this stub.
        /// </summary>
        public bool HasChild(bool includeHidden) { return HasChild(); }
        public bool HasNextSibling() { return Grid != null && Index + 1 < Grid.Rows.Count; }
        public bool HasPrevSibling() { return Index > 0; }

        public bool Hidden
        {
            get { return hidden; }
            set { hidden = value; if (IsTemplate ? Grid != null : GridRow != null && GridRow.Index >= 0) { Grid.SetRowVisible(this, !value); } }
        }

        public bool Selected
        {
            get { return GridRow != null && GridRow.Index >= 0 ? GridRow.Selected : selected; }
            set { if (GridRow != null && GridRow.Index >= 0) GridRow.Selected = value; else selected = value; }
        }

        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; Invalidate(); } }
        internal Appearance AppearanceOrNull { get { return appearance; } }
        public Appearance CellAppearance { get { if (cellAppearance == null) cellAppearance = new Appearance(); return cellAppearance; } set { cellAppearance = value; } }
        internal Appearance CellAppearanceOrNull { get { return cellAppearance; } }
        public Appearance RowSelectorAppearance { get { if (rowSelectorAppearance == null) rowSelectorAppearance = new Appearance(); return rowSelectorAppearance; } set { rowSelectorAppearance = value; } }
        internal Appearance RowSelectorAppearanceOrNull { get { return rowSelectorAppearance; } }

        public CellsCollection Cells { get { if (cells == null) cells = new CellsCollection(this); return cells; } }
        public ChildBandsCollection ChildBands { get { if (childBands == null) childBands = new ChildBandsCollection(this); return childBands; } }

        public UltraGridCell GetCell(UltraGridColumn c) { return Cells[c]; }
        public object GetCellValue(UltraGridColumn c) { return Cells[c].Value; }
        public object GetCellValue(string key) { return Cells[key].Value; }
        public string GetCellText(UltraGridColumn c) { return Cells[c].Text; }

        public void Activate() { if (Grid != null) Grid.ActiveRow = this; }
        public bool Update() { if (Grid != null) Grid.CommitRow(this); return true; }
        public void CancelUpdate() { if (Grid is UltraGrid) ((UltraGrid)Grid).InnerGrid.CancelEdit(); }
        public bool Delete() { return Delete(true); }
        public bool Delete(bool displayPrompt) { return Grid != null && Grid.DeleteRows(new[] { this }, displayPrompt); }
        public void Refresh() { Invalidate(); }
        public void Refresh(RefreshRow action) { if (action == RefreshRow.FireInitializeRow && Grid != null) Grid.FireInitializeRow(this, true); Invalidate(); }
        /// <summary>
        /// In this stub only this row's Expanded flag is set, and its descendants are not expanded
        /// as they are in Infragistics.
        /// </summary>
        public void ExpandAll() { Expanded = true; }
        public void CollapseAll() { Expanded = false; }
        public void Invalidate() { if (GridRow != null && GridRow.DataGridView != null && GridRow.Index >= 0) GridRow.DataGridView.InvalidateRow(GridRow.Index); }

        public UIElement GetUIElement() { return Grid == null ? null : Grid.ElementForRow(this); }
        public override string ToString() { return "Row " + Index; }
    }

    public class CellsCollection : IEnumerable<UltraGridCell>, IEnumerable
    {
        readonly UltraGridRow row;
        readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();
        internal CellsCollection(UltraGridRow row) { this.row = row; }
        public UltraGridCell this[UltraGridColumn c] { get { UltraGridCell cell; if (!cells.TryGetValue(c, out cell)) { cell = new UltraGridCell(row, c); cells[c] = cell; } return cell; } }
        public UltraGridCell this[string key] { get { return this[row.Band.Columns[key]]; } }
        public UltraGridCell this[int index] { get { return this[row.Band.Columns[index]]; } }
        public int Count { get { return row.Band.Columns.Count; } }
        public bool Exists(string key) { return row.Band.Columns.Exists(key); }
        public IEnumerator<UltraGridCell> GetEnumerator() { foreach (UltraGridColumn c in row.Band.Columns) yield return this[c]; }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class UltraGridCell
    {
        Appearance appearance, buttonAppearance;
        EmbeddableEditorBase editor;
        object valueList;
        Activation? activation;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column) { Row = row; Column = column; }

        public UltraGridRow Row { get; private set; }
        public UltraGridColumn Column { get; private set; }
        public UltraGridBand Band { get { return Column.Band; } }
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public bool Hidden { get; set; }
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; Row.Invalidate(); } }
        internal Appearance AppearanceOrNull { get { return appearance; } }
        public Appearance ButtonAppearance { get { if (buttonAppearance == null) buttonAppearance = new Appearance(); return buttonAppearance; } set { buttonAppearance = value; } }
        public Appearance ActiveAppearance { get; set; }
        public Appearance SelectedAppearance { get; set; }
        public Activation Activation
        {
            get { return activation ?? (Row.Activation != Activation.AllowEdit ? Row.Activation : Column.CellActivation); }
            set { activation = value; if (Row.Grid != null) Row.Grid.CellSettingsChanged(this); }
        }
        internal bool HasOwnActivation { get { return activation.HasValue; } }
        public EmbeddableEditorBase Editor { get { return editor; } set { editor = value; if (Row.Grid != null) Row.Grid.CellSettingsChanged(this); } }
        public EmbeddableEditorBase EditorResolved { get { var e = editor ?? Column.EditorResolved; e.Value = Value; return e; } }
        public object ValueList { get { return valueList; } set { valueList = value; if (Row.Grid != null) Row.Grid.CellSettingsChanged(this); } }
        internal object ValueListResolved { get { return valueList ?? Column.ValueList; } }
        ColumnStyle style;
        public ColumnStyle Style { get { return style; } set { style = value; if (Row.Grid != null) Row.Grid.CellSettingsChanged(this); } }

        public object Value
        {
            get { return Row.Grid == null ? null : Row.Grid.GetCellValue(this); }
            set { if (Row.Grid != null) Row.Grid.SetCellValue(this, value); }
        }
        /// <summary>
        /// In this stub this returns the current value; in Infragistics it is the value before the
        /// pending edit.
        /// </summary>
        public object OriginalValue { get { return Value; } }

        /// <summary>The text the cell shows: its value formatted, or its value-list text.</summary>
        public string Text
        {
            get
            {
                if (IsInEditMode && Row.Grid is UltraGrid)
                {
                    Control ec = ((UltraGrid)Row.Grid).InnerGrid.EditingControl;
                    if (ec != null) return ec.Text;
                }
                object v = Value;
                if (v == null || v == DBNull.Value) return string.Empty;
                object vl = ValueListResolved;
                if (vl != null) { string t = UltraGridBase.ValueListText(vl, v); if (t != null) return t; }
                if (!string.IsNullOrEmpty(Column.Format) && v is IFormattable) return ((IFormattable)v).ToString(Column.Format, Column.FormatInfo ?? CultureInfo.CurrentCulture);
                return v.ToString();
            }
        }
        /// <summary>
        /// The mask mode is ignored in this stub, which returns the plain display text.
        /// </summary>
        public string GetText(MaskMode mode) { return Text; }

        public bool IsInEditMode
        {
            get
            {
                UltraGrid g = Row.Grid as UltraGrid;
                if (g == null || !g.InnerGrid.IsCurrentCellInEditMode || g.InnerGrid.CurrentCell == null) return false;
                return g.ActiveCell == this;
            }
        }
        public bool Selected
        {
            get { DataGridViewCell c = Row.Grid == null ? null : Row.Grid.GridCellOf(this); return c != null && c.Selected; }
            set { DataGridViewCell c = Row.Grid == null ? null : Row.Grid.GridCellOf(this); if (c != null) c.Selected = value; }
        }
        public bool CanEnterEditMode { get { return Activation == Activation.AllowEdit && !BandReadOnly; } }
        bool BandReadOnly { get { return Column.Band.Resolve(o => o.AllowUpdate, DefaultableBoolean.Default) == DefaultableBoolean.False; } }
        public bool Activated { get { return Row.Grid != null && Row.Grid.ActiveCell == this; } }
        public bool DataChanged { get { return IsInEditMode && ((UltraGrid)Row.Grid).InnerGrid.IsCurrentCellDirty; } }
        public string SelText { get { TextBox t = EditTextBox; return t == null ? string.Empty : t.SelectedText; } set { TextBox t = EditTextBox; if (t != null) t.SelectedText = value; } }
        public int SelStart { get { TextBox t = EditTextBox; return t == null ? 0 : t.SelectionStart; } set { TextBox t = EditTextBox; if (t != null) t.SelectionStart = value; } }
        public int SelLength { get { TextBox t = EditTextBox; return t == null ? 0 : t.SelectionLength; } set { TextBox t = EditTextBox; if (t != null) t.SelectionLength = value; } }
        TextBox EditTextBox { get { return IsInEditMode ? ((UltraGrid)Row.Grid).InnerGrid.EditingControl as TextBox : null; } }

        public void Activate() { if (Row.Grid != null) Row.Grid.ActiveCell = this; }
        public void Refresh() { Row.Invalidate(); }
        public void CancelUpdate() { if (IsInEditMode) ((UltraGrid)Row.Grid).InnerGrid.CancelEdit(); }
        /// <summary>
        /// The storeInUndo flag is ignored in this stub, and no undo history is kept.
        /// </summary>
        public void SetValue(object value, bool storeInUndo) { Value = value; }
        public UIElement GetUIElement() { return Row.Grid == null ? null : Row.Grid.ElementForCell(this); }
        /// <summary>
        /// In this stub ensureInView is ignored, so the cell is not scrolled into view.
        /// </summary>
        public UIElement GetUIElement(bool ensureInView) { return GetUIElement(); }
        public override string ToString() { return Text; }
    }

    public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth }

    public class RowsCollection : IEnumerable<UltraGridRow>, IEnumerable
    {
        readonly Func<List<UltraGridRow>> source;
        internal RowsCollection(UltraGridBand band, Func<List<UltraGridRow>> source) { Band = band; this.source = source; }
        public UltraGridBand Band { get; private set; }
        List<UltraGridRow> L { get { return source(); } }
        public int Count { get { return L.Count; } }
        public int VisibleRowCount { get { int n = 0; foreach (UltraGridRow r in L) if (!r.Hidden && !r.IsFilteredOut) n++; return n; } }
        public int FilteredInRowCount { get { int n = 0; foreach (UltraGridRow r in L) if (!r.IsFilteredOut) n++; return n; } }
        public UltraGridRow this[int index] { get { return L[index]; } }
        /// <summary>Band 0's template add-row where the band lets rows be added.</summary>
        public UltraGridRow TemplateAddRow
        {
            get
            {
                UltraGridBase g = Band == null || Band.Index != 0 || Band.Layout == null ? null : Band.Layout.Grid;
                AllowAddNew a = g == null ? AllowAddNew.Default : Band.Resolve(o => o.AllowAddNew, AllowAddNew.Default);
                return a == AllowAddNew.Default || a == AllowAddNew.No ? null : g.TemplateRow;
            }
        }
        /// <summary>
        /// In this stub this is always null; in Infragistics it gives the filter row when the band
        /// shows one.
        /// </summary>
        public UltraGridRow FilterRow { get { return null; } }
        public bool Contains(UltraGridRow row) { return L.Contains(row); }
        public int IndexOf(UltraGridRow row) { return L.IndexOf(row); }
        public UltraGridRow[] All { get { return L.ToArray(); } }
        public UltraGridRow GetRowWithListIndex(int listIndex) { foreach (UltraGridRow r in L) if (r.ListIndex == listIndex) return r; return null; }
        public void Refresh(RefreshRow action) { foreach (UltraGridRow r in L) r.Refresh(action); }
        /// <summary>
        /// In this stub recursive is ignored and only the rows in this collection are flagged.
        /// </summary>
        public void ExpandAll(bool recursive) { foreach (UltraGridRow r in L) r.Expanded = true; }
        public void CollapseAll(bool recursive) { foreach (UltraGridRow r in L) r.Expanded = false; }
        public IEnumerable<UltraGridRow> GetFilteredInNonGroupByRows() { foreach (UltraGridRow r in L) if (!r.IsFilteredOut) yield return r; }
        public UltraGridRow[] GetAllNonGroupByRows() { return L.ToArray(); }
        public RowEnumerator GetEnumerator() { return new RowEnumerator(L); }
        IEnumerator<UltraGridRow> IEnumerable<UltraGridRow>.GetEnumerator() { return L.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return L.GetEnumerator(); }
    }

    public class RowEnumerator : IEnumerator<UltraGridRow>
    {
        readonly List<UltraGridRow> rows;
        int i = -1;
        internal RowEnumerator(List<UltraGridRow> rows) { this.rows = rows; }
        public UltraGridRow Current { get { return rows[i]; } }
        object IEnumerator.Current { get { return rows[i]; } }
        public bool MoveNext() { return ++i < rows.Count; }
        public void Reset() { i = -1; }
        public void Dispose() { }
    }

    public class UltraGridChildBand
    {
        readonly UltraGridRow parent;
        List<UltraGridRow> rows;
        internal UltraGridChildBand(UltraGridRow parent, UltraGridBand band) { this.parent = parent; Band = band; }
        public UltraGridBand Band { get; private set; }
        public UltraGridRow ParentRow { get { return parent; } }
        public string Key { get { return Band.Key; } }
        public RowsCollection Rows { get { return new RowsCollection(Band, Load); } }
        List<UltraGridRow> Load()
        {
            IList list = UltraGridBase.ChildList(parent.ListObject, Band.Key);
            if (rows != null && list != null && rows.Count == list.Count) { bool same = true; for (int i = 0; i < list.Count && same; i++) same = rows[i].ListObject == list[i]; if (same) return rows; }
            rows = new List<UltraGridRow>();
            if (list != null) for (int i = 0; i < list.Count; i++) rows.Add(new UltraGridRow(parent.Grid, Band, list[i], i, null, parent));
            return rows;
        }
    }

    public class ChildBandsCollection : IEnumerable<UltraGridChildBand>, IEnumerable
    {
        readonly UltraGridRow row;
        List<UltraGridChildBand> list;
        internal ChildBandsCollection(UltraGridRow row) { this.row = row; }
        List<UltraGridChildBand> L
        {
            get
            {
                if (list == null)
                {
                    list = new List<UltraGridChildBand>();
                    UltraGridLayout layout = row.Band.Layout;
                    if (layout != null) foreach (UltraGridBand b in layout.Bands) if (b.ParentBand == row.Band) list.Add(new UltraGridChildBand(row, b));
                }
                return list;
            }
        }
        public int Count { get { return L.Count; } }
        public UltraGridChildBand this[int i] { get { return L[i]; } }
        public UltraGridChildBand this[string key] { get { foreach (UltraGridChildBand b in L) if (b.Key == key) return b; return null; } }
        public UltraGridChildBand this[UltraGridBand band] { get { foreach (UltraGridChildBand b in L) if (b.Band == band) return b; return null; } }
        public bool Exists(string key) { return this[key] != null; }
        public IEnumerator<UltraGridChildBand> GetEnumerator() { return L.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return L.GetEnumerator(); }
    }

    public class SelectedRowsCollection : IEnumerable<UltraGridRow>, IEnumerable
    {
        readonly UltraGridBase grid;
        internal SelectedRowsCollection(UltraGridBase grid) { this.grid = grid; }
        List<UltraGridRow> L { get { List<UltraGridRow> l = new List<UltraGridRow>(); foreach (UltraGridRow r in grid.Rows) if (r.Selected) l.Add(r); return l; } }
        public int Count { get { return L.Count; } }
        public UltraGridRow this[int i] { get { return L[i]; } }
        public void Add(UltraGridRow r) { r.Selected = true; }
        public void AddRange(UltraGridRow[] rows) { foreach (UltraGridRow r in rows) r.Selected = true; }
        public void Remove(UltraGridRow r) { r.Selected = false; }
        public void Clear() { foreach (UltraGridRow r in L) r.Selected = false; }
        public bool Contains(UltraGridRow r) { return r.Selected; }
        public UltraGridRow[] All { get { return L.ToArray(); } }
        public void CopyTo(UltraGridRow[] array, int index) { L.CopyTo(array, index); }
        /// <summary>
        /// In this stub this does nothing; in Infragistics it puts the selected rows into their
        /// display order.
        /// </summary>
        public void Sort() { }
        public IEnumerator<UltraGridRow> GetEnumerator() { return L.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return L.GetEnumerator(); }
    }

    public class SelectedCellsCollection : IEnumerable<UltraGridCell>, IEnumerable
    {
        readonly UltraGridBase grid;
        internal SelectedCellsCollection(UltraGridBase grid) { this.grid = grid; }
        List<UltraGridCell> L
        {
            get
            {
                List<UltraGridCell> l = new List<UltraGridCell>();
                UltraGrid g = grid as UltraGrid;
                if (g == null) return l;
                foreach (DataGridViewCell c in g.InnerGrid.SelectedCells) { UltraGridCell u = g.CellOf(c); if (u != null) l.Add(u); }
                return l;
            }
        }
        public int Count { get { return L.Count; } }
        public UltraGridCell this[int i] { get { return L[i]; } }
        public void Add(UltraGridCell c) { c.Selected = true; }
        public void Remove(UltraGridCell c) { c.Selected = false; }
        public void Clear() { foreach (UltraGridCell c in L) c.Selected = false; }
        public IEnumerator<UltraGridCell> GetEnumerator() { return L.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return L.GetEnumerator(); }
    }

    public class SelectedColsCollection : IEnumerable<ColumnHeader>, IEnumerable
    {
        readonly List<ColumnHeader> l = new List<ColumnHeader>();
        public int Count { get { return l.Count; } }
        public ColumnHeader this[int i] { get { return l[i]; } }
        public void Clear() { l.Clear(); }
        public void Add(ColumnHeader h) { l.Add(h); }
        public IEnumerator<ColumnHeader> GetEnumerator() { return l.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return l.GetEnumerator(); }
    }

    public class Selected
    {
        internal Selected(UltraGridBase grid) { Rows = new SelectedRowsCollection(grid); Cells = new SelectedCellsCollection(grid); Columns = new SelectedColsCollection(); }
        public Selected() { }
        public SelectedRowsCollection Rows { get; private set; }
        public SelectedCellsCollection Cells { get; private set; }
        public SelectedColsCollection Columns { get; private set; }
    }

    // ---- UI elements answered by hit tests ----
    public class UltraGridUIElement : UIElement
    {
        internal UltraGridUIElement(UltraGridBase grid, Rectangle rect) : base(null, grid, rect, grid.DisplayLayout) { Grid = grid; }
        public UltraGridBase Grid { get; private set; }
        public override UIElement ElementFromPoint(Point point) { return Grid.HitTestElement(this, point); }
    }
    public class RowUIElement : UIElement
    {
        internal RowUIElement(UIElement parent, Control c, Rectangle rect, UltraGridRow row) : base(parent, c, rect, row, row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }
    public class RowCellAreaUIElement : UIElement
    {
        internal RowCellAreaUIElement(UIElement parent, Control c, Rectangle rect, UltraGridRow row) : base(parent, c, rect, row, row) { }
    }
    public class RowSelectorUIElement : UIElement
    {
        internal RowSelectorUIElement(UIElement parent, Control c, Rectangle rect, UltraGridRow row) : base(parent, c, rect, row, row) { Row = row; }
        public UltraGridRow Row { get; private set; }
    }
    public class CellUIElement : UIElement
    {
        internal CellUIElement(UIElement parent, Control c, Rectangle rect, UltraGridCell cell) : base(parent, c, rect, cell.Row, cell.Row, cell, cell.Column) { Cell = cell; }
        public UltraGridCell Cell { get; private set; }
        public UltraGridColumn Column { get { return Cell.Column; } }
    }
    public class CellButtonUIElement : UIElement
    {
        internal CellButtonUIElement(UIElement parent, Control c, Rectangle rect, UltraGridCell cell) : base(parent, c, rect, cell, cell, cell.Row, cell.Column) { Cell = cell; }
        public UltraGridCell Cell { get; private set; }
    }
    public class HeaderUIElement : UIElement
    {
        internal HeaderUIElement(UIElement parent, Control c, Rectangle rect, UltraGridColumn column) : base(parent, c, rect, column.Header, null, column) { Header = column.Header; }
        public ColumnHeader Header { get; private set; }
    }
}
