// Stand-in for the tools of Infragistics.Win.UltraWinToolbars, written from its callers: each tool
// type makes the ToolStrip item that shows it; SharedProps of a root tool are shared by its instances.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>Holds the Appearance of a tool at one image size.</summary>
    public class AppearancesHolder
    {
        internal SharedProps Owner;
        private Appearance appearance;
        public Appearance Appearance
        {
            get { if (appearance == null) appearance = new Appearance(); return appearance; }
            set { appearance = value; Owner?.Changed(); }
        }
    }

    /// <summary>Properties of a tool shared by all its instances (kept on the root tool).</summary>
    public class SharedProps
    {
        private readonly ToolBase tool;
        private string caption;
        private bool enabled = true;
        private bool visible = true;
        private string toolTipText;
        private Shortcut shortcut;
        internal readonly List<ToolStripItem> Items = new List<ToolStripItem>();

        internal SharedProps(ToolBase tool)
        {
            this.tool = tool;
            AppearancesSmall = new AppearancesHolder { Owner = this };
            AppearancesLarge = new AppearancesHolder { Owner = this };
        }

        public string Caption { get => caption; set { caption = value; Changed(); } }
        public bool Enabled { get => enabled; set { if (enabled == value) return; enabled = value; Changed(); } }
        public bool Visible { get => visible; set { visible = value; Changed(); } }
        public string ToolTipText { get => toolTipText; set { toolTipText = value; Changed(); } }
        /// <summary>
        /// ToolTipTitle is stored, but Apply never reads it, so tooltips here show no title line,
        /// while in Infragistics it is shown as the tooltip's heading.
        /// </summary>
        public string ToolTipTitle { get; set; }
        public Shortcut Shortcut { get => shortcut; set { shortcut = value; Changed(); } }
        public AppearancesHolder AppearancesSmall { get; }
        public AppearancesHolder AppearancesLarge { get; }
        public ToolDisplayStyle DisplayStyle { get; set; }
        public string Category { get; set; }
        public object Tag { get; set; }
        public int Width { get; set; }
        public int MinWidth { get; set; }
        public string AccessibleDescription { get; set; }
        public string AccessibleName { get; set; }
        public string CustomizerCaption { get; set; }
        public string CustomizerDescription { get; set; }
        public bool ShowInCustomizer { get; set; } = true;
        public bool AllowMultipleInstances { get; set; } = true;
        public bool Spring { get; set; }
        public int MergeOrder { get; set; }
        public string StatusText { get; set; }
        public bool IsFirstInGroup { get; set; }

        internal void Changed()
        {
            foreach (ToolStripItem item in Items.ToArray())
            {
                if (item.IsDisposed) { Items.Remove(item); continue; }
                Apply(item);
            }
        }

        internal void Apply(ToolStripItem item)
        {
            ToolBase inst = item.Tag as ToolBase ?? tool;
            UltraToolbarsManager m = inst.ToolbarsManager;
            bool inMenu = item.Owner is ToolStripDropDown || item.OwnerItem != null || item is ToolStripMenuItem;
            if (!(item is ToolStripControlHost))
                item.Text = Caption ?? inst.Key;
            item.Enabled = Enabled && inst.InstanceProps.Enabled;
            item.Available = Visible && inst.InstanceProps.Visible;
            item.ToolTipText = ToolTipText;
            Image img = null;
            if (m != null)
            {
                bool large = !inMenu && m.UseLargeImagesOnToolbar;
                img = m.ResolveImage((large ? AppearancesLarge : AppearancesSmall).Appearance.Image, large)
                      ?? m.ResolveImage((large ? AppearancesSmall : AppearancesLarge).Appearance.Image, !large);
            }
            else if (AppearancesSmall.Appearance.Image is Image i) img = i;
            if (!(item is ToolStripControlHost))
            {
                item.Image = img;
                ToolDisplayStyle ds = inst.InstanceProps.DisplayStyle != ToolDisplayStyle.DefaultForToolType ? inst.InstanceProps.DisplayStyle : DisplayStyle;
                if (inMenu) item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
                else if (ds == ToolDisplayStyle.TextOnlyAlways || ds == ToolDisplayStyle.TextOnlyInMenus || img == null) item.DisplayStyle = ToolStripItemDisplayStyle.Text;
                else if (ds == ToolDisplayStyle.ImageOnlyOnToolbars || ds == ToolDisplayStyle.Image) item.DisplayStyle = ToolStripItemDisplayStyle.Image;
                else item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
                if (ds == ToolDisplayStyle.ImageAndTextOnText || (m != null && m.UseLargeImagesOnToolbar && !inMenu && ds == ToolDisplayStyle.ImageAndText))
                    item.TextImageRelation = TextImageRelation.ImageAboveText;
            }
            if (item is ToolStripMenuItem mi)
            {
                try { mi.ShortcutKeys = (Keys)Shortcut; } catch (Exception) { }
            }
            inst.UpdateItem(item);
        }
    }

    /// <summary>Properties of one placed instance of a tool.</summary>
    public class InstanceProps
    {
        internal ToolBase Tool;
        private bool visible = true;
        private bool enabled = true;
        private bool isFirstInGroup;
        public bool IsFirstInGroup { get => isFirstInGroup; set { isFirstInGroup = value; Tool?.OwnerChanged(); } }
        public bool Visible { get => visible; set { visible = value; Tool?.SharedProps.Changed(); } }
        public bool Enabled { get => enabled; set { enabled = value; Tool?.SharedProps.Changed(); } }
        public string Caption { get; set; }
        public int Width { get; set; }
        public int MinWidth { get; set; }
        public bool RecentlyUsed { get; set; }
        public ToolDisplayStyle DisplayStyle { get; set; }
        public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
        public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
        public bool Spring { get; set; }
    }

    /// <summary>Base of all tools: a key, shared and instance properties, and the item that shows it.</summary>
    public abstract class ToolBase : IDisposable
    {
        private SharedProps sharedProps;
        internal UltraToolbarsManager manager;
        internal bool IsRoot;
        internal object owner;

        protected ToolBase(string key)
        {
            Key = key;
            instanceProps = new InstanceProps { Tool = this };
        }

        private InstanceProps instanceProps;

        public string Key { get; set; }

        /// <summary>The props set on this tool object itself (the designer sets them on root tools).</summary>
        public SharedProps SharedPropsInternal
        {
            get { if (sharedProps == null) sharedProps = new SharedProps(this); return sharedProps; }
        }

        /// <summary>The props shared by all instances: those of the root tool with the same key.</summary>
        public SharedProps SharedProps
        {
            get
            {
                ToolBase root = RootTool;
                return root != null && root != this ? root.SharedProps : SharedPropsInternal;
            }
        }

        public InstanceProps InstanceProps => instanceProps;

        public UltraToolbarsManager ToolbarsManager
        {
            get
            {
                if (manager != null) return manager;
                if (owner is UltraToolbar tb) return tb.ToolbarsManager;
                if (owner is ToolBase t) return t.ToolbarsManager;
                return null;
            }
        }

        /// <summary>The toolbar or popup menu tool this instance is placed on.</summary>
        public object Owner => owner;
        public UltraToolbar OwningToolbar => owner as UltraToolbar ?? (owner as ToolBase)?.OwningToolbar;
        public PopupMenuTool OwningMenu => owner as PopupMenuTool;
        public bool OwnerIsMenu => owner is PopupMenuTool;
        public bool IsRootTool => IsRoot;

        public ToolBase RootTool
        {
            get
            {
                if (IsRoot) return this;
                UltraToolbarsManager m = ToolbarsManager;
                if (m == null || Key == null) return null;
                return m.Tools.Exists(Key) ? m.Tools[Key] : null;
            }
        }

        public bool EnabledResolved => SharedProps.Enabled && InstanceProps.Enabled;
        public bool VisibleResolved => SharedProps.Visible && InstanceProps.Visible;
        public object Tag { get => SharedProps.Tag; set => SharedProps.Tag = value; }

        internal abstract ToolStripItem CreateItem(bool inMenu);
        internal virtual void UpdateItem(ToolStripItem item) { }

        internal void OwnerChanged()
        {
            if (owner is UltraToolbar tb) tb.Changed();
        }

        /// <summary>A new, unplaced instance of the same kind and key.</summary>
        public virtual ToolBase Clone() { return Clone(false); }

        public ToolBase Clone(bool cloneAsInstance)
        {
            ToolBase copy = (ToolBase)MemberwiseClone();
            copy.sharedProps = null;
            copy.owner = null;
            copy.manager = null;
            copy.IsRoot = false;
            copy.instanceProps = new InstanceProps { Tool = copy };
            return copy;
        }

        /// <summary>Raised when this tool object itself is clicked (after the manager's ToolClick).</summary>
        public event ToolClickEventHandler ToolClick;

        protected internal void RaiseClick(ListToolItem listItem = null)
        {
            ToolbarsManager?.OnToolClick(this, listItem);
            ToolBase root = RootTool;
            ToolClickEventArgs e = new ToolClickEventArgs(this, listItem);
            ToolClick?.Invoke(this, e);
            if (root != null && root != this) root.ToolClick?.Invoke(this, e);
        }

        public void Dispose() { }
    }

    public class ButtonTool : ToolBase
    {
        public ButtonTool(string key) : base(key) { }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripItem item = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            item.Click += (s, e) => RaiseClick();
            return item;
        }
    }

    public class StateButtonTool : ToolBase
    {
        private bool isChecked;
        public StateButtonTool(string key) : base(key) { }
        public StateButtonTool(string key, string optionSetKey) : base(key) { OptionSetKey = optionSetKey; }

        public string OptionSetKey { get; set; }
        public StateButtonMenuDisplayStyle MenuDisplayStyle { get; set; }

        /// <summary>Checked state, shared by all instances of the tool; in an option set, checking one unchecks the others.</summary>
        public bool Checked
        {
            get { StateButtonTool root = RootTool as StateButtonTool; return root != null && root != this ? root.Checked : isChecked; }
            set
            {
                StateButtonTool root = RootTool as StateButtonTool;
                if (root != null && root != this) { root.Checked = value; return; }
                if (isChecked == value) return;
                UltraToolbarsManager m = ToolbarsManager;
                if (!value && !string.IsNullOrEmpty(OptionSetKey) && m != null && m.OptionSets[OptionSetKey] is OptionSet os && !os.AllowAllUp)
                    return;
                isChecked = value;
                if (value && !string.IsNullOrEmpty(OptionSetKey) && m != null)
                    foreach (ToolBase t in m.Tools)
                        if (t != this && t is StateButtonTool s && s.OptionSetKey == OptionSetKey) s.Checked = false;
                SharedProps.Changed();
                m?.OnToolValueChanged(this);
            }
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripItem item = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            item.Click += (s, e) => { Checked = !Checked; RaiseClick(); };
            return item;
        }

        internal override void UpdateItem(ToolStripItem item)
        {
            if (item is ToolStripButton b) b.Checked = Checked;
            else if (item is ToolStripMenuItem mi) mi.Checked = Checked;
        }
    }

    public class LabelTool : ToolBase
    {
        public LabelTool(string key) : base(key) { }
        internal override ToolStripItem CreateItem(bool inMenu) { return new ToolStripLabel(); }
    }

    public class TextBoxTool : ToolBase
    {
        private string text;
        public TextBoxTool(string key) : base(key) { }

        public string Text
        {
            get { return text; }
            set { if (text == value) return; text = value; foreach (ToolStripItem i in SharedProps.Items) if (i is ToolStripTextBox tb && tb.Text != value) tb.Text = value; ToolbarsManager?.OnToolValueChanged(this); }
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripTextBox box = new ToolStripTextBox();
            box.Text = text;
            box.TextChanged += (s, e) => Text = box.Text;
            return box;
        }
    }

    public class ComboBoxTool : ToolBase
    {
        private object value;
        private int selectedIndex = -1;
        public ComboBoxTool(string key) : base(key) { }

        public ValueList ValueList { get; set; } = new ValueList();
        public DropDownStyle DropDownStyle { get; set; }
        public bool AutoComplete { get; set; }
        public string Text => SelectedItem?.DisplayText ?? value?.ToString();

        public object Value
        {
            get { return value; }
            set
            {
                this.value = value;
                selectedIndex = -1;
                for (int i = 0; i < ValueList.ValueListItems.Count; i++)
                    if (Equals(ValueList.ValueListItems[i].DataValue, value)) { selectedIndex = i; break; }
                Sync();
                ToolbarsManager?.OnToolValueChanged(this);
            }
        }

        public int SelectedIndex
        {
            get { return selectedIndex; }
            set { Value = value >= 0 && value < ValueList.ValueListItems.Count ? ValueList.ValueListItems[value].DataValue : null; }
        }

        public ValueListItem SelectedItem
        {
            get { return selectedIndex >= 0 && selectedIndex < ValueList.ValueListItems.Count ? ValueList.ValueListItems[selectedIndex] : null; }
            set { Value = value?.DataValue; }
        }

        private void Sync()
        {
            foreach (ToolStripItem i in SharedProps.Items)
                if (i is ToolStripComboBox cb && cb.SelectedIndex != selectedIndex) { Fill(cb); }
        }

        private void Fill(ToolStripComboBox cb)
        {
            cb.Items.Clear();
            foreach (ValueListItem vi in ValueList.ValueListItems) cb.Items.Add(vi.DisplayText ?? Convert.ToString(vi.DataValue));
            cb.SelectedIndex = selectedIndex < cb.Items.Count ? selectedIndex : -1;
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripComboBox cb = new ToolStripComboBox();
            // DropDownStyle is never read, so the box is always a pick-only list; in Infragistics,
            // DropDownStyle can make the combo's text editable.
            cb.DropDownStyle = ComboBoxStyle.DropDownList;
            Fill(cb);
            cb.DropDown += (s, e) => { int keep = selectedIndex; Fill(cb); };
            cb.SelectedIndexChanged += (s, e) => { if (cb.SelectedIndex != selectedIndex) SelectedIndex = cb.SelectedIndex; };
            if (SharedProps.Width > 0) cb.Width = SharedProps.Width;
            return cb;
        }
    }

    public class ControlContainerTool : ToolBase
    {
        private Control control;
        public ControlContainerTool(string key) : base(key) { }

        public string ControlName { get; set; }

        public Control Control
        {
            get
            {
                ControlContainerTool root = RootTool as ControlContainerTool;
                if (root != null && root != this) return root.Control;
                if (control == null && !string.IsNullOrEmpty(ControlName) && ToolbarsManager?.DockWithinContainer is Control c)
                {
                    Control[] found = c.Controls.Find(ControlName, true);
                    if (found.Length > 0) control = found[0];
                }
                return control;
            }
            set { control = value; }
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            Control c = Control;
            if (c == null) return null;
            c.Parent?.Controls.Remove(c);
            c.Visible = true;
            return new ToolStripControlHost(c);
        }
    }

    /// <summary>A drop-down menu of tools (also the popup shown by SetContextMenuUltra / ShowPopup).</summary>
    public class PopupMenuTool : ToolBase
    {
        public PopupMenuTool(string key) : base(key) { Tools = new ToolsCollection(this); }

        public ToolsCollection Tools { get; }
        public ToolbarSettings Settings { get; } = new ToolbarSettings();
        /// <summary>
        /// This is a bool that nothing reads, so the arrow always looks the same; in Infragistics,
        /// DropDownArrowStyle is an enum that chooses how the drop-down arrow is drawn.
        /// </summary>
        public bool DropDownArrowStyle { get; set; }
        public bool IsOpen { get; private set; }

        private PopupMenuTool Definition => (RootTool as PopupMenuTool) ?? this;

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripDropDownItem item = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            item.DropDownItems.Add(new ToolStripSeparator()); // keeps the arrow until first opened
            item.DropDownOpening += (s, e) => { IsOpen = true; ToolbarsManager?.FillDropDown(Definition, item.DropDownItems); };
            item.DropDownClosed += (s, e) => { IsOpen = false; ToolbarsManager?.OnAfterToolCloseup(this); };
            return item;
        }

        public void ShowPopup() { ShowPopup(Cursor.Position); }
        public void ShowPopup(Control owner) { ShowPopup(Cursor.Position); }

        public void ShowPopup(Point screenPoint)
        {
            UltraToolbarsManager m = ToolbarsManager;
            if (m == null) return;
            ContextMenuStrip menu = m.CreateContextMenu(Definition);
            menu.Closed += (s, e) => menu.BeginInvoke((MethodInvoker)menu.Dispose);
            menu.Show(screenPoint);
        }

        /// <summary>
        /// The body is empty, so a menu opened by ShowPopup or by its drop-down stays open after
        /// this call; in Infragistics, ClosePopup closes the tool's open popup.
        /// </summary>
        public void ClosePopup() { }
    }

    public class ListToolItem
    {
        public ListToolItem() { }
        public ListToolItem(string key) { Key = key; }
        public ListToolItem(string key, string text) { Key = key; Text = text; }
        public ListToolItem(string key, string text, bool isFirstInGroup) { Key = key; Text = text; IsFirstInGroup = isFirstInGroup; }

        public string Key { get; set; }
        public string Text { get; set; }
        public object Tag { get; set; }
        public bool IsFirstInGroup { get; set; }
        public bool Checked { get; set; }
        public Appearance Appearance { get; set; }
        public int Index { get; internal set; } = -1;
    }

    public class ListToolItemsCollection : IEnumerable
    {
        private readonly List<ListToolItem> list = new List<ListToolItem>();
        public int Count => list.Count;
        public ListToolItem this[int index] => list[index];
        public ListToolItem this[string key] => list.Find(i => i.Key == key);
        public ListToolItem Add(ListToolItem item) { list.Add(item); Reindex(); return item; }
        public ListToolItem Add(string key, string text) { return Add(new ListToolItem(key, text)); }
        public ListToolItem Add(string key, string text, bool isFirstInGroup) { return Add(new ListToolItem(key, text, isFirstInGroup)); }
        public void AddRange(ListToolItem[] items) { list.AddRange(items); Reindex(); }
        public ListToolItem Insert(int index, string key, string text) { ListToolItem i = new ListToolItem(key, text); list.Insert(index, i); Reindex(); return i; }
        public ListToolItem Insert(int index, string key, string text, bool isFirstInGroup) { ListToolItem i = new ListToolItem(key, text, isFirstInGroup); list.Insert(index, i); Reindex(); return i; }
        public bool Exists(string key) { return this[key] != null; }
        public void Remove(ListToolItem item) { list.Remove(item); Reindex(); }
        public void RemoveAt(int index) { list.RemoveAt(index); Reindex(); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
        private void Reindex() { for (int i = 0; i < list.Count; i++) list[i].Index = i; }
    }

    /// <summary>A list of items shown in a menu; clicking one raises ToolClick with it as ListToolItem.</summary>
    public class ListTool : ToolBase
    {
        private ListToolItemsCollection items = new ListToolItemsCollection();
        private ListToolItem selectedItem;
        public ListTool(string key) : base(key) { }

        private ListTool Definition => (RootTool as ListTool) ?? this;
        public ListToolItemsCollection ListToolItems => Definition.items;
        public ListToolItemsCollection ListToolItemsInternal => items;
        public bool DisplayCheckmark { get; set; } = true;
        /// <summary>
        /// This value is stored but never read, so every list item is always added; in Infragistics
        /// it limits how many list items are shown at once.
        /// </summary>
        public int MaxItemsToDisplay { get; set; }

        public ListToolItem SelectedItem
        {
            get { return Definition.selectedItem; }
            set { Definition.selectedItem = value; }
        }

        public int SelectedItemIndex
        {
            get { return SelectedItem == null ? -1 : SelectedItem.Index; }
            set { SelectedItem = value >= 0 && value < ListToolItems.Count ? ListToolItems[value] : null; }
        }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            // On a toolbar the list shows as a drop-down of its items.
            ToolStripDropDownButton b = new ToolStripDropDownButton();
            b.DropDownItems.Add(new ToolStripSeparator());
            b.DropDownOpening += (s, e) =>
            {
                UltraToolbarsManager.ClearItems(b.DropDownItems);
                ToolbarsManager?.AddItems(b.DropDownItems, this, true);
            };
            return b;
        }
    }

    public class MdiWindowListTool : ToolBase
    {
        public MdiWindowListTool(string key) : base(key) { }

        internal override ToolStripItem CreateItem(bool inMenu)
        {
            ToolStripMenuItem item = new ToolStripMenuItem();
            item.DropDownItems.Add(new ToolStripSeparator());
            item.DropDownOpening += (s, e) =>
            {
                item.DropDownItems.Clear();
                if (ToolbarsManager?.DockWithinContainer is Form f)
                    foreach (Form child in f.MdiChildren)
                    {
                        Form c = child;
                        item.DropDownItems.Add(new ToolStripMenuItem(c.Text, null, (s2, e2) => c.Activate()) { Checked = c == f.ActiveMdiChild });
                    }
            };
            return item;
        }
    }

    /// <summary>A list of tools keyed by tool key.</summary>
    public abstract class ToolsCollectionBase : IEnumerable<ToolBase>
    {
        private readonly object owner;
        protected readonly List<ToolBase> list = new List<ToolBase>();

        internal ToolsCollectionBase(object owner) { this.owner = owner; }

        public int Count => list.Count;
        public ToolBase this[int index] => list[index];
        public ToolBase this[string key]
        {
            get
            {
                ToolBase t = list.Find(x => x.Key == key);
                if (t == null) throw new KeyNotFoundException(key);
                return t;
            }
        }

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public bool Contains(ToolBase tool) { return list.Contains(tool); }
        public int IndexOf(ToolBase tool) { return list.IndexOf(tool); }
        public int IndexOf(string key) { return list.FindIndex(x => x.Key == key); }

        protected virtual void Adopt(ToolBase tool) { tool.owner = owner; }

        public virtual int Add(ToolBase tool) { Adopt(tool); list.Add(tool); Changed(); return list.Count - 1; }

        public void AddRange(ToolBase[] tools)
        {
            foreach (ToolBase t in tools) { Adopt(t); list.Add(t); }
            Changed();
        }

        /// <summary>Places a new instance of the root tool with this key.</summary>
        public ToolBase AddTool(string key) { return InsertTool(list.Count, key); }

        public ToolBase InsertTool(int index, string key)
        {
            UltraToolbarsManager m = (owner as UltraToolbar)?.ToolbarsManager ?? (owner as ToolBase)?.ToolbarsManager;
            if (m == null || !m.Tools.Exists(key)) throw new ArgumentException("No root tool with key " + key);
            ToolBase inst = m.Tools[key].Clone(true);
            Adopt(inst);
            list.Insert(Math.Min(index, list.Count), inst);
            Changed();
            return inst;
        }

        public void AddToolRange(string[] keys) { foreach (string k in keys) AddTool(k); }
        public void Insert(int index, ToolBase tool) { Adopt(tool); list.Insert(index, tool); Changed(); }
        public void Remove(ToolBase tool) { list.Remove(tool); Changed(); }
        public void Remove(string key) { list.RemoveAll(x => x.Key == key); Changed(); }
        public void RemoveAt(int index) { list.RemoveAt(index); Changed(); }
        public virtual void Clear() { list.Clear(); Changed(); }
        public ToolsCollection.ToolEnumerator GetEnumerator() { return new ToolsCollection.ToolEnumerator(list.ToArray()); }
        IEnumerator<ToolBase> IEnumerable<ToolBase>.GetEnumerator() { return GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        protected virtual void Changed() { (owner as UltraToolbar)?.Changed(); }
    }

    /// <summary>Tools placed on a toolbar or popup menu (instances).</summary>
    public class ToolsCollection : ToolsCollectionBase
    {
        internal ToolsCollection(object owner) : base(owner) { }

        /// <summary>Walks a snapshot of the tools, so the collection may change meanwhile.</summary>
        public class ToolEnumerator : IEnumerator<ToolBase>
        {
            private readonly ToolBase[] tools;
            private int index = -1;
            internal ToolEnumerator(ToolBase[] tools) { this.tools = tools; }
            public ToolBase Current => tools[index];
            object IEnumerator.Current => Current;
            public bool MoveNext() { return ++index < tools.Length; }
            public void Reset() { index = -1; }
            public void Dispose() { }
        }
    }

    /// <summary>The manager's tool definitions.</summary>
    public class RootToolsCollection : ToolsCollectionBase
    {
        private readonly UltraToolbarsManager manager;
        internal RootToolsCollection(UltraToolbarsManager manager) : base(manager) { this.manager = manager; }

        protected override void Adopt(ToolBase tool)
        {
            tool.manager = manager;
            tool.IsRoot = true;
            tool.owner = null;
        }

        protected override void Changed()
        {
            // Instances placed before their root tool was defined take its props now.
            foreach (UltraToolbar tb in manager.Toolbars) manager.ToolbarChanged(tb);
        }
    }
}
