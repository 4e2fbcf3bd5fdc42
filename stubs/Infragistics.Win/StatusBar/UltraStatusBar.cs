// Stand-in for Infragistics.Win.UltraWinStatusBar over a StatusStrip, written from its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Fixed, Automatic, Spring, Adjustable }
    public enum PanelStyle { Text, AutoStatusText, Progress, Date, Time, KeyState, Button, StateButton, ControlContainer, MDIList, Marquee }

    public class UltraStatusPanel
    {
        internal readonly ToolStripStatusLabel Label = new ToolStripStatusLabel { TextAlign = ContentAlignment.MiddleLeft };
        PanelSizingMode sizing;
        Appearance appearance;
        public UltraStatusPanel() { }
        public UltraStatusPanel(string key) { Key = key; }
        public string Key { get; set; }
        public string Text { get { return Label.Text; } set { Label.Text = value; } }
        public string ToolTipText { get { return Label.ToolTipText; } set { Label.ToolTipText = value; } }
        public int Width { get { return Label.Width; } set { Label.AutoSize = false; Label.Width = value; } }
        public int MinWidth { get; set; }
        public bool Visible { get { return Label.Visible; } set { Label.Visible = value; } }
        public bool Enabled { get { return Label.Enabled; } set { Label.Enabled = value; } }
        public object Tag { get; set; }
        /// <summary>
        /// Style is only stored in this stub, so every panel shows its Text. In Infragistics a
        /// Progress, Date, Time or KeyState panel draws a progress bar, the date, the time or the
        /// key states itself.
        /// </summary>
        public PanelStyle Style { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public PanelSizingMode SizingMode
        {
            get { return sizing; }
            set { sizing = value; Label.Spring = value == PanelSizingMode.Spring; Label.AutoSize = value == PanelSizingMode.Automatic; }
        }
        public Appearance Appearance
        {
            get { if (appearance == null) { appearance = new Appearance(); appearance.PropertyChanged += (s, e) => Apply(); } return appearance; }
            set { appearance = value; if (value != null) value.PropertyChanged += (s, e) => Apply(); Apply(); }
        }
        void Apply()
        {
            if (appearance == null) return;
            if (!appearance.ForeColor.IsEmpty) Label.ForeColor = appearance.ForeColor;
            if (!appearance.BackColor.IsEmpty) Label.BackColor = appearance.BackColor;
            if (appearance.Image is Image) Label.Image = (Image)appearance.Image;
            if (appearance.TextHAlign != HAlign.Default) Label.TextAlign = appearance.TextContentAlignment;
        }
    }

    public class StatusPanelsCollection : IEnumerable<UltraStatusPanel>, IEnumerable
    {
        readonly List<UltraStatusPanel> list = new List<UltraStatusPanel>();
        readonly UltraStatusBar owner;
        internal StatusPanelsCollection(UltraStatusBar owner) { this.owner = owner; }
        public int Count { get { return list.Count; } }
        public UltraStatusPanel this[int i] { get { return list[i]; } }
        public UltraStatusPanel this[string key] { get { foreach (UltraStatusPanel p in list) if (p.Key == key) return p; return null; } }
        public UltraStatusPanel Add(string key) { UltraStatusPanel p = new UltraStatusPanel(key); Add(p); return p; }
        public UltraStatusPanel Add(string key, PanelStyle style) { UltraStatusPanel p = Add(key); p.Style = style; return p; }
        public int Add(UltraStatusPanel p) { list.Add(p); owner.Strip.Items.Add(p.Label); return list.Count - 1; }
        public void AddRange(UltraStatusPanel[] panels) { foreach (UltraStatusPanel p in panels) Add(p); }
        public void Remove(UltraStatusPanel p) { list.Remove(p); owner.Strip.Items.Remove(p.Label); }
        public void Clear() { list.Clear(); owner.Strip.Items.Clear(); }
        public bool Exists(string key) { return this[key] != null; }
        public IEnumerator<UltraStatusPanel> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    [ToolboxItem(true)]
    public class UltraStatusBar : Control, ISupportInitialize
    {
        internal readonly StatusStrip Strip = new StatusStrip { Dock = DockStyle.Fill, SizingGrip = false };
        public UltraStatusBar()
        {
            Panels = new StatusPanelsCollection(this);
            Controls.Add(Strip);
            Dock = DockStyle.Bottom;
            Height = 23;
        }
        public StatusPanelsCollection Panels { get; private set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance PanelAppearance { get; set; } = new Appearance();
        /// <summary>
        /// The border styles, InterPanelSpacing, ViewStyle and the bar-level appearances are stored
        /// without effect in this stub.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public UIElementBorderStyle BorderStylePanel { get; set; }
        public DefaultableBoolean SizeGripVisible { get { return Strip.SizingGrip ? DefaultableBoolean.True : DefaultableBoolean.False; } set { Strip.SizingGrip = value == DefaultableBoolean.True; } }
        public bool UseAppStyling { get; set; }
        public int InterPanelSpacing { get; set; }
        public ViewStyle ViewStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
    public enum ViewStyle { Default, Standard, Office2003, VisualStudio2005, Office2007 }
}
