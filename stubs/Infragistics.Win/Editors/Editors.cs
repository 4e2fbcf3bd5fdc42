// Stand-ins for the Infragistics.Win.UltraWinEditors controls over the standard WinForms controls:
// UltraTextEditor (TextBox), UltraComboEditor (ComboBox), UltraCheckEditor (CheckBox), UltraNumericEditor
// and UltraCurrencyEditor (TextBox holding a number), UltraDateTimeEditor (DateTimePicker),
// UltraOptionSet (radio buttons), UltraColorPicker, UltraPictureBox. Written from their callers.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    [ToolboxItem(true)]
    public class UltraTextEditor : EditorControlBase
    {
        readonly EmbeddableTextBoxWithUIPermissions box = new EmbeddableTextBoxWithUIPermissions { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
        public UltraTextEditor() { HostInner(); box.TextChanged += (s, e) => OnValueChanged(e); Size = new Size(100, 21); }
        protected override Control Inner { get { return box; } }
        public TextBox TextBox { get { return box; } }
        public bool Multiline { get { return box.Multiline; } set { box.Multiline = value; } }
        public ScrollBars Scrollbars { get { return box.ScrollBars; } set { box.ScrollBars = value; } }
        public override bool ReadOnly { get { return box.ReadOnly; } set { box.ReadOnly = value; } }
        public int MaxLength { get { return box.MaxLength; } set { box.MaxLength = value; } }
        public char PasswordChar { get { return box.PasswordChar; } set { box.PasswordChar = value; } }
        public bool AcceptsReturn { get { return box.AcceptsReturn; } set { box.AcceptsReturn = value; } }
        public bool AcceptsTab { get { return box.AcceptsTab; } set { box.AcceptsTab = value; } }
        public bool WordWrap { get { return box.WordWrap; } set { box.WordWrap = value; } }
        public CharacterCasing CharacterCasing { get { return box.CharacterCasing; } set { box.CharacterCasing = value; } }
        public bool HideSelection { get { return box.HideSelection; } set { box.HideSelection = value; } }
        public override object Value { get { return box.Text; } set { box.Text = value == null || value == DBNull.Value ? string.Empty : value.ToString(); } }
        public string SelectedText { get { return box.SelectedText; } set { box.SelectedText = value; } }
        public int SelectionStart { get { return box.SelectionStart; } set { box.SelectionStart = value; } }
        public int SelectionLength { get { return box.SelectionLength; } set { box.SelectionLength = value; } }
        public int SelStart { get { return box.SelectionStart; } set { box.SelectionStart = value; } }
        public int SelLength { get { return box.SelectionLength; } set { box.SelectionLength = value; } }
        public string SelText { get { return box.SelectedText; } set { box.SelectedText = value; } }
        public int TextLength { get { return box.TextLength; } }
        public bool AutoSize { get; set; }
        public void Copy() { box.Copy(); }
        public void AppendText(string text) { box.AppendText(text); }
        public bool Nullable { get; set; }
        public void Cut() { box.Cut(); }
        public void Paste() { box.Paste(); }
        public void Undo() { box.Undo(); }
        public void ScrollToCaret() { box.ScrollToCaret(); }
    }

    [ToolboxItem(true)]
    public class UltraComboEditor : EditorControlBase
    {
        readonly ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDown, IntegralHeight = true };
        readonly ValueList list = new ValueList();
        Infragistics.Win.DropDownStyle dropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
        bool filling;
        object dataSource;

        public UltraComboEditor()
        {
            HostInner();
            Size = new Size(144, 21);
            list.ValueListItems.Changed += (s, e) => Fill();
            combo.SelectedIndexChanged += (s, e) => { if (filling) return; OnSelectionChanged(e); OnValueChanged(e); };
            combo.TextUpdate += (s, e) => { if (combo.DropDownStyle != ComboBoxStyle.DropDownList && combo.SelectedIndex < 0) OnValueChanged(e); };
            // BeforeDropDown gets fresh CancelEventArgs whose Cancel is never read, so a handler
            // cannot stop the list from opening here, unlike the library, where setting Cancel
            // keeps it closed.
            combo.DropDown += (s, e) => { if (BeforeDropDown != null) BeforeDropDown(this, new CancelEventArgs()); };
            combo.DropDownClosed += (s, e) => { if (AfterCloseUp != null) AfterCloseUp(this, e); };
        }

        protected override Control Inner { get { return combo; } }
        public event EventHandler SelectionChanged;
        public event CancelEventHandler BeforeDropDown;
        public event EventHandler AfterCloseUp;
        /// <summary>
        /// AfterDropDown is never raised by this stub, unlike the library, which raises it once the
        /// list has dropped down.
        /// </summary>
        public event EventHandler AfterDropDown;
        protected virtual void OnSelectionChanged(EventArgs e) { if (SelectionChanged != null) SelectionChanged(this, e); }

        void Fill()
        {
            filling = true;
            try
            {
                object sel = combo.SelectedItem;
                combo.BeginUpdate();
                combo.Items.Clear();
                foreach (ValueListItem i in list.ValueListItems) combo.Items.Add(i);
                combo.EndUpdate();
                if (sel != null && combo.Items.Contains(sel)) combo.SelectedItem = sel;
            }
            finally { filling = false; }
        }

        public ValueListItemsCollection Items { get { return list.ValueListItems; } }
        public ValueList ValueList { get { return list; } }
        public ValueListSortStyle SortStyle { get { return list.SortStyle; } set { list.SortStyle = value; Fill(); } }
        public int MaxDropDownItems { get { return combo.MaxDropDownItems; } set { if (value > 0) combo.MaxDropDownItems = value; } }
        /// <summary>
        /// LimitToList is only stored, so typed text that matches no item is still kept, unlike the
        /// library, where LimitToList refuses text outside the list.
        /// </summary>
        public bool LimitToList { get; set; }
        public bool Nullable { get; set; }
        public bool AutoSize { get; set; }
        public int DropDownListWidth { get { return combo.DropDownWidth; } set { if (value > 0) combo.DropDownWidth = value; } }
        public ButtonDisplayStyle DropDownButtonDisplayStyle { get; set; }
        public bool HasItems { get { return combo.Items.Count > 0; } }
        public bool IsDroppedDown { get { return combo.DroppedDown; } }
        public void DropDown() { combo.DroppedDown = true; }
        public void BeginUpdate() { combo.BeginUpdate(); }
        public void EndUpdate() { combo.EndUpdate(); }
        public void CloseUp() { combo.DroppedDown = false; }

        public Infragistics.Win.AutoCompleteMode AutoCompleteMode
        {
            // The getter always answers Default whatever mode was set, unlike the library, which
            // reads back the set mode; setting still switches the inner combo to complete from its
            // own items.
            get { return Infragistics.Win.AutoCompleteMode.Default; }
            set
            {
                combo.AutoCompleteSource = AutoCompleteSource.ListItems;
                combo.AutoCompleteMode = value == Infragistics.Win.AutoCompleteMode.Suggest ? System.Windows.Forms.AutoCompleteMode.Suggest : value == Infragistics.Win.AutoCompleteMode.SuggestAppend ? System.Windows.Forms.AutoCompleteMode.SuggestAppend : value == Infragistics.Win.AutoCompleteMode.Append ? System.Windows.Forms.AutoCompleteMode.Append : System.Windows.Forms.AutoCompleteMode.None;
            }
        }

        public Infragistics.Win.DropDownStyle DropDownStyle
        {
            get { return dropDownStyle; }
            set { dropDownStyle = value; combo.DropDownStyle = value == Infragistics.Win.DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        /// <summary>A bound list fills the items from DisplayMember/ValueMember of each list item.</summary>
        public object DataSource { get { return dataSource; } set { dataSource = value; FillFromDataSource(); } }
        public string DataMember { get; set; }
        string displayMember, valueMember;
        public string DisplayMember { get { return displayMember; } set { displayMember = value; FillFromDataSource(); } }
        public string ValueMember { get { return valueMember; } set { valueMember = value; FillFromDataSource(); } }
        void FillFromDataSource()
        {
            if (dataSource == null) return;
            IList l = ListBindingHelper.GetList(dataSource, DataMember) as IList;
            if (l == null) return;
            PropertyDescriptorCollection props = ListBindingHelper.GetListItemProperties(l);
            PropertyDescriptor dp = string.IsNullOrEmpty(displayMember) ? null : props.Find(displayMember, true);
            PropertyDescriptor vp = string.IsNullOrEmpty(valueMember) ? null : props.Find(valueMember, true);
            ValueListItem[] items = new ValueListItem[l.Count];
            for (int i = 0; i < l.Count; i++)
            {
                object o = l[i];
                object v = vp == null ? o : vp.GetValue(o);
                object d = dp == null ? o : dp.GetValue(o);
                items[i] = new ValueListItem(v, d == null ? string.Empty : d.ToString()) { Tag = o };
            }
            list.ValueListItems.Clear();
            list.ValueListItems.AddRange(items);
        }

        public ValueListItem SelectedItem
        {
            get { return combo.SelectedItem as ValueListItem; }
            set { combo.SelectedItem = value; if (value == null || combo.SelectedItem != value) combo.SelectedIndex = -1; }
        }
        public int SelectedIndex { get { return combo.SelectedIndex; } set { combo.SelectedIndex = value; } }

        /// <summary>The DataValue of the selected item; a free-text combo answers with its text when nothing is selected.</summary>
        public override object Value
        {
            get
            {
                ValueListItem i = SelectedItem;
                if (i != null) return i.DataValue;
                if (combo.DropDownStyle == ComboBoxStyle.DropDownList || string.IsNullOrEmpty(combo.Text)) return null;
                return combo.Text;
            }
            set
            {
                if (value == null || value == DBNull.Value) { combo.SelectedIndex = -1; if (combo.DropDownStyle != ComboBoxStyle.DropDownList) combo.Text = string.Empty; return; }
                ValueListItem i = list.FindByDataValue(value);
                if (i != null) combo.SelectedItem = i;
                else
                {
                    combo.SelectedIndex = -1;
                    if (combo.DropDownStyle != ComboBoxStyle.DropDownList) combo.Text = value.ToString();
                    OnValueChanged(EventArgs.Empty);
                }
            }
        }

        public override bool ReadOnly { get { return !combo.Enabled; } set { combo.Enabled = !value; } }
        public Appearance ItemAppearance { get; } = new Appearance();
        public object FindByDataValue(object v) { return list.FindByDataValue(v); }
    }

    [ToolboxItem(true)]
    public class UltraCheckEditor : EditorControlBase
    {
        readonly CheckBox box = new CheckBox { AutoSize = false };
        public UltraCheckEditor()
        {
            HostInner();
            Size = new Size(120, 20);
            box.CheckStateChanged += (s, e) => { OnCheckedValueChanged(e); OnValueChanged(e); if (AfterCheckStateChanged != null) AfterCheckStateChanged(this, e); };
            box.CheckedChanged += (s, e) => { if (CheckedChanged != null) CheckedChanged(this, e); };
            box.CheckStateChanged += (s, e) => { if (CheckStateChanged != null) CheckStateChanged(this, e); };
            box.Click += (s, e) => { };
        }
        protected override Control Inner { get { return box; } }

        public event EventHandler CheckedChanged;
        public event EventHandler CheckStateChanged;
        public event EventHandler CheckedValueChanged;
        public event CheckEditor.BeforeCheckStateChangedHandler BeforeCheckStateChanged;
        public event CheckEditor.AfterCheckStateChangedHandler AfterCheckStateChanged;
        protected virtual void OnCheckedValueChanged(EventArgs e) { if (CheckedValueChanged != null) CheckedValueChanged(this, e); }

        /// <summary>Asks BeforeCheckStateChanged before a click changes the state.</summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            box.AutoCheck = false;
            box.Click += (s, e) =>
            {
                if (ReadOnly) return;
                CancelEventArgs c = new CancelEventArgs();
                if (BeforeCheckStateChanged != null) BeforeCheckStateChanged(this, c);
                if (c.Cancel) return;
                box.CheckState = box.ThreeState ? (box.CheckState == CheckState.Unchecked ? CheckState.Checked : box.CheckState == CheckState.Checked ? CheckState.Indeterminate : CheckState.Unchecked) : (box.Checked ? CheckState.Unchecked : CheckState.Checked);
            };
        }

        public bool Checked { get { return box.Checked; } set { box.Checked = value; } }
        public CheckState CheckState { get { return box.CheckState; } set { box.CheckState = value; } }
        public bool ThreeState { get { return box.ThreeState; } set { box.ThreeState = value; } }
        public ContentAlignment CheckAlign { get { return box.CheckAlign; } set { box.CheckAlign = value; } }
        public bool AutoSize { get { return box.AutoSize; } set { box.AutoSize = value; base.AutoSize = value; } }
        /// <summary>
        /// Style is only stored and the check is always drawn as a plain check box, unlike the
        /// library, where the Button style draws the editor as a push-button.
        /// </summary>
        public EditCheckStyle Style { get; set; }
        public Infragistics.Win.UIElementButtonStyle ButtonStyle { get; set; }
        public object GlyphInfo { get; set; }
        public override object Value { get { return box.ThreeState && box.CheckState == CheckState.Indeterminate ? (object)DBNull.Value : box.Checked; } set { if (value is bool) box.Checked = (bool)value; else if (value == null || value == DBNull.Value) box.CheckState = box.ThreeState ? CheckState.Indeterminate : CheckState.Unchecked; } }
        public override bool ReadOnly { get { return !box.Enabled && base.ReadOnly; } set { base.ReadOnly = value; } }
        protected override void ApplyAppearance()
        {
            base.ApplyAppearance();
            Appearance a = Appearance;
            if (a.Image is Image) box.Image = (Image)a.Image;
            if (a.TextHAlign != HAlign.Default || a.TextVAlign != VAlign.Default) box.TextAlign = a.TextContentAlignment;
        }
    }
    public enum EditCheckStyle { Default, Check, Button, Custom }

    /// <summary>A text box that holds a number of the given type; Value answers with that type.</summary>
    [ToolboxItem(true)]
    public class UltraNumericEditorBase : EditorControlBase
    {
        protected readonly TextBox box = new TextBox { TextAlign = HorizontalAlignment.Right, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
        object value;
        bool setting;

        public UltraNumericEditorBase()
        {
            HostInner();
            Size = new Size(100, 21);
            box.TextChanged += (s, e) => { if (setting) return; object v = Parse(box.Text); if (!object.Equals(v, value)) { value = v; OnValueChanged(e); } };
            box.Leave += (s, e) => Show();
            box.KeyPress += (s, e) =>
            {
                char c = e.KeyChar;
                NumberFormatInfo nf = CultureInfo.CurrentCulture.NumberFormat;
                if (char.IsControl(c) || char.IsDigit(c)) return;
                string cs = c.ToString();
                if (cs == nf.NegativeSign || (AllowsDecimals && (cs == nf.NumberDecimalSeparator || cs == nf.CurrencyDecimalSeparator)) || cs == nf.NumberGroupSeparator || cs == nf.CurrencySymbol) return;
                e.Handled = true;
            };
        }

        protected override Control Inner { get { return box; } }
        public virtual NumericType NumericType { get; set; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        /// <summary>
        /// MaskInput, PromptChar and the spin settings are only stored, so no mask limits entry and
        /// no spin buttons appear, unlike the library, where the mask shapes input and spin buttons
        /// step the value by SpinIncrement.
        /// </summary>
        public string MaskInput { get; set; }
        public string FormatString { get; set; }
        public char PromptChar { get; set; }
        public bool Nullable { get; set; }
        public Infragistics.Win.ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }
        public int SpinIncrement { get; set; }
        public IFormatProvider FormatProvider { get; set; }
        public override bool ReadOnly { get { return box.ReadOnly; } set { box.ReadOnly = value; } }
        protected virtual bool AllowsDecimals { get { return NumericType != NumericType.Integer; } }
        protected virtual string DisplayFormat { get { return FormatString ?? (NumericType == NumericType.Integer ? "0" : "#,##0.##########"); } }

        object Parse(string s)
        {
            s = (s ?? string.Empty).Trim();
            NumberFormatInfo nf = CultureInfo.CurrentCulture.NumberFormat;
            if (s.Length == 0) return Nullable ? null : Convert(0m);
            decimal d;
            if (!decimal.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out d)) return value;
            return Convert(Clamp(d));
        }

        decimal Clamp(decimal d)
        {
            try { if (MinValue != null && d < System.Convert.ToDecimal(MinValue)) d = System.Convert.ToDecimal(MinValue); } catch (Exception) { }
            try { if (MaxValue != null && d > System.Convert.ToDecimal(MaxValue)) d = System.Convert.ToDecimal(MaxValue); } catch (Exception) { }
            return d;
        }

        protected virtual object Convert(decimal d)
        {
            switch (NumericType)
            {
                case NumericType.Integer: return (int)Math.Round(d);
                case NumericType.Double: return (double)d;
                default: return d;
            }
        }

        void Show()
        {
            setting = true;
            try { box.Text = value == null || value == DBNull.Value ? string.Empty : value is IFormattable ? ((IFormattable)value).ToString(DisplayFormat, FormatProvider ?? CultureInfo.CurrentCulture) : value.ToString(); }
            finally { setting = false; }
        }

        public override object Value
        {
            get { return value; }
            set
            {
                object v = value == null || value == DBNull.Value ? (Nullable ? null : Convert(0m)) : value;
                if (v != null && !(v is string)) { try { v = Convert(System.Convert.ToDecimal(v, CultureInfo.CurrentCulture)); } catch (Exception) { } }
                else if (v is string) v = Parse((string)v);
                bool changed = !object.Equals(v, this.value);
                this.value = v;
                Show();
                if (changed) OnValueChanged(EventArgs.Empty);
            }
        }
    }

    [ToolboxItem(true)]
    public class UltraNumericEditor : UltraNumericEditorBase
    {
        public UltraNumericEditor() { Value = 0; }
    }

    [ToolboxItem(true)]
    public class UltraCurrencyEditor : UltraNumericEditorBase
    {
        public UltraCurrencyEditor() { NumericType = NumericType.Decimal; Value = 0m; }
        protected override string DisplayFormat { get { return FormatString ?? "C"; } }
        protected override object Convert(decimal d) { return d; }
        protected override bool AllowsDecimals { get { return true; } }
    }

    [ToolboxItem(true)]
    public class UltraDateTimeEditor : EditorControlBase
    {
        readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Short };
        bool setting;
        public UltraDateTimeEditor()
        {
            HostInner();
            Size = new Size(144, 21);
            picker.ValueChanged += (s, e) => { if (!setting) OnValueChanged(e); };
            // Cancel is never read here either, so BeforeDropDown cannot keep the calendar closed,
            // unlike the library's editor.
            picker.DropDown += (s, e) => { if (BeforeDropDown != null) BeforeDropDown(this, new CancelEventArgs()); };
        }
        protected override Control Inner { get { return picker; } }
        /// <summary>Raised as the calendar drops down.</summary>
        public event CancelEventHandler BeforeDropDown;
        public DateTimePicker DateTimePicker { get { return picker; } }
        public string FormatString { get { return picker.CustomFormat; } set { picker.CustomFormat = value; picker.Format = string.IsNullOrEmpty(value) ? DateTimePickerFormat.Short : DateTimePickerFormat.Custom; } }
        string mask;
        /// <summary>The input mask: one with no day or year part (a time mask) shows and edits the time.</summary>
        public string MaskInput { get { return mask; } set { mask = value; if (!string.IsNullOrEmpty(value) && value.IndexOfAny(new[] { 'd', 'y' }) < 0) picker.Format = DateTimePickerFormat.Time; } }
        public bool AllowNull { get { return picker.ShowCheckBox; } set { picker.ShowCheckBox = value; } }
        public Infragistics.Win.ButtonDisplayStyle DropDownButtonDisplayStyle { get; set; }
        public DateTime MinDate { get { return picker.MinDate; } set { picker.MinDate = value; } }
        public DateTime MaxDate { get { return picker.MaxDate; } set { picker.MaxDate = value; } }
        public DateTime DateTime { get { return picker.Value; } set { Value = value; } }
        public override bool ReadOnly { get { return !picker.Enabled; } set { picker.Enabled = !value; } }
        public override object Value
        {
            get { return picker.ShowCheckBox && !picker.Checked ? null : (object)picker.Value; }
            set
            {
                setting = true;
                try
                {
                    if (value == null || value == DBNull.Value) { if (picker.ShowCheckBox) picker.Checked = false; }
                    else { DateTime d = System.Convert.ToDateTime(value, CultureInfo.CurrentCulture); if (d < picker.MinDate) d = picker.MinDate; if (d > picker.MaxDate) d = picker.MaxDate; picker.Value = d; if (picker.ShowCheckBox) picker.Checked = true; }
                }
                finally { setting = false; }
                OnValueChanged(EventArgs.Empty);
            }
        }
    }

    [ToolboxItem(true)]
    public class UltraOptionSet : EditorControlBase
    {
        readonly FlowLayoutPanel panel = new FlowLayoutPanel { AutoScroll = true };
        readonly ValueList list = new ValueList();
        int checkedIndex = -1;
        public UltraOptionSet() { HostInner(); list.ValueListItems.Changed += (s, e) => Fill(); }
        protected override Control Inner { get { return panel; } }
        public ValueListItemsCollection Items { get { return list.ValueListItems; } }
        /// <summary>
        /// Item spacing and origin are only stored, and the radio buttons are placed by the flow
        /// panel alone, unlike the library, where these settings position the items.
        /// </summary>
        public int ItemSpacingVertical { get; set; }
        public int ItemSpacingHorizontal { get; set; }
        public object ItemOrigin { get; set; }
        public event EventHandler CheckedItemChanged;
        void Fill()
        {
            panel.Controls.Clear();
            for (int i = 0; i < list.ValueListItems.Count; i++)
            {
                int idx = i;
                RadioButton rb = new RadioButton { Text = list.ValueListItems[i].DisplayText, AutoSize = true, Checked = i == checkedIndex };
                rb.CheckedChanged += (s, e) => { if (rb.Checked) CheckedIndex = idx; };
                panel.Controls.Add(rb);
            }
        }
        public int CheckedIndex
        {
            get { return checkedIndex; }
            set
            {
                if (checkedIndex == value) return;
                checkedIndex = value;
                for (int i = 0; i < panel.Controls.Count; i++) ((RadioButton)panel.Controls[i]).Checked = i == value;
                OnValueChanged(EventArgs.Empty);
                if (CheckedItemChanged != null) CheckedItemChanged(this, EventArgs.Empty);
            }
        }
        public ValueListItem CheckedItem { get { return checkedIndex >= 0 && checkedIndex < list.ValueListItems.Count ? list.ValueListItems[checkedIndex] : null; } set { CheckedIndex = value == null ? -1 : list.ValueListItems.IndexOf(value); } }
        public override object Value { get { ValueListItem i = CheckedItem; return i == null ? null : i.DataValue; } set { ValueListItem i = list.FindByDataValue(value); CheckedIndex = i == null ? -1 : list.ValueListItems.IndexOf(i); } }
    }

    [ToolboxItem(true)]
    public class UltraColorPicker : EditorControlBase
    {
        readonly Button button = new Button { FlatStyle = FlatStyle.Flat, TextAlign = ContentAlignment.MiddleRight };
        Color color = Color.Black;
        public UltraColorPicker()
        {
            HostInner();
            button.Click += (s, e) =>
            {
                if (ReadOnly) return;
                using (ColorDialog d = new ColorDialog { Color = color, FullOpen = true })
                    if (d.ShowDialog(FindForm()) == DialogResult.OK) Color = d.Color;
            };
            Show();
        }
        protected override Control Inner { get { return button; } }
        public event EventHandler ColorChanged;
        void Show() { button.BackColor = color; button.Text = color.IsNamedColor ? color.Name : string.Empty; button.ForeColor = color.GetBrightness() < 0.5 ? Color.White : Color.Black; }
        public Color Color { get { return color; } set { color = value; Show(); if (ColorChanged != null) ColorChanged(this, EventArgs.Empty); OnValueChanged(EventArgs.Empty); } }
        public override object Value { get { return color; } set { if (value is Color) Color = (Color)value; } }
    }

    [ToolboxItem(true)]
    public class UltraPictureBox : PictureBox
    {
        Appearance appearance;
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        public Color BorderShadowColor { get; set; }
        public bool AutoSize { get; set; }
        public bool UseAppStyling { get; set; }
        /// <summary>
        /// DefaultImage, ScaleImage and the border, styling and Appearance settings are only
        /// stored, so with no Image set the box stays empty, unlike the library, which shows
        /// DefaultImage then.
        /// </summary>
        public object DefaultImage { get; set; }
        public ImageBackgroundStyle ScaleImage { get; set; }
    }
}
