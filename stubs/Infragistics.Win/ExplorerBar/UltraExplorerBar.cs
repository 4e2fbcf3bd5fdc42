// Stand-in for Infragistics.Win.UltraWinExplorerBar (the navigation bar), written from its callers in
// GarroNex: a working replacement over standard WinForms controls. The selected group shows on top
// (its container control, or its items as check buttons); a button per group sits at the bottom.
// Clicking a group button selects it and raises GroupClick; checking an item raises
// ItemCheckStateChanging / ItemCheckStateChanged / ItemClick.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinExplorerBar
{
    public enum UltraExplorerBarViewStyle { Default, Standard, XP, Office2003, VisualStudio2005, Office2007 }
    public enum UltraExplorerBarStyle { Default, ExplorerBar, Listbar, OutlookNavigationPane, Toolbox, VisualStudio2005Toolbox }
    public enum ItemStyle { Default, Button, StateButton, Label, Separator }
    public enum GroupStyle { Default, SmallImagesWithText, LargeImagesWithText, SmallImages, LargeImages, ControlContainer }
    public enum ItemDragStyle { Default, None, Copy, Move }
    public enum StateButtonCheckStyle { Default, ExclusiveWithinGroup, ExclusiveWithinExplorerBar, NonExclusive }
    public enum UltraExplorerBarEventIds { ActiveGroupChanged, ActiveItemChanged, GroupClick, ItemClick, ItemClicked, ItemCheckStateChanging, ItemCheckStateChanged, SelectedGroupChanging, SelectedGroupChanged }

    public delegate void GroupClickEventHandler(object sender, GroupEventArgs e);
    public delegate void GroupEventHandler(object sender, GroupEventArgs e);
    public delegate void ItemClickEventHandler(object sender, ItemEventArgs e);
    public delegate void ItemEventHandler(object sender, ItemEventArgs e);
    public delegate void ItemCheckStateChangingEventHandler(object sender, CancelableItemEventArgs e);
    public delegate void ItemCheckStateChangedEventHandler(object sender, ItemEventArgs e);
    public delegate void CancelableGroupEventHandler(object sender, CancelableGroupEventArgs e);

    public class GroupEventArgs : EventArgs
    {
        public GroupEventArgs(UltraExplorerBarGroup group) { Group = group; }
        public UltraExplorerBarGroup Group { get; }
    }

    public class CancelableGroupEventArgs : CancelEventArgs
    {
        public CancelableGroupEventArgs(UltraExplorerBarGroup group) { Group = group; }
        public UltraExplorerBarGroup Group { get; }
    }

    public class ItemEventArgs : EventArgs
    {
        public ItemEventArgs(UltraExplorerBarItem item) { Item = item; }
        public UltraExplorerBarItem Item { get; }
    }

    public class CancelableItemEventArgs : CancelEventArgs
    {
        public CancelableItemEventArgs(UltraExplorerBarItem item) { Item = item; }
        public UltraExplorerBarItem Item { get; }
    }

    /// <summary>Turns the bar's events off and on around programmatic changes.</summary>
    public class ExplorerBarEventManager
    {
        private readonly HashSet<UltraExplorerBarEventIds> disabled = new HashSet<UltraExplorerBarEventIds>();
        public void SetEnabled(UltraExplorerBarEventIds id, bool enabled) { if (enabled) disabled.Remove(id); else disabled.Add(id); }
        public bool IsEnabled(UltraExplorerBarEventIds id) { return !disabled.Contains(id); }
        public void AllEventsEnabled(bool enabled) { if (enabled) disabled.Clear(); else foreach (UltraExplorerBarEventIds id in Enum.GetValues(typeof(UltraExplorerBarEventIds))) disabled.Add(id); }
    }

    public class AppearancesHolder
    {
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance ItemAppearance { get; set; } = new Appearance();
        public Appearance HotTrackAppearance { get; set; } = new Appearance();
        public Appearance ActiveAppearance { get; set; } = new Appearance();
        public Appearance CheckedAppearance { get; set; } = new Appearance();
        public Appearance EditAppearance { get; set; } = new Appearance();
        public Appearance HeaderHotTrackAppearance { get; set; } = new Appearance();
        public Appearance ActiveHeaderAppearance { get; set; } = new Appearance();
    }

    /// <summary>Settings of a group (or the defaults for all groups); kept as set, Style used for layout.</summary>
    public class GroupSettings
    {
        public GroupStyle Style { get; set; }
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
        /// <summary>
        /// Of a group's settings this stub reads only Style and AllowItemUncheck, so dragging,
        /// dropping, editing, tooltips and container height have no effect here, whereas
        /// Infragistics acts on them.
        /// </summary>
        public DefaultableBoolean AllowDrag { get; set; }
        public DefaultableBoolean AllowEdit { get; set; }
        public DefaultableBoolean AllowItemDrop { get; set; }
        public DefaultableBoolean AllowItemUncheck { get; set; }
        public DefaultableBoolean NavigationAllowHide { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public DefaultableBoolean ShowExpansionIndicator { get; set; }
        public int ContainerHeight { get; set; }
        public int ItemAreaInnerMargins { get; set; }
    }

    /// <summary>Settings of an item (or the defaults for items); kept as set, Style used for checking.</summary>
    public class ItemSettings
    {
        public ItemStyle Style { get; set; }
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
        /// <summary>
        /// Of an item's settings this stub reads only Style, Indent and the image of the small
        /// Appearance; editing, dragging, tooltips and hot tracking have no effect here, whereas
        /// Infragistics acts on them.
        /// </summary>
        public DefaultableBoolean AllowEdit { get; set; }
        public ItemDragStyle AllowDragMove { get; set; }
        public ItemDragStyle AllowDragCopy { get; set; }
        public DefaultableBoolean ReserveImageSpace { get; set; }
        public DefaultableBoolean UseDefaultImage { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public DefaultableBoolean HotTracking { get; set; }
        public int Indent { get; set; }
    }

    public class Margins
    {
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
    }

    /// <summary>Holds the controls of a ControlContainer group.</summary>
    public class UltraExplorerBarContainerControl : Panel
    {
    }

    public class UltraExplorerBarItem
    {
        private bool isChecked;
        private bool visible = true;
        private bool enabled = true;
        private string text;

        public UltraExplorerBarItem() { }
        public UltraExplorerBarItem(string key) { Key = key; }

        public string Key { get; set; }
        public string Text { get => text; set { text = value; Group?.ExplorerBar?.RefreshGroup(Group); } }
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public ItemSettings Settings { get; } = new ItemSettings();
        public UltraExplorerBarGroup Group { get; internal set; }
        public int Index => Group == null ? -1 : Group.Items.IndexOf(this);
        public bool Visible { get => visible; set { visible = value; Group?.ExplorerBar?.RefreshGroup(Group); } }
        public bool Enabled { get => enabled; set { enabled = value; Group?.ExplorerBar?.RefreshGroup(Group); } }
        public bool Active { get; set; }

        /// <summary>Checked state of a state-button item; checking one unchecks the others of the bar's exclusive scope.</summary>
        public bool Checked
        {
            get => isChecked;
            set
            {
                if (isChecked == value) return;
                UltraExplorerBar bar = Group?.ExplorerBar;
                if (bar != null) bar.SetItemChecked(this, value, false);
                else isChecked = value;
            }
        }

        internal void SetCheckedCore(bool value) { isChecked = value; }
        public ItemStyle ResolvedStyle => Settings.Style != ItemStyle.Default ? Settings.Style : Group?.ItemSettings.Style ?? ItemStyle.Default;
    }

    public class ItemsCollection : IEnumerable<UltraExplorerBarItem>
    {
        private readonly UltraExplorerBarGroup group;
        private readonly List<UltraExplorerBarItem> list = new List<UltraExplorerBarItem>();
        internal ItemsCollection(UltraExplorerBarGroup group) { this.group = group; }

        public int Count => list.Count;
        public UltraExplorerBarItem this[int index] => list[index];
        public UltraExplorerBarItem this[string key]
        {
            get
            {
                UltraExplorerBarItem i = list.Find(x => x.Key == key);
                if (i == null) throw new ArgumentException("Key not found: " + key);
                return i;
            }
        }

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public int IndexOf(UltraExplorerBarItem item) { return list.IndexOf(item); }
        public UltraExplorerBarItem Add(string key) { return Add(key, key); }
        public UltraExplorerBarItem Add(string key, string text) { UltraExplorerBarItem i = new UltraExplorerBarItem(key) { Text = text }; Add(i); return i; }
        public void Add(UltraExplorerBarItem item) { item.Group = group; list.Add(item); Changed(); }
        public void AddRange(UltraExplorerBarItem[] items) { foreach (UltraExplorerBarItem i in items) { i.Group = group; list.Add(i); } Changed(); }
        public void Insert(int index, UltraExplorerBarItem item) { item.Group = group; list.Insert(index, item); Changed(); }
        public void Remove(UltraExplorerBarItem item) { list.Remove(item); Changed(); }
        public void RemoveAt(int index) { list.RemoveAt(index); Changed(); }
        public void Clear() { list.Clear(); Changed(); }
        public IEnumerator<UltraExplorerBarItem> GetEnumerator() { return ((IEnumerable<UltraExplorerBarItem>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        private void Changed() { group.ExplorerBar?.RefreshGroup(group); }
    }

    public class UltraExplorerBarGroup
    {
        private string text;
        private bool visible = true;
        private UltraExplorerBarContainerControl container;

        public UltraExplorerBarGroup() { Items = new ItemsCollection(this); }
        public UltraExplorerBarGroup(string key) : this() { Key = key; }

        public string Key { get; set; }
        public string Text { get => text; set { text = value; ExplorerBar?.RefreshButtons(); } }
        public object Tag { get; set; }
        public string ToolTipText { get; set; }
        public ItemsCollection Items { get; }
        public GroupSettings Settings { get; } = new GroupSettings();
        public ItemSettings ItemSettings { get; } = new ItemSettings();
        public UltraExplorerBar ExplorerBar { get; internal set; }
        public int Index => ExplorerBar == null ? -1 : ExplorerBar.Groups.IndexOf(this);
        /// <summary>
        /// Enabled and Expanded are only stored here: a disabled group's button can still be
        /// clicked and selected, and no group collapses, whereas Infragistics acts on both.
        /// </summary>
        public bool Enabled { get; set; } = true;
        public bool Expanded { get; set; } = true;
        public bool Selected { get => ExplorerBar != null && ExplorerBar.SelectedGroup == this; set { if (value && ExplorerBar != null) ExplorerBar.SelectedGroup = this; } }
        public bool Active { get => Selected; set => Selected = value; }
        public bool Visible { get => visible; set { visible = value; ExplorerBar?.RefreshButtons(); } }

        public UltraExplorerBarContainerControl Container
        {
            get => container;
            set { container = value; if (value != null && Settings.Style == GroupStyle.Default) Settings.Style = GroupStyle.ControlContainer; }
        }

        public UltraExplorerBarItem CheckedItem
        {
            get { foreach (UltraExplorerBarItem i in Items) if (i.Checked) return i; return null; }
        }
    }

    public class GroupsCollection : IEnumerable<UltraExplorerBarGroup>
    {
        private readonly UltraExplorerBar bar;
        private readonly List<UltraExplorerBarGroup> list = new List<UltraExplorerBarGroup>();
        internal GroupsCollection(UltraExplorerBar bar) { this.bar = bar; }

        public int Count => list.Count;
        public UltraExplorerBarGroup this[int index] => list[index];
        public UltraExplorerBarGroup this[string key]
        {
            get
            {
                UltraExplorerBarGroup g = list.Find(x => x.Key == key);
                if (g == null) throw new ArgumentException("Key not found: " + key);
                return g;
            }
        }

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public int IndexOf(UltraExplorerBarGroup group) { return list.IndexOf(group); }
        public UltraExplorerBarGroup Add(string key) { return Add(key, key); }
        public UltraExplorerBarGroup Add(string key, string text) { UltraExplorerBarGroup g = new UltraExplorerBarGroup(key) { Text = text }; Add(g); return g; }
        public void Add(UltraExplorerBarGroup group) { group.ExplorerBar = bar; list.Add(group); bar.RefreshButtons(); }
        public void AddRange(UltraExplorerBarGroup[] groups) { foreach (UltraExplorerBarGroup g in groups) { g.ExplorerBar = bar; list.Add(g); } bar.RefreshButtons(); }
        public void Remove(UltraExplorerBarGroup group) { list.Remove(group); bar.RefreshButtons(); }
        public void Clear() { list.Clear(); bar.RefreshButtons(); }
        public IEnumerator<UltraExplorerBarGroup> GetEnumerator() { return ((IEnumerable<UltraExplorerBarGroup>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class UltraExplorerBar : UserControl, ISupportInitialize
    {
        private readonly Label header = new Label();
        private readonly Panel content = new Panel();
        private readonly FlowLayoutPanel itemsPanel = new FlowLayoutPanel();
        private readonly Panel buttonsPanel = new Panel();
        private UltraExplorerBarGroup selectedGroup;
        private bool initializing;

        public UltraExplorerBar()
        {
            Groups = new GroupsCollection(this);
            header.Dock = DockStyle.Top;
            header.Height = 24;
            header.TextAlign = ContentAlignment.MiddleLeft;
            header.Font = new Font(Font, FontStyle.Bold);
            content.Dock = DockStyle.Fill;
            itemsPanel.Dock = DockStyle.Fill;
            itemsPanel.FlowDirection = FlowDirection.TopDown;
            itemsPanel.WrapContents = false;
            itemsPanel.AutoScroll = true;
            buttonsPanel.Dock = DockStyle.Bottom;
            itemsPanel.Resize += (s, e) => { foreach (Control c in itemsPanel.Controls) c.Width = Math.Max(60, itemsPanel.ClientSize.Width - 8 - c.Margin.Left + 4); };
            base.Controls.Add(content);
            base.Controls.Add(buttonsPanel);
            base.Controls.Add(header);
        }

        public GroupsCollection Groups { get; }
        public GroupSettings GroupSettings { get; } = new GroupSettings();
        public ItemSettings ItemSettings { get; } = new ItemSettings();
        public ExplorerBarEventManager EventManager { get; } = new ExplorerBarEventManager();
        public Margins Margins { get; } = new Margins();
        /// <summary>
        /// ViewStyle, Style, UseOsThemes and UseFlatMode are only stored and never read in this
        /// stub, whereas in Infragistics they set how the bar is drawn and laid out.
        /// </summary>
        public UltraExplorerBarViewStyle ViewStyle { get; set; }
        public UltraExplorerBarStyle Style { get; set; }
        public StateButtonCheckStyle StateButtonCheckStyle { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public DefaultableBoolean UseLargeGroupHeaderImages { get; set; }
        public bool ShowDefaultContextMenu { get; set; }
        public string SettingsKey { get; set; }
        public object ImageListSmall { get; set; }
        public object ImageListLarge { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public int NavigationMaxGroupHeaders { get; set; } = -1;
        public bool ShowGroupHeader { get; set; } = true;

        public event GroupClickEventHandler GroupClick;
        public event GroupEventHandler SelectedGroupChanged;
        public event GroupEventHandler ActiveGroupChanged;
        public event CancelableGroupEventHandler SelectedGroupChanging;
        public event ItemClickEventHandler ItemClick;
        public event ItemCheckStateChangingEventHandler ItemCheckStateChanging;
        public event ItemCheckStateChangedEventHandler ItemCheckStateChanged;

        public UltraExplorerBarGroup ActiveGroup { get => SelectedGroup; set => SelectedGroup = value; }

        public UltraExplorerBarItem ActiveItem
        {
            get { return selectedGroup?.CheckedItem; }
            set { if (value != null) value.Checked = true; }
        }

        /// <summary>The group shown in the content area.</summary>
        public UltraExplorerBarGroup SelectedGroup
        {
            get => selectedGroup;
            set
            {
                if (selectedGroup == value) return;
                if (value != null && Enabled(UltraExplorerBarEventIds.SelectedGroupChanging))
                {
                    CancelableGroupEventArgs c = new CancelableGroupEventArgs(value);
                    SelectedGroupChanging?.Invoke(this, c);
                    if (c.Cancel) return;
                }
                selectedGroup = value;
                ShowGroup();
                if (value != null)
                {
                    if (Enabled(UltraExplorerBarEventIds.SelectedGroupChanged)) SelectedGroupChanged?.Invoke(this, new GroupEventArgs(value));
                    if (Enabled(UltraExplorerBarEventIds.ActiveGroupChanged)) ActiveGroupChanged?.Invoke(this, new GroupEventArgs(value));
                }
            }
        }

        private bool Enabled(UltraExplorerBarEventIds id) { return EventManager.IsEnabled(id); }

        public void BeginInit() { initializing = true; }

        public void EndInit()
        {
            initializing = false;
            // Container controls are added to the bar by the designer; they live in the content area.
            foreach (UltraExplorerBarGroup g in Groups)
                if (g.Container != null) g.Container.Visible = false;
            if (selectedGroup == null)
                foreach (UltraExplorerBarGroup g in Groups)
                    if (g.Visible) { selectedGroup = g; break; }
            RefreshButtons();
            ShowGroup();
        }

        internal void RefreshButtons()
        {
            if (initializing) return;
            buttonsPanel.SuspendLayout();
            foreach (Control c in buttonsPanel.Controls) c.Dispose();
            buttonsPanel.Controls.Clear();
            int y = 0;
            List<UltraExplorerBarGroup> visible = new List<UltraExplorerBarGroup>();
            foreach (UltraExplorerBarGroup g in Groups) if (g.Visible) visible.Add(g);
            for (int i = visible.Count - 1; i >= 0; i--)
            {
                UltraExplorerBarGroup g = visible[i];
                Button b = new Button();
                b.Text = g.Text ?? g.Key;
                b.Tag = g;
                b.Dock = DockStyle.Top;
                b.Height = 26;
                b.TextAlign = ContentAlignment.MiddleLeft;
                b.ImageAlign = ContentAlignment.MiddleLeft;
                b.TextImageRelation = TextImageRelation.ImageBeforeText;
                // Group buttons take only the image of HeaderAppearance or Appearance from the
                // small appearances; the colors, fonts, hot-track and active appearances are not
                // applied here, whereas Infragistics draws with them.
                b.Image = ImageOf(g.Settings.AppearancesSmall.HeaderAppearance) ?? ImageOf(g.Settings.AppearancesSmall.Appearance);
                b.Font = g == selectedGroup ? new Font(Font, FontStyle.Bold) : Font;
                b.Click += (s, e) => OnGroupButtonClick(g);
                buttonsPanel.Controls.Add(b);
                y += b.Height;
            }
            buttonsPanel.Height = y;
            buttonsPanel.ResumeLayout();
            header.Text = selectedGroup?.Text ?? "";
        }

        private Image ImageOf(Appearance a)
        {
            if (a == null) return null;
            if (a.Image is Image i) return i;
            return a.GetImage(ImageListSmall as ImageList);
        }

        private void OnGroupButtonClick(UltraExplorerBarGroup g)
        {
            SelectedGroup = g;
            if (selectedGroup == g && Enabled(UltraExplorerBarEventIds.GroupClick))
                GroupClick?.Invoke(this, new GroupEventArgs(g));
        }

        private void ShowGroup()
        {
            if (initializing) return;
            content.SuspendLayout();
            foreach (Control c in content.Controls) if (c is UltraExplorerBarContainerControl) c.Visible = false;
            content.Controls.Remove(itemsPanel);
            UltraExplorerBarGroup g = selectedGroup;
            if (g != null && g.Container != null && g.Settings.Style == GroupStyle.ControlContainer)
            {
                if (g.Container.Parent != content) content.Controls.Add(g.Container);
                g.Container.Dock = DockStyle.Fill;
                g.Container.Visible = true;
            }
            else
            {
                content.Controls.Add(itemsPanel);
                FillItems(g);
            }
            content.ResumeLayout();
            RefreshButtons();
        }

        internal void RefreshGroup(UltraExplorerBarGroup g)
        {
            if (!initializing && g == selectedGroup && (g.Container == null || g.Settings.Style != GroupStyle.ControlContainer)) FillItems(g);
        }

        private void FillItems(UltraExplorerBarGroup g)
        {
            itemsPanel.SuspendLayout();
            foreach (Control c in itemsPanel.Controls) c.Dispose();
            itemsPanel.Controls.Clear();
            if (g != null)
                foreach (UltraExplorerBarItem item in g.Items)
                {
                    if (!item.Visible) continue;
                    CheckBox cb = new CheckBox();
                    cb.Appearance = System.Windows.Forms.Appearance.Button;
                    cb.FlatStyle = FlatStyle.Flat;
                    cb.FlatAppearance.BorderSize = 0;
                    cb.AutoCheck = false;
                    cb.Text = item.Text ?? item.Key;
                    cb.Image = ImageOf(item.Settings.AppearancesSmall.Appearance);
                    cb.TextImageRelation = TextImageRelation.ImageBeforeText;
                    cb.ImageAlign = ContentAlignment.MiddleLeft;
                    cb.TextAlign = ContentAlignment.MiddleLeft;
                    cb.Width = Math.Max(60, itemsPanel.ClientSize.Width - 8);
                    cb.Margin = new Padding(4 + item.Settings.Indent, 1, 4, 1);
                    cb.Checked = item.Checked;
                    cb.Enabled = item.Enabled;
                    cb.Tag = item;
                    UltraExplorerBarItem it = item;
                    cb.Click += (s, e) => OnItemClick(it);
                    itemsPanel.Controls.Add(cb);
                }
            itemsPanel.ResumeLayout();
        }

        private void OnItemClick(UltraExplorerBarItem item)
        {
            if (item.ResolvedStyle == ItemStyle.StateButton)
            {
                bool allowUncheck = item.Group.Settings.AllowItemUncheck == DefaultableBoolean.True || GroupSettings.AllowItemUncheck == DefaultableBoolean.True;
                if (!item.Checked) SetItemChecked(item, true, true);
                else if (allowUncheck) SetItemChecked(item, false, true);
            }
            if (Enabled(UltraExplorerBarEventIds.ItemClick) && Enabled(UltraExplorerBarEventIds.ItemClicked))
                ItemClick?.Invoke(this, new ItemEventArgs(item));
        }

        /// <summary>Checks or unchecks an item, raising the check-state events and keeping the exclusive scope.</summary>
        internal void SetItemChecked(UltraExplorerBarItem item, bool value, bool byUser)
        {
            if (item.Checked == value) return;
            if (Enabled(UltraExplorerBarEventIds.ItemCheckStateChanging))
            {
                CancelableItemEventArgs c = new CancelableItemEventArgs(item);
                ItemCheckStateChanging?.Invoke(this, c);
                if (c.Cancel) { RefreshGroup(item.Group); return; }
            }
            List<UltraExplorerBarItem> unchecked_ = new List<UltraExplorerBarItem>();
            if (value && StateButtonCheckStyle != StateButtonCheckStyle.NonExclusive)
            {
                IEnumerable scope = StateButtonCheckStyle == StateButtonCheckStyle.ExclusiveWithinGroup ? (IEnumerable)new[] { item.Group } : Groups;
                foreach (UltraExplorerBarGroup g in scope)
                    foreach (UltraExplorerBarItem other in g.Items)
                        if (other != item && other.Checked) { other.SetCheckedCore(false); unchecked_.Add(other); }
            }
            item.SetCheckedCore(value);
            RefreshGroup(item.Group);
            if (Enabled(UltraExplorerBarEventIds.ItemCheckStateChanged))
            {
                foreach (UltraExplorerBarItem other in unchecked_) ItemCheckStateChanged?.Invoke(this, new ItemEventArgs(other));
                ItemCheckStateChanged?.Invoke(this, new ItemEventArgs(item));
            }
        }

        /// <summary>Saves which groups are visible, the selected group and the checked items.</summary>
        public void SaveAsBinary(Stream stream)
        {
            // The stub writes only the selected group's key and, per group, its key, visibility
            // and checked item key, in its own format, and it reads back only that format. The
            // Infragistics control saves its whole layout, including settings and appearances.
            BinaryWriter w = new BinaryWriter(stream);
            w.Write("ExplorerBarLayout1");
            w.Write(selectedGroup?.Key ?? "");
            w.Write(Groups.Count);
            foreach (UltraExplorerBarGroup g in Groups)
            {
                w.Write(g.Key ?? "");
                w.Write(g.Visible);
                w.Write(g.CheckedItem?.Key ?? "");
            }
            w.Flush();
        }

        public void LoadFromBinary(Stream stream)
        {
            BinaryReader r = new BinaryReader(stream);
            if (r.ReadString() != "ExplorerBarLayout1") throw new InvalidDataException("Not an explorer bar layout");
            string selected = r.ReadString();
            int n = r.ReadInt32();
            for (int i = 0; i < n; i++)
            {
                string key = r.ReadString();
                bool visible = r.ReadBoolean();
                string checkedKey = r.ReadString();
                if (!Groups.Exists(key)) continue;
                UltraExplorerBarGroup g = Groups[key];
                g.Visible = visible;
                if (checkedKey != "" && g.Items.Exists(checkedKey)) g.Items[checkedKey].SetCheckedCore(true);
            }
            if (selected != "" && Groups.Exists(selected)) { selectedGroup = Groups[selected]; ShowGroup(); }
        }

        public void SaveAsBinary(string fileName) { using (FileStream f = File.Create(fileName)) SaveAsBinary(f); }
        public void LoadFromBinary(string fileName) { using (FileStream f = File.OpenRead(fileName)) LoadFromBinary(f); }
    }
}
