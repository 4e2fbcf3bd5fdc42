// Stand-in for the Infragistics.Win.UltraWinEditors base: an editor control that hosts one standard
// WinForms control, carries an Appearance and editor buttons, and raises ValueChanged. Written from
// its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public enum NumericType { Integer, Double, Decimal }

    public class EditorButtonEventArgs : EventArgs
    {
        public EditorButtonEventArgs(EditorButton button, object context) { Button = button; Context = context; }
        public EditorButton Button { get; private set; }
        public object Context { get; private set; }
    }
    public delegate void EditorButtonEventHandler(object sender, EditorButtonEventArgs e);

    public class EditorButton
    {
        Appearance appearance;
        public EditorButton() { }
        public EditorButton(string key) { Key = key; }
        public string Key { get; set; }
        public string Text { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public int Width { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public Appearance Appearance { get { if (appearance == null) appearance = new Appearance(); return appearance; } set { appearance = value; } }
        internal Button Control;
    }

    public class EditorButtonsCollection : IEnumerable<EditorButton>, IEnumerable
    {
        readonly List<EditorButton> list = new List<EditorButton>();
        readonly EditorControlBase owner;
        internal EditorButtonsCollection(EditorControlBase owner) { this.owner = owner; }
        public int Count { get { return list.Count; } }
        public EditorButton this[int i] { get { return list[i]; } }
        public EditorButton this[string key] { get { foreach (EditorButton b in list) if (b.Key == key) return b; return null; } }
        public int Add(EditorButton b) { list.Add(b); owner.ButtonsChanged(); return list.Count - 1; }
        public EditorButton Add(string key) { EditorButton b = new EditorButton(key); Add(b); return b; }
        public void Remove(EditorButton b) { list.Remove(b); owner.ButtonsChanged(); }
        public void Clear() { list.Clear(); owner.ButtonsChanged(); }
        public bool Exists(string key) { return this[key] != null; }
        public IEnumerator<EditorButton> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    [ToolboxItem(false)]
    public abstract class EditorControlBase : Control, ISupportInitialize
    {
        Appearance appearance;
        readonly Panel buttonPanel;
        UIElementBorderStyle borderStyle;

        protected EditorControlBase()
        {
            ButtonsRight = new EditorButtonsCollection(this);
            ButtonsLeft = new EditorButtonsCollection(this);
            buttonPanel = new Panel { Dock = DockStyle.Right, Width = 0, Visible = false };
            Controls.Add(buttonPanel);
            SetStyle(ControlStyles.Selectable, true);
        }

        /// <summary>The WinForms control that does the editing.</summary>
        protected abstract Control Inner { get; }

        /// <summary>Adds the inner control and forwards its input events as the editor's own.</summary>
        protected void HostInner()
        {
            Control c = Inner;
            c.Dock = DockStyle.Fill;
            Controls.Add(c);
            c.BringToFront();
            c.KeyDown += (s, e) => OnKeyDown(e);
            c.KeyUp += (s, e) => OnKeyUp(e);
            c.KeyPress += (s, e) => OnKeyPress(e);
            c.Click += (s, e) => OnClick(e);
            c.DoubleClick += (s, e) => OnDoubleClick(e);
            c.MouseDown += (s, e) => OnMouseDown(e);
            c.MouseUp += (s, e) => OnMouseUp(e);
            c.MouseEnter += (s, e) => OnMouseEnter(e);
            c.MouseLeave += (s, e) => OnMouseLeave(e);
            c.MouseMove += (s, e) => OnMouseMove(e);
            c.TextChanged += (s, e) => { if (!syncing) { syncing = true; base.Text = c.Text; syncing = false; OnTextChanged(e); } };
            c.Validating += (s, e) => OnValidating(e);
            c.Validated += (s, e) => OnValidated(e);
            c.DragEnter += (s, e) => OnDragEnter(e);
            c.DragDrop += (s, e) => OnDragDrop(e);
            c.DragOver += (s, e) => OnDragOver(e);
            ContextMenuStripChanged += (s, e) => c.ContextMenuStrip = ContextMenuStrip;
        }
        bool syncing;

        public event EventHandler ValueChanged;
        public event EditorButtonEventHandler EditorButtonClick;
        public event EventHandler AfterEnterEditMode;
        public event EventHandler AfterExitEditMode;

        protected virtual void OnValueChanged(EventArgs e) { if (ValueChanged != null) ValueChanged(this, e); }
        protected override void OnEnter(EventArgs e) { base.OnEnter(e); if (AfterEnterEditMode != null) AfterEnterEditMode(this, e); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); if (AfterExitEditMode != null) AfterExitEditMode(this, e); }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); if (Inner != null && Inner.CanFocus) Inner.Focus(); }

        public override string Text
        {
            get { return Inner != null ? Inner.Text : base.Text; }
            set { if (Inner != null) Inner.Text = value ?? string.Empty; else base.Text = value; }
        }

        public Appearance Appearance
        {
            get { if (appearance == null) { appearance = new Appearance(); appearance.PropertyChanged += (s, e) => ApplyAppearance(); } return appearance; }
            set { appearance = value; if (value != null) value.PropertyChanged += (s, e) => ApplyAppearance(); ApplyAppearance(); }
        }

        protected virtual void ApplyAppearance()
        {
            if (appearance == null || Inner == null) return;
            if (!appearance.BackColor.IsEmpty) Inner.BackColor = appearance.BackColor;
            if (!appearance.ForeColor.IsEmpty) Inner.ForeColor = appearance.ForeColor;
            if (!appearance.FontData.IsDefault) Inner.Font = appearance.FontData.Apply(Font);
            TextBox tb = Inner as TextBox;
            if (tb != null && appearance.TextHAlign != HAlign.Default) tb.TextAlign = appearance.TextHAlign == HAlign.Right ? HorizontalAlignment.Right : appearance.TextHAlign == HAlign.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
        }

        public EditorButtonsCollection ButtonsRight { get; private set; }
        public EditorButtonsCollection ButtonsLeft { get; private set; }

        internal void ButtonsChanged()
        {
            buttonPanel.Controls.Clear();
            int x = 0;
            // Only ButtonsRight is turned into buttons, in one panel docked to the right, so
            // editor buttons added to ButtonsLeft are never shown in this stub, unlike the
            // library, which draws them at the editor's left edge.
            foreach (EditorButton b in ButtonsRight)
            {
                if (!b.Visible) continue;
                Image img = b.Appearance.Image as Image;
                Button btn = new Button { Text = img == null ? (b.Text ?? "...") : b.Text, Image = img, Width = b.Width > 0 ? b.Width : 22, Dock = DockStyle.Left, Enabled = b.Enabled, FlatStyle = FlatStyle.Flat };
                EditorButton eb = b;
                btn.Click += (s, e) => { if (EditorButtonClick != null) EditorButtonClick(this, new EditorButtonEventArgs(eb, this)); };
                b.Control = btn;
                buttonPanel.Controls.Add(btn);
                x += btn.Width;
            }
            buttonPanel.Width = x;
            buttonPanel.Visible = x > 0;
        }

        /// <summary>
        /// BorderStyle and the display, styling, theme, flat-mode, NullText and ImageList settings
        /// below are only stored, and nothing in the stub reads them, whereas the library uses them
        /// to draw the editor.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; } }
        public Infragistics.Win.EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public bool UseAppStyling { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool SupportThemes { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public string NullText { get; set; }
        public string StyleSetName { get; set; }
        public bool AlwaysInEditMode { get; set; }
        public bool IsInEditMode { get { return ContainsFocus; } }
        public ImageList ImageList { get; set; }
        public virtual bool ReadOnly { get; set; }
        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; if (Inner != null) Inner.BackColor = value; } }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public virtual object Value { get; set; }

        public void BeginInit() { }
        public void EndInit() { ApplyAppearance(); }
        public virtual void SelectAll() { TextBox tb = Inner as TextBox; if (tb != null) tb.SelectAll(); }
    }
}
