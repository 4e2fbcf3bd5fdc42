// Stand-in for Infragistics.Win.UltraWinToolbars (toolbars and menus), written from its callers in
// GarroNex and its plug-ins: a working replacement over ToolStrip / MenuStrip / ContextMenuStrip.
// Tools are defined once in the manager's Tools (root tools, SharedProps) and placed as instances
// on toolbars and popup menus; clicks raise ToolClick with the clicked instance.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
    /// <summary>
    /// Keeps tools, toolbars and option sets in collections owned by one manager, and shows each
    /// toolbar as a WinForms ToolStrip, or as a MenuStrip for the main menu bar, docked in the
    /// container or in the dock area panel on its side. Building waits until a container is set and
    /// every BeginInit or BeginUpdate call has been balanced; after that, a changed toolbar is
    /// rebuilt on its own. Popup menu tools fill their drop-downs when opened, raising
    /// BeforeToolDropdown first, and clicks reach ToolClick through OnToolClick.
    /// </summary>
    public enum DockedPosition { Top, Bottom, Left, Right, Floating }
    public enum ToolDisplayStyle { DefaultForToolType, ImageOnlyOnToolbars, TextOnlyAlways, TextOnlyInMenus, ImageAndText, ImageAndTextOnText, ImageAndTextOnRight, Image }
    public enum StateButtonMenuDisplayStyle { DisplayCheckmark, DisplayToolImage }
    public enum ToolbarStyle { Default, Office2000, OfficeXP, Office2003, VisualStudio2005, Office2007, Office }
    public enum MenuAnimationStyle { None, Random, Unfold, Slide, Fade, SystemSettings }

    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);
    public delegate void ToolEventHandler(object sender, ToolEventArgs e);
    public delegate void BeforeToolDropdownEventHandler(object sender, BeforeToolDropdownEventArgs e);
    public delegate void BeforeDisplayCustomizeDialogEventHandler(object sender, BeforeDisplayCustomizeDialogEventArgs e);

    public class ToolEventArgs : EventArgs
    {
        public ToolEventArgs(ToolBase tool) { Tool = tool; }
        public ToolBase Tool { get; }
    }

    public class ToolClickEventArgs : ToolEventArgs
    {
        public ToolClickEventArgs(ToolBase tool, ListToolItem listToolItem) : base(tool) { ListToolItem = listToolItem; }
        public ListToolItem ListToolItem { get; }
    }

    public class BeforeToolDropdownEventArgs : ToolEventArgs
    {
        public BeforeToolDropdownEventArgs(ToolBase tool) : base(tool) { }
        public bool Cancel { get; set; }
    }

    public class BeforeDisplayCustomizeDialogEventArgs : CancelEventArgs
    {
        public BeforeDisplayCustomizeDialogEventArgs(Form customizerForm) { CustomizerForm = customizerForm; }
        public Form CustomizerForm { get; }
    }

    /// <summary>Settings shared by the manager and each toolbar; kept as set.</summary>
    public class ToolbarSettings
    {
        /// <summary>
        /// BuildToolbar and LayoutDockAreas read none of these settings, whereas in Infragistics
        /// they allow or forbid customizing, floating, hiding, tooltips and docking on each side.
        /// </summary>
        public DefaultableBoolean AllowCustomize { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowHiding { get; set; }
        public DefaultableBoolean AllowDockLeft { get; set; }
        public DefaultableBoolean AllowDockRight { get; set; }
        public DefaultableBoolean AllowDockTop { get; set; }
        public DefaultableBoolean AllowDockBottom { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public DefaultableBoolean IsSideStripVisible { get; set; }
        public int SideStripWidth { get; set; }
        public string SideStripText { get; set; }
        public Appearance SideStripAppearance { get; set; }
        public ToolDisplayStyle ToolDisplayStyle { get; set; }
        public Appearance DockedAppearance { get; set; }
        public Appearance ToolAppearance { get; set; }
    }

    public class OptionSet
    {
        public OptionSet(string key) { Key = key; }
        public string Key { get; }
        public bool AllowAllUp { get; set; } = true;
        internal UltraToolbarsManager Manager;
        public StateButtonTool SelectedTool
        {
            get
            {
                if (Manager == null) return null;
                foreach (ToolBase t in Manager.Tools)
                    if (t is StateButtonTool s && s.OptionSetKey == Key && s.Checked) return s;
                return null;
            }
        }
    }

    public class OptionSetCollection : IEnumerable
    {
        private readonly UltraToolbarsManager manager;
        private readonly List<OptionSet> list = new List<OptionSet>();
        internal OptionSetCollection(UltraToolbarsManager manager) { this.manager = manager; }
        public OptionSet Add(OptionSet set) { set.Manager = manager; list.Add(set); return set; }
        public OptionSet Add(string key) { return Add(new OptionSet(key)); }
        public void Add(string key, bool allowAllUp) { Add(new OptionSet(key)).AllowAllUp = allowAllUp; }
        public void AddRange(OptionSet[] sets) { foreach (OptionSet s in sets) Add(s); }
        public bool Exists(string key) { return this[key] != null; }
        public int Count => list.Count;
        public OptionSet this[int index] => list[index];
        public OptionSet this[string key] => list.Find(s => s.Key == key);
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>
    /// The component that owns the tools and toolbars of a form and shows them as ToolStrips
    /// (main menu bar as a MenuStrip) docked in the form or its UltraToolbarsDockAreas.
    /// </summary>
    public class UltraToolbarsManager : Component, ISupportInitialize
    {
        private Control dockWithinContainer;
        private int initCount;
        private bool built;
        private readonly Dictionary<UltraToolbar, ToolStrip> strips = new Dictionary<UltraToolbar, ToolStrip>();

        public UltraToolbarsManager()
        {
            Tools = new RootToolsCollection(this);
            Toolbars = new ToolbarsCollection(this);
            OptionSets = new OptionSetCollection(this);
        }

        public UltraToolbarsManager(IContainer container) : this() { container?.Add(this); }

        public RootToolsCollection Tools { get; }
        public ToolbarsCollection Toolbars { get; }
        public OptionSetCollection OptionSets { get; }
        public ToolbarSettings ToolbarSettings { get; } = new ToolbarSettings();
        public ToolbarSettings MenuSettings { get; } = new ToolbarSettings();
        public int DesignerFlags { get; set; }
        public Type DockWithinContainerBaseType { get; set; }
        /// <summary>
        /// Nothing in this class merges toolbars with ActiveMdiChildManager, unlike Infragistics,
        /// where a mergeable MDI child manager's tools merge into the parent's toolbars.
        /// </summary>
        public bool MdiMergeable { get; set; }
        /// <summary>The manager of the MDI child whose tools merge into this one (null: none).</summary>
        public UltraToolbarsManager ActiveMdiChildManager { get; set; }
        public string SettingsKey { get; set; }
        public int ShowFullMenusDelay { get; set; }
        public bool UseLargeImagesOnToolbar { get; set; }
        public bool UseLargeImagesOnMenu { get; set; }
        public bool ShowQuickCustomizeButton { get; set; }
        public bool ShowShortcutsInToolTips { get; set; }
        public DefaultableBoolean AlwaysShowMenusExpanded { get; set; }
        public DefaultableBoolean ShowToolTips { get; set; }
        public bool RuntimeCustomizationOptions { get; set; }
        public ToolbarStyle Style { get; set; }
        public MenuAnimationStyle MenuAnimationStyle { get; set; }
        public object ImageListSmall { get; set; }
        public object ImageListLarge { get; set; }
        public Size ImageSizeSmall { get; set; } = new Size(16, 16);
        public Size ImageSizeLarge { get; set; } = new Size(32, 32);
        public Appearance Appearance { get; set; }
        public Appearance MenuAppearance { get; set; }
        public Appearance ToolbarAppearance { get; set; }
        public bool Enabled { get; set; } = true;
        public DefaultableBoolean UseOsThemes { get; set; }
        public MiniToolbar MiniToolbar { get; } = new MiniToolbar();

        /// <summary>Hides every toolbar of the manager (the tools stay usable from code and context menus).</summary>
        public bool HideToolbars
        {
            get => hideToolbars;
            set { hideToolbars = value; foreach (KeyValuePair<UltraToolbar, ToolStrip> kv in strips) kv.Value.Visible = kv.Key.Visible && !value; LayoutDockAreas(); }
        }
        private bool hideToolbars;

        /// <summary>Defers rebuilding the toolbars until EndUpdate.</summary>
        public void BeginUpdate() { initCount++; }
        public void EndUpdate() { EndInit(); }

        public event ToolClickEventHandler ToolClick;
        public event ToolEventHandler ToolValueChanged;
        public event BeforeToolDropdownEventHandler BeforeToolDropdown;
        public event ToolEventHandler AfterToolCloseup;
        /// <summary>
        /// Nothing in this class raises this event, because this stub shows no customize dialog,
        /// unlike Infragistics, which raises it before showing that dialog.
        /// </summary>
        public event BeforeDisplayCustomizeDialogEventHandler BeforeDisplayCustomizeDialog;

        public Control DockWithinContainer
        {
            get => dockWithinContainer;
            set { dockWithinContainer = value; if (initCount == 0) Build(); }
        }

        public void BeginInit() { initCount++; }

        public void EndInit()
        {
            if (initCount > 0) initCount--;
            if (initCount == 0) Build();
        }

        /// <summary>Docked strips of the form (main menu, toolbars); built once the designer code has run.</summary>
        internal void Build()
        {
            if (dockWithinContainer == null) return;
            built = true;
            foreach (UltraToolbar tb in Toolbars) BuildToolbar(tb);
            LayoutDockAreas();
        }

        internal void ToolbarChanged(UltraToolbar tb)
        {
            if (!built || initCount > 0) return;
            BuildToolbar(tb);
            LayoutDockAreas();
        }

        private UltraToolbarsDockArea FindDockArea(DockedPosition pos)
        {
            if (dockWithinContainer == null) return null;
            foreach (Control c in dockWithinContainer.Controls)
                if (c is UltraToolbarsDockArea a && a.ToolbarsManager == this && a.DockedPosition == pos) return a;
            return null;
        }

        private void BuildToolbar(UltraToolbar tb)
        {
            ToolStrip strip;
            if (!strips.TryGetValue(tb, out strip))
            {
                strip = tb.IsMainMenuBar ? new MenuStrip() : new ToolStrip();
                strip.Tag = tb;
                strip.GripStyle = ToolStripGripStyle.Hidden;
                strip.CanOverflow = true;
                strips[tb] = strip;
            }
            strip.SuspendLayout();
            ClearItems(strip.Items);
            foreach (ToolBase tool in tb.Tools)
                AddItems(strip.Items, tool, tb.IsMainMenuBar);
            // This stub docks a floating toolbar at the top, unlike Infragistics, which shows it
            // in its own floating window.
            DockedPosition pos = tb.DockedPosition == DockedPosition.Floating ? DockedPosition.Top : tb.DockedPosition;
            bool vertical = pos == DockedPosition.Left || pos == DockedPosition.Right;
            strip.LayoutStyle = vertical ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
            strip.Dock = pos == DockedPosition.Bottom ? DockStyle.Bottom : pos == DockedPosition.Left ? DockStyle.Left : pos == DockedPosition.Right ? DockStyle.Right : DockStyle.Top;
            strip.Visible = tb.Visible && !hideToolbars;
            Control parent = (Control)FindDockArea(pos) ?? dockWithinContainer;
            if (strip.Parent != parent)
            {
                strip.Parent?.Controls.Remove(strip);
                parent.Controls.Add(strip);
                if (tb.IsMainMenuBar && dockWithinContainer is Form f && f.MainMenuStrip == null) f.MainMenuStrip = (MenuStrip)strip;
            }
            // Docked controls lay out from the back of the z-order, so the strip goes before fill controls.
            strip.SendToBack();
            strip.ResumeLayout();
        }

        private void LayoutDockAreas()
        {
            foreach (DockedPosition pos in new[] { DockedPosition.Top, DockedPosition.Bottom, DockedPosition.Left, DockedPosition.Right })
            {
                UltraToolbarsDockArea area = FindDockArea(pos);
                if (area == null) continue;
                // Order the strips of this area by DockedRow: row 0 nearest the edge (docked first, so last in z-order).
                List<UltraToolbar> rows = new List<UltraToolbar>();
                foreach (KeyValuePair<UltraToolbar, ToolStrip> kv in strips)
                    if (kv.Value.Parent == area) rows.Add(kv.Key);
                rows.Sort((a, b) => a.DockedRow.CompareTo(b.DockedRow));
                int extent = 0;
                foreach (UltraToolbar tb in rows)
                {
                    ToolStrip s = strips[tb];
                    s.BringToFront();
                    if (!tb.Visible || hideToolbars) continue;
                    Size pref = s.GetPreferredSize(Size.Empty);
                    extent += (pos == DockedPosition.Left || pos == DockedPosition.Right) ? pref.Width : pref.Height;
                }
                if (pos == DockedPosition.Left || pos == DockedPosition.Right) area.Width = extent; else area.Height = extent;
            }
        }

        internal static void ClearItems(ToolStripItemCollection items)
        {
            foreach (ToolStripItem item in items)
                if (item.Tag is ToolBase t) t.SharedProps.Items.Remove(item);
            items.Clear();
        }

        /// <summary>Adds the ToolStrip item(s) that show one tool instance.</summary>
        internal void AddItems(ToolStripItemCollection items, ToolBase tool, bool inMenu)
        {
            if (tool.InstanceProps.IsFirstInGroup && items.Count > 0)
                items.Add(new ToolStripSeparator());
            if (tool is ListTool list && inMenu)
            {
                foreach (ListToolItem li in list.ListToolItems)
                {
                    ToolStripMenuItem mi = new ToolStripMenuItem(li.Text);
                    ListToolItem captured = li;
                    mi.Checked = list.DisplayCheckmark && li == list.SelectedItem;
                    mi.Click += (s, e) => { list.SelectedItem = captured; OnToolClick(list, captured); };
                    items.Add(mi);
                }
                return;
            }
            ToolStripItem item = tool.CreateItem(inMenu);
            if (item == null) return;
            item.Tag = tool;
            tool.SharedProps.Items.Add(item);
            tool.SharedProps.Apply(item);
            items.Add(item);
        }

        /// <summary>Fills a drop-down with a popup menu tool's tools, raising BeforeToolDropdown first.</summary>
        internal bool FillDropDown(PopupMenuTool popup, ToolStripItemCollection items)
        {
            BeforeToolDropdownEventArgs args = new BeforeToolDropdownEventArgs(popup);
            BeforeToolDropdown?.Invoke(this, args);
            ClearItems(items);
            if (args.Cancel) return false;
            foreach (ToolBase t in popup.Tools)
                AddItems(items, t, true);
            return items.Count > 0;
        }

        internal void OnToolClick(ToolBase tool, ListToolItem listItem)
        {
            if (!Enabled) return;
            ToolClick?.Invoke(this, new ToolClickEventArgs(tool, listItem));
        }

        internal void OnToolValueChanged(ToolBase tool)
        {
            ToolValueChanged?.Invoke(this, new ToolEventArgs(tool));
        }

        internal void OnAfterToolCloseup(ToolBase tool)
        {
            AfterToolCloseup?.Invoke(this, new ToolEventArgs(tool));
        }

        internal Image ResolveImage(object image, bool large)
        {
            if (image is Image img) return img;
            object list = large ? ImageListLarge : ImageListSmall;
            if (list is ImageList il)
            {
                if (image is int i && i >= 0 && i < il.Images.Count) return il.Images[i];
                if (image is string k && il.Images.ContainsKey(k)) return il.Images[k];
            }
            return null;
        }

        internal ContextMenuStrip CreateContextMenu(PopupMenuTool popup)
        {
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Items.Add(new ToolStripSeparator());
            menu.Opening += (s, e) => { if (!FillDropDown(popup, menu.Items)) e.Cancel = true; };
            menu.Closed += (s, e) => OnAfterToolCloseup(popup);
            return menu;
        }

        /// <summary>Attaches a popup menu tool as the control's context menu.</summary>
        public void SetContextMenuUltra(Control control, string popupMenuToolKey)
        {
            if (control == null) return;
            if (string.IsNullOrEmpty(popupMenuToolKey) || !(Tools[popupMenuToolKey] is PopupMenuTool popup))
            {
                control.ContextMenuStrip = null;
                return;
            }
            control.ContextMenuStrip = CreateContextMenu(popup);
        }

        /// <summary>
        /// This stub infers the key from the tool behind the menu's first item. A menu from
        /// CreateContextMenu starts with only an untagged separator, so the result is null until
        /// that menu has been opened once. Infragistics returns the key that was given to
        /// SetContextMenuUltra.
        /// </summary>
        public string GetContextMenuUltra(Control control)
        {
            foreach (ToolBase t in Tools)
                if (t is PopupMenuTool p && control?.ContextMenuStrip != null && control.ContextMenuStrip.Items.Count > 0 && control.ContextMenuStrip.Items[0].Tag is ToolBase first && p.Tools.Contains(first)) return p.Key;
            return null;
        }

        /// <summary>Shows a popup menu tool at the cursor.</summary>
        public void ShowPopup(string popupMenuToolKey) { ShowPopup(popupMenuToolKey, Cursor.Position); }

        public void ShowPopup(string popupMenuToolKey, Control owner)
        {
            ShowPopup(popupMenuToolKey, Cursor.Position);
        }

        public void ShowPopup(string popupMenuToolKey, Point screenPoint)
        {
            if (Tools[popupMenuToolKey] is PopupMenuTool popup) popup.ShowPopup(screenPoint);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (ToolStrip s in strips.Values) s.Dispose();
                strips.Clear();
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>Settings of the mini toolbar; kept as set.</summary>
    public class MiniToolbar
    {
        public int ToolRowCount { get; set; }
    }

    /// <summary>Localizable strings of the toolbars (customizer texts).</summary>
    public static class Resources
    {
        public static Infragistics.Shared.ResourceCustomizer Customizer { get; } = new Infragistics.Shared.ResourceCustomizer();
    }

    /// <summary>An edge area of the form that holds the toolbars docked on that side.</summary>
    public class UltraToolbarsDockArea : Panel
    {
        private DockedPosition dockedPosition;

        public UltraToolbarsDockArea() { }

        public UltraToolbarsDockArea(DockedPosition position, UltraToolbarsManager manager)
        {
            DockedPosition = position;
            ToolbarsManager = manager;
        }

        public UltraToolbarsManager ToolbarsManager { get; set; }
        public int InitialResizeAreaExtent { get; set; }

        public DockedPosition DockedPosition
        {
            get => dockedPosition;
            set
            {
                dockedPosition = value;
                Dock = value == DockedPosition.Bottom ? DockStyle.Bottom : value == DockedPosition.Left ? DockStyle.Left
                    : value == DockedPosition.Right ? DockStyle.Right : value == DockedPosition.Top ? DockStyle.Top : DockStyle.None;
            }
        }
    }
}
