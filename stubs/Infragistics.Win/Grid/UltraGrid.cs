// Stand-in for Infragistics.Win.UltraWinGrid.UltraGrid over a DataGridView: shows and edits its
// DataSource, lays the DisplayLayout settings onto the DataGridView's columns and rows, and raises
// the row/cell events the program handles. Written from its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Imitates the library's grid by hosting a DataGridView: binding builds the inner grid's
    /// columns from the first band, layout settings are copied onto its columns and rows, and the
    /// inner grid's mouse, key, edit and row events are turned into the grid's own row and cell
    /// events. Rows, cells and columns are matched to their DataGridView counterparts through
    /// column tags and a row dictionary. Many settings are simplified compared with the library:
    /// hierarchical bands, multi-column sorting and several events and actions are reduced or left
    /// out.
    /// </summary>
    [ToolboxItem(true)]
    public class UltraGrid : UltraGridBase
    {
        internal class GridView : DataGridView
        {
            internal UltraGrid Owner;
            public GridView() { DoubleBuffered = true; }
            protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
            {
                if (Owner.BeforeHeaderSort(e.ColumnIndex)) return;
                base.OnColumnHeaderMouseClick(e);
            }
            protected override void OnUserAddedRow(DataGridViewRowEventArgs e)
            {
                // Mono moves onto the new row when a bound list gains an item it doesn't show yet: no user adds a row then
                CurrencyManager cm = Owner.Currency;
                if (cm != null && NewRowIndex >= 0 && Rows.Count - 1 < cm.Count) return;
                base.OnUserAddedRow(e);
            }
            protected override bool ProcessDialogKey(Keys keyData)
            {
                if (Owner.ProcessKeyMapping(keyData)) return true;
                return base.ProcessDialogKey(keyData);
            }
        }

        readonly GridView dgv;
        readonly Label caption;
        readonly Dictionary<DataGridViewRow, UltraGridRow> rowMap = new Dictionary<DataGridViewRow, UltraGridRow>();
        List<UltraGridRow> rowList;
        bool bound, settingValue, applying;
        int hoverRow = -2, hoverCol = -2;
        Control hostedEditor;
        UltraGridCell hostedCell;

        public UltraGrid()
        {
            dgv = new GridView { Owner = this, Dock = DockStyle.Fill, AutoGenerateColumns = false, BorderStyle = BorderStyle.None, BackgroundColor = SystemColors.Window };
            dgv.RowHeadersWidth = 24;
            dgv.AllowUserToResizeRows = false;
            dgv.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            caption = new Label { Dock = DockStyle.Top, Height = 20, TextAlign = ContentAlignment.MiddleCenter, BackColor = SystemColors.ActiveCaption, ForeColor = SystemColors.ActiveCaptionText, Visible = false };
            Controls.Add(dgv);
            Controls.Add(caption);
            Size = new Size(300, 200);
            Hook();
        }

        internal DataGridView InnerGrid { get { return dgv; } }

        // ---- events the program handles ----
        public event CellEventHandler AfterCellUpdate;
        public event BeforeCellUpdateEventHandler BeforeCellUpdate;
        public event CellEventHandler CellChange;
        public event CellEventHandler ClickCellButton;
        public event CellEventHandler AfterCellActivate;
        public event CellEventHandler AfterCellListCloseUp;
        public event CellEventHandler CellListSelect;
        public event BeforeRowInsertEventHandler BeforeRowInsert;
        public event RowEventHandler AfterRowInsert;
        public event RowEventHandler BeforeRowActivate;
        public event EventHandler AfterRowActivate;
        public event RowEventHandler AfterRowUpdate;
        public event CancelableRowEventHandler BeforeRowUpdate;
        public event RowEventHandler AfterRowResize;
        public event CancelableAutoSizeEditEventHandler BeforeAutoSizeEdit;
        public event AfterColPosChangedEventHandler AfterColPosChanged;
        public event BeforeSortChangeEventHandler BeforeSortChange;
        public event AfterSelectChangeEventHandler AfterSelectChange;
        public event BeforeSelectChangeEventHandler BeforeSelectChange;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event DoubleClickCellEventHandler DoubleClickCell;
        public event CancelEventHandler BeforeEnterEditMode;
        public event EventHandler AfterEnterEditMode;
        public event EventHandler AfterExitEditMode;
        /// <summary>
        /// BeforeRowFilterDropDown, BeforeRowFilterChanged, AfterRowFilterChanged and
        /// SummaryValueChanged are declared but never raised in this stub. The library raises them
        /// from its filter drop-downs and its summary rows.
        /// </summary>
        public event BeforeRowFilterDropDownEventHandler BeforeRowFilterDropDown;
        public event BeforeRowFilterChangedEventHandler BeforeRowFilterChanged;
        public event AfterRowFilterChangedEventHandler AfterRowFilterChanged;
        public event SummaryValueChangedEventHandler SummaryValueChanged;
        /// <summary>
        /// This stub never raises Error, whereas the library raises it for data and update errors.
        /// Here, data errors of the inner grid only reach CellDataError.
        /// </summary>
        public event ErrorEventHandler Error;
        public event CellDataErrorEventHandler CellDataError;
        public event UIElementEventHandler MouseEnterElement;
        public event UIElementEventHandler MouseLeaveElement;
        /// <summary>
        /// This stub never raises InitializeTemplateAddRow. The library raises it when it
        /// initializes the template add-row.
        /// </summary>
        public event InitializeRowEventHandler InitializeTemplateAddRow;

        public override string Text { get { return base.Text; } set { base.Text = value; caption.Text = value; UpdateCaption(); } }
        void UpdateCaption() { caption.Visible = DisplayLayout.CaptionVisible == DefaultableBoolean.True || (DisplayLayout.CaptionVisible == DefaultableBoolean.Default && !string.IsNullOrEmpty(Text)); }

        public override bool AllowDrop { get { return base.AllowDrop; } set { base.AllowDrop = value; dgv.AllowDrop = value; } }
        public new BorderStyle BorderStyle { get { return dgv.BorderStyle; } set { dgv.BorderStyle = value; } }

        void Hook()
        {
            // input events of the inner grid are the grid's own
            dgv.MouseDown += (s, e) => OnMouseDown(Outer(e));
            dgv.MouseUp += (s, e) => OnMouseUp(Outer(e));
            dgv.MouseMove += (s, e) => OnMouseMove(Outer(e));
            dgv.MouseClick += (s, e) => OnMouseClick(Outer(e));
            dgv.MouseDoubleClick += (s, e) => OnMouseDoubleClick(Outer(e));
            dgv.Click += (s, e) => OnClick(e);
            dgv.DoubleClick += (s, e) => OnDoubleClick(e);
            dgv.MouseEnter += (s, e) => OnMouseEnter(e);
            dgv.MouseLeave += (s, e) => { RaiseLeaveElement(); OnMouseLeave(e); };
            dgv.MouseHover += (s, e) => OnMouseHover(e);
            dgv.KeyDown += (s, e) => OnKeyDown(e);
            dgv.KeyUp += (s, e) => OnKeyUp(e);
            dgv.KeyPress += (s, e) => OnKeyPress(e);
            dgv.DragEnter += (s, e) => OnDragEnter(e);
            dgv.DragOver += (s, e) => OnDragOver(e);
            dgv.DragDrop += (s, e) => OnDragDrop(e);
            dgv.DragLeave += (s, e) => OnDragLeave(e);
            dgv.GiveFeedback += (s, e) => OnGiveFeedback(e);
            dgv.QueryContinueDrag += (s, e) => OnQueryContinueDrag(e);
            ContextMenuStripChanged += (s, e) => dgv.ContextMenuStrip = ContextMenuStrip;

            // The inner grid's conversion and commit errors are swallowed here, and CellDataError
            // gets arguments that carry nothing about the error. In the library, these arguments
            // hold settings such as whether to restore the original value or stay in edit mode.
            dgv.DataError += (s, e) => { e.ThrowException = false; e.Cancel = false; if (CellDataError != null) CellDataError(this, new CellDataErrorEventArgs()); };
            dgv.DataBindingComplete += (s, e) => { if (e.ListChangedType == System.ComponentModel.ListChangedType.Reset && bound) { InvalidateRows(); ApplyLayout(); FireInitializeRows(); } };
            dgv.RowsAdded += (s, e) => { InvalidateRows(); if (bound && !applying) for (int i = e.RowIndex; i < e.RowIndex + e.RowCount && i < dgv.Rows.Count; i++) if (!dgv.Rows[i].IsNewRow) { UltraGridRow r = RowOf(dgv.Rows[i]); if (r != null && !r_initialized.Contains(r)) { r_initialized.Add(r); FireInitializeRow(r, false); } } };
            dgv.RowsRemoved += (s, e) => InvalidateRows();
            dgv.RowPrePaint += (s, e) => { if (e.RowIndex == dgv.NewRowIndex) SyncTemplateRow(); };
            dgv.Sorted += (s, e) => { InvalidateRows(); SyncSortIndicators(); };
            dgv.CellFormatting += OnCellFormatting;
            dgv.CellBeginEdit += OnCellBeginEdit;
            dgv.CellEndEdit += (s, e) => { if (AfterExitEditMode != null) AfterExitEditMode(this, EventArgs.Empty); };
            dgv.CellValidating += OnCellValidating;
            dgv.CellValueChanged += OnCellValueChanged;
            dgv.CurrentCellDirtyStateChanged += OnDirtyChanged;
            dgv.EditingControlShowing += OnEditingControlShowing;
            dgv.CellContentClick += OnCellContentClick;
            dgv.CellDoubleClick += (s, e) =>
            {
                if (e.RowIndex < 0) return;
                UltraGridRow r = RowOf(dgv.Rows[e.RowIndex]);
                if (r == null) return;
                if (DoubleClickRow != null) DoubleClickRow(this, new DoubleClickRowEventArgs(r));
                if (e.ColumnIndex >= 0 && DoubleClickCell != null) { UltraGridCell c = CellOf(dgv.Rows[e.RowIndex].Cells[e.ColumnIndex]); if (c != null) DoubleClickCell(this, new DoubleClickCellEventArgs(c)); }
            };
            dgv.RowEnter += (s, e) => { if (e.RowIndex >= 0 && e.RowIndex < dgv.Rows.Count && BeforeRowActivate != null) { UltraGridRow r = RowOf(dgv.Rows[e.RowIndex]); if (r != null) BeforeRowActivate(this, new RowEventArgs(r)); } };
            dgv.CurrentCellChanged += (s, e) =>
            {
                // The add row is no active row (ActiveRow is null on it): moving onto it activates none.
                int row = dgv.CurrentRow == null || dgv.CurrentRow.IsNewRow ? -1 : dgv.CurrentRow.Index;
                if (row != lastActiveRow) { lastActiveRow = row; if (row >= 0 && AfterRowActivate != null) AfterRowActivate(this, EventArgs.Empty); }
                UltraGridCell c = dgv.CurrentCell == null ? null : CellOf(dgv.CurrentCell);
                if (c != null && AfterCellActivate != null) AfterCellActivate(this, new CellEventArgs(c));
            };
            // This always reports the row type, even when cells are selected. The library passes
            // the type of item whose selection changed.
            dgv.SelectionChanged += (s, e) => { if (AfterSelectChange != null && EventManager.IsEnabled(GridEventIds.AfterSelectChange)) AfterSelectChange(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow))); };
            dgv.RowHeightChanged += (s, e) => { if (AfterRowResize != null) { UltraGridRow r = RowOf(e.Row); if (r != null) AfterRowResize(this, new RowEventArgs(r)); } };
            dgv.ColumnDisplayIndexChanged += (s, e) => { if (!applying && AfterColPosChanged != null) { UltraGridColumn c = ColumnOf(e.Column); if (c != null) AfterColPosChanged(this, new AfterColPosChangedEventArgs(PosChanged.Moved, new[] { c.Header })); } };
            dgv.ColumnWidthChanged += (s, e) => { if (!applying && AfterColPosChanged != null) { UltraGridColumn c = ColumnOf(e.Column); if (c != null) AfterColPosChanged(this, new AfterColPosChangedEventArgs(PosChanged.Sized, new[] { c.Header })); } };
            dgv.UserDeletingRow += OnUserDeletingRow;
            dgv.UserDeletedRow += (s, e) => { InvalidateRows(); };
            dgv.UserAddedRow += (s, e) => { InvalidateRows(); };
            dgv.RowValidated += (s, e) => { if (e.RowIndex >= 0 && e.RowIndex < dgv.Rows.Count && AfterRowUpdate != null && rowDirty) { rowDirty = false; UltraGridRow r = RowOf(dgv.Rows[e.RowIndex]); if (r != null) AfterRowUpdate(this, new RowEventArgs(r)); } };
            dgv.CellMouseEnter += OnCellMouseEnter;
            dgv.Scroll += (s, e) => EndHostedEdit(true);
        }
        int lastActiveRow = -1;
        bool rowDirty;
        readonly HashSet<UltraGridRow> r_initialized = new HashSet<UltraGridRow>();

        MouseEventArgs Outer(MouseEventArgs e) { return new MouseEventArgs(e.Button, e.Clicks, e.X + dgv.Left, e.Y + dgv.Top, e.Delta); }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); dgv.Focus(); }

        // ---- binding ----
        protected override void OnDataBound()
        {
            EndHostedEdit(false);
            applying = true;
            try
            {
                bound = false;
                rowMap.Clear(); r_initialized.Clear(); InvalidateRows();
                dgv.DataSource = null;
                if (listenedList != null) { listenedList.ListChanged -= OnListChanged; listenedList = null; }
                dgv.Columns.Clear();
                if (DataSource == null || DisplayLayout.Bands.Count == 0) return;
                foreach (UltraGridColumn c in DisplayLayout.Bands[0].Columns) { c.GridColumn = null; AddGridColumn(c); }
                dgv.DataMember = BoundMember;
                dgv.DataSource = DataSource;
                listenedList = BoundList as IBindingList;
                if (listenedList != null) listenedList.ListChanged += OnListChanged;
                bound = true;
            }
            finally { applying = false; }
            InvalidateRows();
        }

        IBindingList listenedList;
        /// <summary>An item added to the bound list initializes its row (Mono's DataGridView raises no RowsAdded for it).</summary>
        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType != ListChangedType.ItemAdded || !bound || applying || e.NewIndex < 0 || e.NewIndex >= dgv.Rows.Count || dgv.Rows[e.NewIndex].IsNewRow) return;
            InvalidateRows();
            UltraGridRow r = RowOf(dgv.Rows[e.NewIndex]);
            if (r != null) { r_initialized.Add(r); FireInitializeRow(r, false); }
        }

        void AddGridColumn(UltraGridColumn c)
        {
            // Chaptered columns get no DataGridView column, and only band 0 is ever bound, so
            // child rows never appear. The library shows them as nested bands under their parent
            // rows.
            if (c.IsChaptered) return;
            DataGridViewColumn gc = MakeColumn(c);
            c.GridColumn = gc;
            dgv.Columns.Add(gc);
        }

        enum Kind { Text, Check, Combo, Button, Image }

        static Kind KindOf(UltraGridColumn c) { return KindOf(c, c.Style); }
        static Kind KindOf(UltraGridColumn c, ColumnStyle style)
        {
            Type t = System.Nullable.GetUnderlyingType(c.DataType ?? typeof(string)) ?? c.DataType ?? typeof(string);
            if (style == ColumnStyle.Button || style == ColumnStyle.EditButton) return Kind.Button;
            if (style == ColumnStyle.CheckBox || style == ColumnStyle.TriStateCheck || c.Editor is CheckEditor) return Kind.Check;
            if (c.ValueList != null && style != ColumnStyle.Edit) return Kind.Combo;
            if (t == typeof(bool) && style == ColumnStyle.Default && c.Editor == null) return Kind.Check;
            if (typeof(Image).IsAssignableFrom(t)) return Kind.Image;
            return Kind.Text;
        }

        static Kind KindOf(DataGridViewCell gc)
        {
            if (gc is DataGridViewCheckBoxCell) return Kind.Check;
            if (gc is DataGridViewComboBoxCell) return Kind.Combo;
            if (gc is DataGridViewButtonCell) return Kind.Button;
            if (gc is DataGridViewImageCell) return Kind.Image;
            return Kind.Text;
        }

        static Kind KindOf(DataGridViewColumn gc)
        {
            if (gc is DataGridViewCheckBoxColumn) return Kind.Check;
            if (gc is DataGridViewComboBoxColumn) return Kind.Combo;
            if (gc is DataGridViewButtonColumn) return Kind.Button;
            if (gc is DataGridViewImageColumn) return Kind.Image;
            return Kind.Text;
        }

        DataGridViewColumn MakeColumn(UltraGridColumn c)
        {
            DataGridViewColumn gc;
            switch (KindOf(c))
            {
                case Kind.Check: gc = new DataGridViewCheckBoxColumn { ThreeState = c.Style == ColumnStyle.TriStateCheck }; break;
                case Kind.Combo: { var cc = new DataGridViewComboBoxColumn { DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing, FlatStyle = FlatStyle.Flat }; FillCombo(cc, c.ValueList); gc = cc; break; }
                case Kind.Button: gc = new DataGridViewButtonColumn { UseColumnTextForButtonValue = false, FlatStyle = FlatStyle.Standard }; break;
                case Kind.Image: gc = new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom }; break;
                default: gc = new DataGridViewTextBoxColumn(); break;
            }
            gc.Name = c.Key;
            if (c.IsBound) gc.DataPropertyName = c.Key;
            gc.Tag = c;
            if (c.DataType != null && !(gc is DataGridViewComboBoxColumn) && !(gc is DataGridViewButtonColumn)) gc.ValueType = c.DataType;
            ApplyColumn(c, gc);
            return gc;
        }

        static void FillCombo(DataGridViewComboBoxColumn cc, object valueList)
        {
            ValueList vl = valueList as ValueList;
            if (vl != null) { cc.DataSource = vl.BindableList; cc.ValueMember = "DataValue"; cc.DisplayMember = "DisplayText"; return; }
        }

        static void FillCombo(DataGridViewComboBoxCell cc, object valueList)
        {
            ValueList vl = valueList as ValueList;
            if (vl != null) { cc.DataSource = vl.BindableList; cc.ValueMember = "DataValue"; cc.DisplayMember = "DisplayText"; return; }
        }

        void ApplyColumn(UltraGridColumn c, DataGridViewColumn gc)
        {
            gc.HeaderText = c.Header.Caption;
            gc.Visible = !c.Hidden;
            gc.ToolTipText = c.Header.ToolTipText ?? string.Empty;
            if (!string.IsNullOrEmpty(c.Format)) gc.DefaultCellStyle.Format = c.Format;
            if (c.FormatInfo != null) gc.DefaultCellStyle.FormatProvider = c.FormatInfo;
            Appearance ca = c.CellAppearanceOrNull;
            if (ca != null)
            {
                if (ca.TextHAlign != HAlign.Default) gc.DefaultCellStyle.Alignment = ca.TextHAlign == HAlign.Right ? DataGridViewContentAlignment.MiddleRight : ca.TextHAlign == HAlign.Center ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.MiddleLeft;
            }
            if (c.CellMultiLine == DefaultableBoolean.True) gc.DefaultCellStyle.WrapMode = DataGridViewTriState.True;
            gc.ReadOnly = c.CellActivation != Activation.AllowEdit || BandReadOnly(c.Band);
            if (gc is DataGridViewTextBoxColumn && c.MaxLength > 0) ((DataGridViewTextBoxColumn)gc).MaxInputLength = c.MaxLength;
            HeaderClickAction hca = c.Band.Resolve(o => o.HeaderClickAction, HeaderClickAction.Default);
            gc.SortMode = hca == HeaderClickAction.SortSingle || hca == HeaderClickAction.SortMulti || hca == HeaderClickAction.Default ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.Programmatic;
            if (c.SortIndicator == SortIndicator.Disabled) gc.SortMode = DataGridViewColumnSortMode.NotSortable;
        }

        static bool BandReadOnly(UltraGridBand b) { return b.Resolve(o => o.AllowUpdate, DefaultableBoolean.Default) == DefaultableBoolean.False; }

        internal override void ColumnChanged(UltraGridColumn c)
        {
            if (!bound || c.Band.Index != 0) return;
            DataGridViewColumn gc = c.GridColumn;
            if (gc == null || gc.DataGridView != dgv) return;
            if (KindOf(c) != KindOf(gc) || (gc is DataGridViewComboBoxColumn && c.ValueList != null))
            {
                // the kind of editing changed: the column is replaced at its place
                bool was = applying; applying = true;
                try
                {
                    int idx = gc.Index, di = gc.DisplayIndex, w = gc.Width;
                    dgv.Columns.Remove(gc);
                    DataGridViewColumn n = MakeColumn(c);
                    n.Width = w;
                    c.GridColumn = n;
                    dgv.Columns.Insert(Math.Min(idx, dgv.Columns.Count), n);
                    n.DisplayIndex = Math.Min(di, dgv.Columns.Count - 1);
                }
                finally { applying = was; }
                return;
            }
            bool w2 = applying; applying = true;
            try
            {
                ApplyColumn(c, gc);
                if (c.Header.VisiblePositionSet) SetDisplayIndex(gc, c.Header.VisiblePosition);
            }
            finally { applying = w2; }
        }

        static void SetDisplayIndex(DataGridViewColumn gc, int pos)
        {
            if (gc.DataGridView == null) return;
            int max = gc.DataGridView.Columns.Count - 1;
            gc.DisplayIndex = Math.Max(0, Math.Min(pos, max));
        }

        internal override void ColumnAdded(UltraGridColumn c) { if (bound && c.Band.Index == 0 && c.GridColumn == null) { applying = true; try { AddGridColumn(c); } finally { applying = false; } } }
        internal override void ColumnRemoved(UltraGridColumn c) { if (c.GridColumn != null && c.GridColumn.DataGridView == dgv) dgv.Columns.Remove(c.GridColumn); c.GridColumn = null; }

        internal override void LayoutChanged() { if (bound) ApplyLayout(); UpdateCaption(); }

        protected internal override void ApplyLayout()
        {
            if (!bound || DisplayLayout.Bands.Count == 0) { UpdateCaption(); return; }
            applying = true;
            try
            {
                UltraGridBand b = DisplayLayout.Bands[0];
                DefaultableBoolean allowDelete = b.Resolve(o => o.AllowDelete, DefaultableBoolean.Default);
                AllowAddNew addNew = b.Resolve(o => o.AllowAddNew, AllowAddNew.Default);
                SelectType selRow = b.Resolve(o => o.SelectTypeRow, SelectType.Default);
                CellClickAction click = b.Resolve(o => o.CellClickAction, CellClickAction.Default);
                DefaultableBoolean selectors = b.Resolve(o => o.RowSelectors, DefaultableBoolean.Default);
                IBindingList bl = BoundList as IBindingList;
                dgv.ReadOnly = BandReadOnly(b);
                dgv.AllowUserToAddRows = addNew != AllowAddNew.Default && addNew != AllowAddNew.No && (bl == null || bl.AllowNew) && !TemplateRow.Hidden;
                dgv.AllowUserToDeleteRows = allowDelete != DefaultableBoolean.False;
                dgv.MultiSelect = selRow != SelectType.Single && selRow != SelectType.SingleAutoDrag && selRow != SelectType.None;
                dgv.SelectionMode = click == CellClickAction.RowSelect || click == CellClickAction.Default && dgv.ReadOnly ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
                dgv.RowHeadersVisible = selectors != DefaultableBoolean.False;
                dgv.ColumnHeadersVisible = b.ColHeadersVisible;
                dgv.EditMode = click == CellClickAction.Edit || click == CellClickAction.EditAndSelectText ? DataGridViewEditMode.EditOnEnter : DataGridViewEditMode.EditOnKeystrokeOrF2;
                dgv.AllowUserToOrderColumns = DisplayLayout.Override.AllowColMoving != AllowColMoving.NotAllowed;
                if (!DisplayLayout.Appearance.BackColor.IsEmpty) dgv.BackgroundColor = DisplayLayout.Appearance.BackColor;
                Appearance ha = DisplayLayout.Override.HeaderAppearance;
                if (ha.FontData.Bold == DefaultableBoolean.True) dgv.ColumnHeadersDefaultCellStyle.Font = new Font(Font, FontStyle.Bold);
                int rh = b.Resolve(o => o.DefaultRowHeight, 0);
                if (rh > 0) dgv.RowTemplate.Height = rh;

                foreach (UltraGridColumn c in b.Columns)
                {
                    if (c.GridColumn == null || c.GridColumn.DataGridView != dgv) { if (!c.IsChaptered && c.GridColumn == null) AddGridColumn(c); else continue; }
                    if (KindOf(c) != KindOf(c.GridColumn)) { applying = false; ColumnChanged(c); applying = true; }
                    else ApplyColumn(c, c.GridColumn);
                }
                List<UltraGridColumn> ordered = new List<UltraGridColumn>();
                foreach (UltraGridColumn c in b.Columns) if (c.GridColumn != null && c.GridColumn.DataGridView == dgv) ordered.Add(c);
                ordered.Sort((x, y) => x.Header.VisiblePosition != y.Header.VisiblePosition ? x.Header.VisiblePosition.CompareTo(y.Header.VisiblePosition) : x.Index.CompareTo(y.Index));
                for (int i = 0; i < ordered.Count; i++) ordered[i].GridColumn.DisplayIndex = i;

                DataGridViewColumn lastVisible = null;
                foreach (DataGridViewColumn gc in dgv.Columns) { gc.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet; if (gc.Visible && (lastVisible == null || gc.DisplayIndex > lastVisible.DisplayIndex)) lastVisible = gc; }
                switch (DisplayLayout.AutoFitStyle)
                {
                    case AutoFitStyle.ResizeAllColumns: dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill; break;
                    case AutoFitStyle.ExtendLastColumn: dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None; if (lastVisible != null) lastVisible.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill; break;
                    default: dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None; break;
                }
            }
            finally { applying = false; }
            UpdateCaption();
            ApplyFilters();
            SyncTemplateRow();
        }

        /// <summary>Lays the template add-row's own cell styles onto the DataGridView's new row.</summary>
        void SyncTemplateRow()
        {
            UltraGridRow t = TemplateRow;
            if (t == null || dgv.NewRowIndex < 0) return;
            foreach (UltraGridColumn c in t.Band.Columns) if (t.Cells[c].Style != ColumnStyle.Default) CellSettingsChanged(t.Cells[c]);
        }

        // ---- rows ----
        void InvalidateRows() { rowList = null; }

        internal UltraGridRow RowOf(DataGridViewRow gr)
        {
            if (gr == null || DisplayLayout.Bands.Count == 0) return null;
            if (gr.Index < 0 && gr.DataGridView == dgv) gr = dgv.Rows[gr.Index >= 0 ? gr.Index : 0];
            if (gr.IsNewRow) { TemplateRow.GridRow = gr; return TemplateRow; }
            UltraGridRow r;
            if (!rowMap.TryGetValue(gr, out r))
            {
                r = new UltraGridRow(this, DisplayLayout.Bands[0], gr.DataBoundItem, gr.Index, gr, null);
                rowMap[gr] = r;
            }
            else if (!gr.IsNewRow && r.ListObject != gr.DataBoundItem) r.ListObject = gr.DataBoundItem;
            r.ListIndex = gr.Index;
            return r;
        }

        internal UltraGridCell CellOf(DataGridViewCell gc)
        {
            if (gc == null || gc.RowIndex < 0) return null;
            UltraGridColumn c = ColumnOf(gc.OwningColumn);
            UltraGridRow r = RowOf(dgv.Rows[gc.RowIndex]);
            return c == null || r == null ? null : r.Cells[c];
        }

        static UltraGridColumn ColumnOf(DataGridViewColumn gc) { return gc == null ? null : gc.Tag as UltraGridColumn; }

        List<UltraGridRow> GridRows()
        {
            if (rowList != null && rowList.Count == dgv.Rows.Count - (dgv.NewRowIndex >= 0 ? 1 : 0)) return rowList;
            List<UltraGridRow> l = new List<UltraGridRow>();
            if (bound)
                for (int i = 0; i < dgv.Rows.Count; i++)
                {
                    DataGridViewRow gr = dgv.Rows[i];
                    if (gr.IsNewRow) continue;
                    l.Add(RowOf(gr));
                }
            rowList = l;
            return l;
        }

        public override RowsCollection Rows { get { return new RowsCollection(DisplayLayout.Bands.Count > 0 ? DisplayLayout.Bands[0] : null, GridRows); } }

        protected override void FireInitializeRows()
        {
            foreach (UltraGridRow r in GridRows().ToArray()) { r_initialized.Add(r); FireInitializeRow(r, false); }
        }

        public override UltraGridRow ActiveRow
        {
            get { DataGridViewRow gr = dgv.CurrentRow; return gr == null || gr.Index < 0 || gr.IsNewRow ? null : RowOf(gr); }
            set
            {
                if (value == null) { try { dgv.CurrentCell = null; } catch (InvalidOperationException) { } return; }
                DataGridViewRow gr = value.GridRow;
                if (gr == null || gr.Index < 0 || gr.DataGridView != dgv) return;
                DataGridViewCell first = null;
                foreach (DataGridViewColumn gc in dgv.Columns) if (gc.Visible && (first == null || gc.DisplayIndex < first.OwningColumn.DisplayIndex)) first = gr.Cells[gc.Index];
                if (first != null && gr.Visible) try { dgv.CurrentCell = first; } catch (InvalidOperationException) { }
            }
        }

        public override UltraGridCell ActiveCell
        {
            get { return dgv.CurrentCell == null ? null : CellOf(dgv.CurrentCell); }
            set
            {
                if (value == null) { try { dgv.CurrentCell = null; } catch (InvalidOperationException) { } return; }
                DataGridViewCell gc = GridCellOf(value);
                if (gc != null && gc.Visible) try { dgv.CurrentCell = gc; } catch (InvalidOperationException) { }
            }
        }

        internal override DataGridViewCell GridCellOf(UltraGridCell cell)
        {
            DataGridViewRow gr = cell.Row.IsTemplate ? (cell.Row.GridRow = dgv.NewRowIndex < 0 ? null : dgv.Rows[dgv.NewRowIndex]) : cell.Row.GridRow;
            DataGridViewColumn gc = cell.Column.GridColumn;
            if (gr == null || gc == null || gr.DataGridView != dgv || gc.DataGridView != dgv || gr.Index < 0) return null;
            return dgv.Rows[gr.Index].Cells[gc.Index];
        }

        public override object GetCellValue(UltraGridCell cell)
        {
            if (cell.Row.IsTemplate) return base.GetCellValue(cell);
            DataGridViewCell gc = GridCellOf(cell);
            if (gc != null && !cell.Column.IsBound) return gc.Value;
            if (cell.Column.IsBound && cell.Row.ListObject == null && gc != null) return gc.Value;
            return base.GetCellValue(cell);
        }

        public override void SetCellValue(UltraGridCell cell, object value)
        {
            if (cell.Row.IsTemplate) { base.SetCellValue(cell, value); if (GridCellOf(cell) != null) cell.Row.Invalidate(); return; }
            DataGridViewCell gc = GridCellOf(cell);
            settingValue = true;
            try
            {
                if (cell.Column.IsBound && cell.Row.ListObject != null)
                {
                    if (gc != null && gc.IsInEditMode) dgv.CancelEdit();
                    base.SetCellValue(cell, value);
                    if (gc != null) dgv.UpdateCellValue(gc.ColumnIndex, gc.RowIndex);
                }
                else if (gc != null) gc.Value = value;
                else base.SetCellValue(cell, value);
            }
            finally { settingValue = false; }
        }

        internal override void CommitRow(UltraGridRow row)
        {
            try { dgv.EndEdit(); } catch (Exception) { }
            base.CommitRow(row);
        }

        public override void UpdateData()
        {
            EndHostedEdit(true);
            try { dgv.EndEdit(); } catch (Exception) { }
            base.CommitRow(null);
        }

        internal override void SetRowVisible(UltraGridRow row, bool visible) { if (row.IsTemplate) LayoutChanged(); else ApplyFilters(); }

        internal override void ApplyFilters()
        {
            if (!bound || DisplayLayout.Bands.Count == 0) return;
            UltraGridBand b = DisplayLayout.Bands[0];
            List<ColumnFilter> active = new List<ColumnFilter>(b.ColumnFilters.Active);
            CurrencyManager cm = Currency;
            foreach (UltraGridRow r in GridRows())
            {
                bool show = !r.Hidden;
                if (show) foreach (ColumnFilter f in active) if (!f.Passes(r)) { show = false; break; }
                DataGridViewRow gr = r.GridRow;
                if (gr.Visible == show) continue;
                try { gr.Visible = show; }
                catch (InvalidOperationException)
                {
                    // the current row of the currency manager can't be hidden: move off it first
                    if (cm != null) cm.SuspendBinding();
                    try { gr.Visible = show; } catch (InvalidOperationException) { }
                    if (cm != null) cm.ResumeBinding();
                }
            }
        }

        internal override void ApplySort(UltraGridBand band)
        {
            if (!bound || band.Index != 0 || band.SortedColumns.Count == 0) return;
            // Only the last column in SortedColumns is applied, so a multi-column sort collapses
            // to its last key. The library sorts by every column in SortedColumns in turn.
            UltraGridColumn c = band.SortedColumns[band.SortedColumns.Count - 1];
            if (c.GridColumn == null || c.GridColumn.DataGridView != dgv) return;
            try { dgv.Sort(c.GridColumn, c.SortIndicator == SortIndicator.Descending ? ListSortDirection.Descending : ListSortDirection.Ascending); }
            catch (Exception) { SortList(c); }
        }

        /// <summary>Sorts a list the DataGridView can't sort itself (a list without IBindingList sorting).</summary>
        void SortList(UltraGridColumn c)
        {
            IList l = BoundList;
            if (l == null || l.IsReadOnly || c.Property == null) return;
            List<object> items = new List<object>(); foreach (object o in l) items.Add(o);
            int sign = c.SortIndicator == SortIndicator.Descending ? -1 : 1;
            Comparison<object> cmp = (x, y) => sign * Comparer.Default.Compare(c.Property.GetValue(x), c.Property.GetValue(y));
            items.Sort(cmp);
            try
            {
                IBindingList bl = l as IBindingList;
                bool raise = false;
                System.Reflection.PropertyInfo rlc = l.GetType().GetProperty("RaiseListChangedEvents");
                if (rlc != null) { raise = (bool)rlc.GetValue(l, null); rlc.SetValue(l, false, null); }
                for (int i = 0; i < items.Count; i++) l[i] = items[i];
                if (rlc != null) rlc.SetValue(l, raise, null);
                CurrencyManager cm = Currency; if (cm != null) cm.Refresh(); else dgv.Refresh();
            }
            catch (Exception) { }
            SyncSortGlyph();
        }

        bool BeforeHeaderSort(int columnIndex)
        {
            if (columnIndex < 0) return false;
            UltraGridColumn c = ColumnOf(dgv.Columns[columnIndex]);
            if (c == null) return false;
            HeaderClickAction hca = c.Band.Resolve(o => o.HeaderClickAction, HeaderClickAction.Default);
            if (hca == HeaderClickAction.Select) return true;
            if (BeforeSortChange != null && EventManager.IsEnabled(GridEventIds.HeaderClickAction))
            {
                BeforeSortChangeEventArgs e = new BeforeSortChangeEventArgs(c.Band, c.Band.SortedColumns);
                BeforeSortChange(this, e);
                if (e.Cancel) return true;
            }
            if (hca == HeaderClickAction.ExternalSortSingle || hca == HeaderClickAction.ExternalSortMulti) return true;
            if (!(BoundList is IBindingList) || !((IBindingList)BoundList).SupportsSorting)
            {
                SortIndicator next = c.SortIndicator == SortIndicator.Ascending ? SortIndicator.Descending : SortIndicator.Ascending;
                c.Band.SortedColumns.SetOnly(c);
                c.SetSortIndicatorQuiet(next);
                SortList(c);
                return true;
            }
            return false;
        }

        void SyncSortIndicators()
        {
            UltraGridColumn c = ColumnOf(dgv.SortedColumn);
            if (c == null) return;
            c.Band.SortedColumns.SetOnly(c);
            c.SetSortIndicatorQuiet(dgv.SortOrder == SortOrder.Descending ? SortIndicator.Descending : SortIndicator.Ascending);
        }

        void SyncSortGlyph()
        {
            foreach (DataGridViewColumn gc in dgv.Columns)
            {
                UltraGridColumn c = ColumnOf(gc);
                gc.HeaderCell.SortGlyphDirection = c == null ? SortOrder.None : c.SortIndicator == SortIndicator.Ascending ? SortOrder.Ascending : c.SortIndicator == SortIndicator.Descending ? SortOrder.Descending : SortOrder.None;
            }
        }

        internal override void AutoResizeAll() { dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells); }

        internal override void CellSettingsChanged(UltraGridCell cell)
        {
            DataGridViewCell gc = GridCellOf(cell);
            if (gc == null) return;
            object vl = cell.ValueList;
            EmbeddableEditorBase ed = cell.Editor;
            DataGridViewRow gr = gc.OwningRow;
            int ci = gc.ColumnIndex;
            // a cell may edit differently from its column: its DataGridView cell is replaced by one of the right kind
            Kind kind = KindOf(cell.Column, cell.Style);
            if (cell.Style != ColumnStyle.Default && ed == null && vl == null && kind != KindOf(gc))
            {
                object v = gc.Value;
                ReplaceCell(gr, ci, kind == Kind.Button ? new DataGridViewButtonCell() : kind == Kind.Check ? new DataGridViewCheckBoxCell() : (DataGridViewCell)new DataGridViewTextBoxCell());
                if (!cell.Column.IsBound) gr.Cells[ci].Value = v;
            }
            if (ed is CheckEditor && !(gc is DataGridViewCheckBoxCell))
            {
                object v = gc.Value;
                ReplaceCell(gr, ci, new DataGridViewCheckBoxCell { ValueType = typeof(bool) });
                if (!cell.Column.IsBound) gr.Cells[ci].Value = v;
            }
            else if (vl != null && !(gc is DataGridViewComboBoxCell))
            {
                DataGridViewComboBoxCell cc = new DataGridViewComboBoxCell { DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing, FlatStyle = FlatStyle.Flat };
                FillCombo(cc, vl);
                object v = gc.Value;
                ReplaceCell(gr, ci, cc);
                if (!cell.Column.IsBound) cc.Value = v;
            }
            else if (vl != null && gc is DataGridViewComboBoxCell) FillCombo((DataGridViewComboBoxCell)gc, vl);
            else if (ed != null && !(ed is CheckEditor) && gc is DataGridViewCheckBoxCell)
            {
                object v = gc.Value;
                ReplaceCell(gr, ci, new DataGridViewTextBoxCell());
                if (!cell.Column.IsBound) gr.Cells[ci].Value = v;
            }
            gr.Cells[ci].ReadOnly = cell.Activation != Activation.AllowEdit;
            if (ed != null && ed.DataType != null && !cell.Column.IsBound) gr.Cells[ci].ValueType = ed.DataType;
        }

        /// <summary>Puts a cell in place of a row's cell (Mono's indexer inserts it before the old one, which then goes).</summary>
        static void ReplaceCell(DataGridViewRow gr, int ci, DataGridViewCell cell)
        {
            gr.Cells[ci] = cell;
            if (gr.DataGridView != null && gr.Cells.Count > gr.DataGridView.Columns.Count) ((IList)gr.Cells).RemoveAt(ci + 1);
        }

        // ---- painting: appearances ----
        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || DisplayLayout.Bands.Count == 0) return;
            DataGridViewRow gr = dgv.Rows[e.RowIndex];
            UltraGridColumn col = ColumnOf(dgv.Columns[e.ColumnIndex]);
            UltraGridBand b = DisplayLayout.Bands[0];
            UltraGridOverride lo = DisplayLayout.Override, bo = b.OverrideOrNull;
            if (gr.IsNewRow)
            {
                Apply(e.CellStyle, lo.TemplateAddRowAppearance);
                if (bo != null) Apply(e.CellStyle, bo.TemplateAddRowAppearance);
                // the template add-row's own appearance and the values it holds
                UltraGridRow t = TemplateRow;
                Apply(e.CellStyle, t.AppearanceOrNull);
                if (col == null) return;
                Apply(e.CellStyle, t.Cells[col].AppearanceOrNull);
                object v;
                if (t.UnboundValues.TryGetValue(col, out v) && v != null && v != DBNull.Value && (e.DesiredType == typeof(string) || e.DesiredType != null && e.DesiredType.IsInstanceOfType(v)))
                { e.Value = e.DesiredType == typeof(string) ? Convert.ToString(v) : v; e.FormattingApplied = true; }
                return;
            }
            UltraGridRow row = RowOf(gr);
            Apply(e.CellStyle, lo.RowAppearanceOrNull);
            if (bo != null) Apply(e.CellStyle, bo.RowAppearanceOrNull);
            if (e.RowIndex % 2 == 1) { Apply(e.CellStyle, lo.RowAlternateAppearanceOrNull); if (bo != null) Apply(e.CellStyle, bo.RowAlternateAppearanceOrNull); }
            Apply(e.CellStyle, lo.CellAppearanceOrNull);
            if (bo != null) Apply(e.CellStyle, bo.CellAppearanceOrNull);
            if (row != null) { Apply(e.CellStyle, row.AppearanceOrNull); Apply(e.CellStyle, row.CellAppearanceOrNull); }
            if (col == null) return;
            Apply(e.CellStyle, col.CellAppearanceOrNull);
            UltraGridCell cell = row == null ? null : row.Cells[col];
            if (cell != null)
            {
                Apply(e.CellStyle, cell.AppearanceOrNull);
                if (cell.Activation == Activation.Disabled) e.CellStyle.ForeColor = SystemColors.GrayText;
                if (!string.IsNullOrEmpty(cell.ToolTipText)) dgv.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = cell.ToolTipText;
                object vl = cell.ValueListResolved;
                if (vl != null && !(dgv.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn) && !(dgv.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewCheckBoxCell))
                {
                    string t = ValueListText(vl, e.Value);
                    e.Value = t ?? (e.Value == null || e.Value == DBNull.Value ? string.Empty : e.Value.ToString());
                    e.FormattingApplied = true;
                    return;
                }
            }
            if (e.Value is byte[]) { e.Value = string.Empty; e.FormattingApplied = true; }
            else if (dgv.Columns[e.ColumnIndex] is DataGridViewImageColumn && e.Value != null && !(e.Value is Image)) { e.Value = null; }
            else if (dgv.Columns[e.ColumnIndex] is DataGridViewButtonColumn && col.CellButtonAppearance.Image is Image && (e.Value == null || e.Value == DBNull.Value || e.Value.ToString().Length == 0)) { }
        }

        static void Apply(DataGridViewCellStyle s, AppearanceBase a)
        {
            if (a == null) return;
            if (!a.BackColor.IsEmpty) s.BackColor = a.BackColor;
            if (!a.ForeColor.IsEmpty) s.ForeColor = a.ForeColor;
            if (a.TextHAlign != HAlign.Default) s.Alignment = a.TextHAlign == HAlign.Right ? DataGridViewContentAlignment.MiddleRight : a.TextHAlign == HAlign.Center ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.MiddleLeft;
            if (a.FontData.Bold != DefaultableBoolean.Default || a.FontData.Italic != DefaultableBoolean.Default || a.FontData.Underline != DefaultableBoolean.Default)
                s.Font = a.FontData.Apply(s.Font ?? SystemFonts.DefaultFont);
        }

        // ---- editing ----
        void OnCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            DataGridViewRow gr = dgv.Rows[e.RowIndex];
            if (gr.IsNewRow && BeforeRowInsert != null)
            {
                BeforeRowInsertEventArgs a = new BeforeRowInsertEventArgs(DisplayLayout.Bands[0], null);
                BeforeRowInsert(this, a);
                if (a.Cancel) { e.Cancel = true; return; }
            }
            UltraGridCell cell = CellOf(gr.Cells[e.ColumnIndex]);
            if (cell == null) return;
            if (cell.Activation != Activation.AllowEdit) { e.Cancel = true; return; }
            if (BeforeEnterEditMode != null) { CancelEventArgs c = new CancelEventArgs(); BeforeEnterEditMode(this, c); if (c.Cancel) { e.Cancel = true; return; } }
            Control host = HostControlFor(cell);
            if (host != null) { e.Cancel = true; BeginHostedEdit(cell, host); return; }
            if (AfterEnterEditMode != null) AfterEnterEditMode(this, EventArgs.Empty);
        }

        static Control HostControlFor(UltraGridCell cell)
        {
            ControlContainerEditor cce = (cell.Editor ?? cell.Column.Editor) as ControlContainerEditor;
            if (cce != null && cce.EditingControl != null) return cce.EditingControl;
            return cell.Column.EditorComponent as Control;
        }

        /// <summary>Lays the column's editing control over the cell and edits the value in it.</summary>
        void BeginHostedEdit(UltraGridCell cell, Control host)
        {
            EndHostedEdit(true);
            DataGridViewCell gc = GridCellOf(cell);
            if (gc == null) return;
            Rectangle r = dgv.GetCellDisplayRectangle(gc.ColumnIndex, gc.RowIndex, false);
            hostedEditor = host; hostedCell = cell;
            if (host.Parent != dgv) dgv.Controls.Add(host);
            host.Bounds = new Rectangle(r.X, r.Y, Math.Max(r.Width, host.MinimumSize.Width), Math.Max(r.Height, host.Height > r.Height && host.Height < 2 * r.Height ? r.Height : r.Height));
            SetHostValue(host, cell.Value);
            host.Visible = true;
            host.BringToFront();
            host.Focus();
            host.Leave += HostLeave;
            host.KeyDown += HostKeyDown;
            if (AfterEnterEditMode != null) AfterEnterEditMode(this, EventArgs.Empty);
        }

        void HostLeave(object sender, EventArgs e) { EndHostedEdit(true); }
        void HostKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) { EndHostedEdit(false); dgv.Focus(); e.Handled = true; }
            else if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) { EndHostedEdit(true); dgv.Focus(); e.Handled = true; }
        }

        void EndHostedEdit(bool commit)
        {
            Control host = hostedEditor; UltraGridCell cell = hostedCell;
            if (host == null) return;
            hostedEditor = null; hostedCell = null;
            host.Leave -= HostLeave; host.KeyDown -= HostKeyDown;
            if (commit)
            {
                object v = GetHostValue(host);
                object old = cell.Value;
                if (!object.Equals(v, old)) CommitCellValue(cell, v);
            }
            host.Visible = false;
            if (AfterExitEditMode != null) AfterExitEditMode(this, EventArgs.Empty);
        }

        void CommitCellValue(UltraGridCell cell, object v)
        {
            if (BeforeCellUpdate != null)
            {
                BeforeCellUpdateEventArgs a = new BeforeCellUpdateEventArgs(cell, v);
                BeforeCellUpdate(this, a);
                if (a.Cancel) return;
            }
            SetCellValue(cell, v);
            rowDirty = true;
            RaiseAfterCellUpdate(cell);
        }

        static object GetHostValue(Control host)
        {
            ControlContainerEditor tmp = new ControlContainerEditor { EditingControl = host };
            return tmp.ControlValue;
        }
        static void SetHostValue(Control host, object v)
        {
            ControlContainerEditor tmp = new ControlContainerEditor { EditingControl = host };
            tmp.ControlValue = v;
        }

        void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            if (BeforeCellUpdate == null || e.RowIndex < 0 || !dgv.IsCurrentCellDirty) return;
            UltraGridCell cell = CellOf(dgv.Rows[e.RowIndex].Cells[e.ColumnIndex]);
            if (cell == null) return;
            BeforeCellUpdateEventArgs a = new BeforeCellUpdateEventArgs(cell, e.FormattedValue);
            BeforeCellUpdate(this, a);
            if (a.Cancel) { dgv.CancelEdit(); }
        }

        void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (settingValue || applying || !bound || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            UltraGridCell cell = CellOf(dgv.Rows[e.RowIndex].Cells[e.ColumnIndex]);
            if (cell == null) return;
            rowDirty = true;
            RaiseAfterCellUpdate(cell);
        }

        bool inAfterCellUpdate;
        void RaiseAfterCellUpdate(UltraGridCell cell)
        {
            if (inAfterCellUpdate) return;
            inAfterCellUpdate = true;
            try
            {
                if (AfterCellUpdate != null && EventManager.IsEnabled(GridEventIds.AfterCellUpdate)) AfterCellUpdate(this, new CellEventArgs(cell));
                FireInitializeRow(cell.Row, true);
                cell.Row.Invalidate();
            }
            finally { inAfterCellUpdate = false; }
        }

        void OnDirtyChanged(object sender, EventArgs e)
        {
            DataGridViewCell gc = dgv.CurrentCell;
            if (gc == null || !dgv.IsCurrentCellDirty) return;
            if (gc is DataGridViewCheckBoxCell || gc is DataGridViewComboBoxCell)
            {
                RaiseCellChange(gc);
                dgv.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        void RaiseCellChange(DataGridViewCell gc)
        {
            if (CellChange == null || !EventManager.IsEnabled(GridEventIds.CellChange)) return;
            UltraGridCell c = CellOf(gc);
            if (c != null) CellChange(this, new CellEventArgs(c));
        }

        Control editingControl;
        void OnEditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (editingControl != null) editingControl.TextChanged -= EditingTextChanged;
            editingControl = e.Control;
            if (editingControl is TextBox) editingControl.TextChanged += EditingTextChanged;
            if (editingControl is ComboBox)
            {
                ComboBox cb = (ComboBox)editingControl;
                UltraGridCell cell = dgv.CurrentCell == null ? null : CellOf(dgv.CurrentCell);
                bool free = cell != null && cell.Column.Style == ColumnStyle.DropDown;
                cb.DropDownStyle = free ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            }
            TextBox tb = editingControl as TextBox;
            if (tb != null && dgv.CurrentCell != null)
            {
                UltraGridColumn col = ColumnOf(dgv.CurrentCell.OwningColumn);
                if (col != null) { tb.CharacterCasing = col.Case; tb.Multiline = col.CellMultiLine == DefaultableBoolean.True; }
            }
        }
        void EditingTextChanged(object sender, EventArgs e) { if (dgv.CurrentCell != null && dgv.IsCurrentCellInEditMode) RaiseCellChange(dgv.CurrentCell); }

        void OnCellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            if (!(dgv.Columns[e.ColumnIndex] is DataGridViewButtonColumn)) return;
            UltraGridCell cell = CellOf(dgv.Rows[e.RowIndex].Cells[e.ColumnIndex]);
            if (cell == null || cell.Activation == Activation.Disabled) return;
            if (ClickCellButton != null && EventManager.IsEnabled(GridEventIds.ClickCellButton)) ClickCellButton(this, new CellEventArgs(cell));
        }

        void OnUserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            // the DataGridView deletes selected rows one by one; the grid asks once for all of them
            e.Cancel = true;
            List<UltraGridRow> rows = new List<UltraGridRow>();
            foreach (DataGridViewRow gr in dgv.SelectedRows) if (!gr.IsNewRow) rows.Add(RowOf(gr));
            if (rows.Count == 0 && !e.Row.IsNewRow) rows.Add(RowOf(e.Row));
            if (!deleting) { deleting = true; try { DeleteRows(rows.ToArray(), true); } finally { deleting = false; } }
        }
        bool deleting;

        protected override void RemoveRows(UltraGridRow[] rows)
        {
            foreach (UltraGridRow r in rows)
            {
                if (r.ParentRow != null || r.GridRow == null || r.GridRow.DataGridView != dgv || r.GridRow.Index < 0) { base.RemoveRows(new[] { r }); continue; }
                IList l = BoundList;
                if (r.ListObject is System.Data.DataRowView) ((System.Data.DataRowView)r.ListObject).Delete();
                else if (l != null && !l.IsFixedSize && !l.IsReadOnly && r.ListObject != null) l.Remove(r.ListObject);
                else if (!bound || DataSource == null) dgv.Rows.Remove(r.GridRow);
            }
            InvalidateRows();
        }

        // ---- hit testing ----
        internal override UIElement HitTestElement(UltraGridUIElement root, Point p)
        {
            Point q = new Point(p.X - dgv.Left, p.Y - dgv.Top);
            if (!dgv.ClientRectangle.Contains(q)) return root.Rect.Contains(p) ? root : null;
            DataGridView.HitTestInfo h = dgv.HitTest(q.X, q.Y);
            return ElementFor(root, h.Type, h.RowIndex, h.ColumnIndex);
        }

        UIElement ElementFor(UIElement root, DataGridViewHitTestType type, int rowIndex, int colIndex)
        {
            if (rowIndex >= 0 && rowIndex < dgv.Rows.Count)
            {
                DataGridViewRow gr = dgv.Rows[rowIndex];
                UltraGridRow row = RowOf(gr);
                Rectangle rr = dgv.GetRowDisplayRectangle(rowIndex, false); rr.Offset(dgv.Left, dgv.Top);
                RowUIElement re = new RowUIElement(root, this, rr, row);
                if (type == DataGridViewHitTestType.RowHeader || colIndex < 0)
                {
                    Rectangle hr = new Rectangle(rr.X, rr.Y, dgv.RowHeadersWidth, rr.Height);
                    return new RowSelectorUIElement(re, this, hr, row);
                }
                UltraGridCell cell = CellOf(gr.Cells[colIndex]);
                if (cell == null) return re;
                Rectangle cr = dgv.GetCellDisplayRectangle(colIndex, rowIndex, false); cr.Offset(dgv.Left, dgv.Top);
                CellUIElement ce = new CellUIElement(new RowCellAreaUIElement(re, this, rr, row), this, cr, cell);
                if (dgv.Columns[colIndex] is DataGridViewButtonColumn) return new CellButtonUIElement(ce, this, cr, cell);
                return ce;
            }
            if (type == DataGridViewHitTestType.ColumnHeader && colIndex >= 0)
            {
                UltraGridColumn c = ColumnOf(dgv.Columns[colIndex]);
                Rectangle hr = dgv.GetCellDisplayRectangle(colIndex, -1, false); hr.Offset(dgv.Left, dgv.Top);
                if (c != null) return new HeaderUIElement(root, this, hr, c);
            }
            return root;
        }

        internal override UIElement ElementForRow(UltraGridRow row)
        {
            if (row.GridRow == null || row.GridRow.Index < 0) return null;
            return ElementFor(RootElement, DataGridViewHitTestType.RowHeader, row.GridRow.Index, -1);
        }

        internal override UIElement ElementForCell(UltraGridCell cell)
        {
            DataGridViewCell gc = GridCellOf(cell);
            return gc == null ? null : ElementFor(RootElement, DataGridViewHitTestType.Cell, gc.RowIndex, gc.ColumnIndex);
        }

        void OnCellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == hoverRow && e.ColumnIndex == hoverCol) return;
            RaiseLeaveElement();
            hoverRow = e.RowIndex; hoverCol = e.ColumnIndex;
            if (MouseEnterElement == null) return;
            DataGridViewHitTestType t = e.RowIndex < 0 ? DataGridViewHitTestType.ColumnHeader : e.ColumnIndex < 0 ? DataGridViewHitTestType.RowHeader : DataGridViewHitTestType.Cell;
            lastElement = ElementFor(RootElement, t, e.RowIndex, e.ColumnIndex);
            MouseEnterElement(this, new UIElementEventArgs(lastElement));
        }
        UIElement lastElement;
        void RaiseLeaveElement()
        {
            if (lastElement != null && MouseLeaveElement != null) MouseLeaveElement(this, new UIElementEventArgs(lastElement));
            lastElement = null; hoverRow = hoverCol = -2;
        }

        // ---- actions ----
        public override bool PerformAction(UltraGridAction action, bool shift, bool ctrl)
        {
            try
            {
                // Only the actions listed below do anything here; every other action returns
                // false, and so does any move that throws InvalidOperationException. The library
                // carries out its whole set of grid actions.
                switch (action)
                {
                    // EnterEditModeAndDropdown, and ToggleDropdown further down, only begin
                    // editing here and never open the list. The library's actions drop the list
                    // down.
                    case UltraGridAction.EnterEditMode: case UltraGridAction.EnterEditModeAndDropdown: return dgv.BeginEdit(true);
                    case UltraGridAction.ExitEditMode: EndHostedEdit(true); return dgv.EndEdit();
                    case UltraGridAction.CommitRow: dgv.EndEdit(); base.CommitRow(ActiveRow); return true;
                    case UltraGridAction.UndoCell: case UltraGridAction.UndoRow: return dgv.CancelEdit();
                    case UltraGridAction.DeleteRows: return DeleteSelectedRows();
                    case UltraGridAction.ClearSelection: dgv.ClearSelection(); return true;
                    case UltraGridAction.ToggleCheckbox:
                        if (dgv.CurrentCell is DataGridViewCheckBoxCell) { UltraGridCell c = ActiveCell; c.Value = !(c.Value is bool && (bool)c.Value); return true; }
                        return false;
                    case UltraGridAction.NextRow: case UltraGridAction.BelowCell: return MoveRow(1);
                    case UltraGridAction.PrevRow: case UltraGridAction.AboveCell: return MoveRow(-1);
                    case UltraGridAction.FirstRowInBand: case UltraGridAction.FirstRowInGrid: return MoveTo(0);
                    case UltraGridAction.LastRowInBand: case UltraGridAction.LastRowInGrid: return MoveTo(Rows.Count - 1);
                    case UltraGridAction.NextCell: case UltraGridAction.NextCellByTab: return MoveCell(1);
                    case UltraGridAction.PrevCell: case UltraGridAction.PrevCellByTab: return MoveCell(-1);
                    case UltraGridAction.ToggleDropdown: return dgv.BeginEdit(true);
                }
            }
            catch (InvalidOperationException) { }
            return false;
        }

        bool MoveRow(int d)
        {
            if (dgv.CurrentCell == null) return MoveTo(0);
            int r = dgv.CurrentCell.RowIndex + d;
            while (r >= 0 && r < dgv.Rows.Count && !dgv.Rows[r].Visible) r += d;
            if (r < 0 || r >= dgv.Rows.Count || dgv.Rows[r].IsNewRow) return false;
            dgv.CurrentCell = dgv.Rows[r].Cells[dgv.CurrentCell.ColumnIndex];
            if (dgv.SelectionMode == DataGridViewSelectionMode.FullRowSelect) { dgv.ClearSelection(); dgv.Rows[r].Selected = true; }
            return true;
        }
        bool MoveTo(int index)
        {
            if (index < 0 || index >= Rows.Count) return false;
            ActiveRow = Rows[index];
            return true;
        }
        bool MoveCell(int d)
        {
            if (dgv.CurrentCell == null) return false;
            List<DataGridViewColumn> cols = new List<DataGridViewColumn>();
            foreach (DataGridViewColumn c in dgv.Columns) if (c.Visible) cols.Add(c);
            cols.Sort((a, b) => a.DisplayIndex.CompareTo(b.DisplayIndex));
            int i = cols.IndexOf(dgv.CurrentCell.OwningColumn) + d;
            if (i < 0 || i >= cols.Count) return false;
            dgv.CurrentCell = dgv.CurrentRow.Cells[cols[i].Index];
            return true;
        }

        bool ProcessKeyMapping(Keys keyData)
        {
            // Masking with KeyCode drops the modifier keys, and only the InEdit and Row state bits
            // are checked. As a result, a mapping matches on its key code and these two states
            // alone. The library also matches each mapping's required and disallowed special keys
            // and its other state bits.
            Keys code = keyData & Keys.KeyCode;
            foreach (GridKeyActionMapping m in KeyActionMappings)
            {
                if (m.KeyCode != code) continue;
                bool inEdit = dgv.IsCurrentCellInEditMode;
                if ((m.StateRequired & UltraGridState.InEdit) != 0 && !inEdit) continue;
                if ((m.StateDisallowed & UltraGridState.InEdit) != 0 && inEdit) continue;
                if ((m.StateRequired & UltraGridState.Row) != 0 && dgv.CurrentRow == null) continue;
                return PerformAction(m.ActionCode);
            }
            return false;
        }

        public void Rows_Refresh() { dgv.Refresh(); }
        public new void Refresh() { dgv.Refresh(); base.Refresh(); }
    }
}
