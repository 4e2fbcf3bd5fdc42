// Stand-in for Infragistics.Win.UltraWinTabControl (UltraTabControl), written from its callers in
// GarroNex: a working replacement over the standard TabControl; each UltraTab shows its
// UltraTabPageControl, and the controls of the shared page show on every tab.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabs
{
    public enum TabOrientation { Default, TopLeft, TopRight, BottomLeft, BottomRight, LeftTop, LeftBottom, RightTop, RightBottom }
}

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle { Default, Flat, PropertyPage, PropertyPageFlat, Excel, Wizard, VisualStudio, StateButtons, Office2003, VisualStudio2005, Office2007Ribbon, NotePage, NotePageFlat }

    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab previousTab, UltraTab tab) { PreviousSelectedTab = previousTab; Tab = tab; }
        public UltraTab PreviousSelectedTab { get; }
        public UltraTab Tab { get; }
    }

    /// <summary>The page that holds one tab's controls.</summary>
    public class UltraTabPageControl : TabPage
    {
        public UltraTab Tab { get; internal set; }
    }

    /// <summary>Controls shown on every tab.</summary>
    public class UltraTabSharedControlsPage : Panel
    {
    }

    public class UltraTab
    {
        private string text;
        private bool visible = true;
        private UltraTabPageControl tabPage;

        public UltraTab() { }
        public UltraTab(string key, string text) { Key = key; this.text = text; }

        public string Key { get; set; }
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public Appearance Appearance { get; set; }
        /// <summary>
        /// Enabled, ToolTipText and Appearance are only stored here, so a disabled tab can still be
        /// selected, while Infragistics keeps it from being selected.
        /// </summary>
        public bool Enabled { get; set; } = true;
        public UltraTabControl TabControl { get; internal set; }
        public int Index => TabControl == null ? -1 : TabControl.Tabs.IndexOf(this);
        public bool Selected { get => TabControl != null && TabControl.SelectedTab == this; set { if (value && TabControl != null) TabControl.SelectedTab = this; } }
        public bool Active { get => Selected; set => Selected = value; }

        public string Text
        {
            get => text;
            set { text = value; if (tabPage != null) tabPage.Text = value; }
        }

        public bool Visible
        {
            get => visible;
            set { visible = value; TabControl?.SyncPages(); }
        }

        public UltraTabPageControl TabPage
        {
            get
            {
                if (tabPage == null) { tabPage = new UltraTabPageControl(); tabPage.Tab = this; tabPage.Text = text; }
                return tabPage;
            }
            set { tabPage = value; if (value != null) { value.Tab = this; value.Text = text; } }
        }
    }

    public class UltraTabsCollection : IEnumerable
    {
        private readonly UltraTabControl owner;
        private readonly List<UltraTab> list = new List<UltraTab>();
        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }

        public int Count => list.Count;
        public UltraTab this[int index] => list[index];
        public UltraTab this[string key]
        {
            get
            {
                UltraTab t = list.Find(x => x.Key == key);
                if (t == null) throw new ArgumentException("Key not found: " + key);
                return t;
            }
        }

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public int IndexOf(UltraTab tab) { return list.IndexOf(tab); }
        public UltraTab Add(string key, string text) { UltraTab t = new UltraTab(key, text); Add(t); return t; }
        public void Add(UltraTab tab) { tab.TabControl = owner; list.Add(tab); owner.SyncPages(); }
        public void AddRange(UltraTab[] tabs) { foreach (UltraTab t in tabs) { t.TabControl = owner; list.Add(t); } owner.SyncPages(); }
        public void Remove(UltraTab tab) { list.Remove(tab); owner.SyncPages(); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class UltraTabControl : System.Windows.Forms.TabControl, ISupportInitialize
    {
        private bool initializing;
        private bool syncing;
        private UltraTab previous;

        public UltraTabControl()
        {
            Tabs = new UltraTabsCollection(this);
        }

        public UltraTabsCollection Tabs { get; }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        public Control[] SharedControls { get; set; }
        /// <summary>
        /// Style and TabOrientation are stored without effect in this stub. Tabs are drawn wherever
        /// the standard TabControl's Alignment puts them, where Infragistics would move them to the
        /// side the orientation names.
        /// </summary>
        public UltraTabControlStyle Style { get; set; }
        public Infragistics.Win.UltraWinTabs.TabOrientation TabOrientation { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public Appearance Appearance { get; set; }
        public Appearance ClientAreaAppearance { get; set; }
        public Appearance ActiveTabAppearance { get; set; }
        public Appearance SelectedTabAppearance { get; set; }

        public new UltraTab SelectedTab
        {
            get => (base.SelectedTab as UltraTabPageControl)?.Tab;
            set { if (value != null && value.Visible) base.SelectedTab = value.TabPage; }
        }

        public UltraTab ActiveTab { get => SelectedTab; set => SelectedTab = value; }

        public event SelectedTabChangedEventHandler SelectedTabChanged;
        public event SelectedTabChangedEventHandler ActiveTabChanged;

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; SyncPages(); }

        /// <summary>Shows the pages of the visible tabs, in tab order.</summary>
        internal void SyncPages()
        {
            if (initializing) return;
            syncing = true;
            try
            {
                UltraTab keep = SelectedTab;
                TabPages.Clear();
                foreach (UltraTab t in Tabs)
                    if (t.Visible) TabPages.Add(t.TabPage);
                if (keep != null && keep.Visible) base.SelectedTab = keep.TabPage;
                MoveSharedControls();
            }
            finally { syncing = false; }
        }

        private void MoveSharedControls()
        {
            if (SharedControlsPage == null || base.SelectedTab == null) return;
            Control[] shared = new Control[SharedControlsPage.Controls.Count];
            SharedControlsPage.Controls.CopyTo(shared, 0);
            foreach (Control c in shared) base.SelectedTab.Controls.Add(c);
            SharedControls = shared;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (SharedControls != null && base.SelectedTab != null)
                foreach (Control c in SharedControls) base.SelectedTab.Controls.Add(c);
            if (syncing) return;
            UltraTab current = SelectedTab;
            SelectedTabChangedEventArgs args = new SelectedTabChangedEventArgs(previous, current);
            previous = current;
            SelectedTabChanged?.Invoke(this, args);
            ActiveTabChanged?.Invoke(this, args);
        }
    }
}
