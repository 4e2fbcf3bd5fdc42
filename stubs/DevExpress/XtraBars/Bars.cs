// A stand-in for DevExpress XtraBars (bar manager, bars, items), written from the project's callers.
// At EndInit the bar manager shows its main menu as a MenuStrip and its other bars as ToolStrips
// in the matching dock controls; clicking an item raises its ItemClick.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    public enum BarStaticItemSize { None, Content, Spring }
    public enum BarLinkUserDefines { None = 0, Caption = 1, Glyph = 2, PaintStyle = 4, Width = 8 }

    [Flags]
    public enum BarCanDockStyle { None = 0, Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item) { Item = item; }
        public BarItem Item { get; private set; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarShortcut
    {
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; private set; }
    }

    public class BarItem : Component
    {
        private bool enabled = true;

        public string Name { get; set; }
        public string Caption { get; set; } = "";
        public string Hint { get; set; } = "";
        public int Id { get; set; }
        public Image Glyph { get; set; }
        /// <summary>
        /// ImageIndex is never read; only Glyph is drawn, while DevExpress takes the image from the
        /// manager's image list by this index.
        /// </summary>
        public int ImageIndex { get; set; } = -1;
        public BarShortcut ItemShortcut { get; set; }
        public BarItemVisibility Visibility { get; set; }

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                foreach (ToolStripItem t in Views) t.Enabled = value;
            }
        }

        /// <summary>Menu and toolbar entries that show this item.</summary>
        internal List<ToolStripItem> Views = new List<ToolStripItem>();

        public event ItemClickEventHandler ItemClick;

        public virtual void PerformClick()
        {
            if (!Enabled) return;
            OnClick();
        }

        protected virtual void OnClick()
        {
            if (ItemClick != null) ItemClick(this, new ItemClickEventArgs(this));
        }
    }

    public class BarButtonItem : BarItem
    {
        /// <summary>
        /// ButtonStyle is only stored, so a Check button behaves as a plain button here instead of
        /// toggling down and up as in DevExpress.
        /// </summary>
        public BarButtonStyle ButtonStyle { get; set; }
        public bool CloseSubMenuOnClick { get; set; } = true;
    }

    public class BarStaticItem : BarItem
    {
        public BarStaticItemSize AutoSize { get; set; }
        public StringAlignment TextAlignment { get; set; }
        public int Width { get; set; }
    }

    public class BarEditItem : BarItem
    {
        public RepositoryItem Edit { get; set; }
        public object EditValue { get; set; }
        public int Width { get; set; }
    }

    public class BarMdiChildrenListItem : BarItem { }

    public class LinkPersistInfo
    {
        public LinkPersistInfo(BarItem item) : this(item, false) { }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, bool beginGroup) : this(item, beginGroup) { UserDefine = userDefine; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, bool visible, BarItem item, bool beginGroup) : this(item, beginGroup)
        {
            UserDefine = userDefine;
            Visible = visible;
        }

        public BarItem Item { get; private set; }
        public bool BeginGroup { get; private set; }
        public bool Visible { get; private set; } = true;
        public BarLinkUserDefines UserDefine { get; private set; }
    }

    public class LinksInfo : List<LinkPersistInfo>
    {
        public new void AddRange(IEnumerable<LinkPersistInfo> links) { base.AddRange(links); }
    }

    public class BarSubItem : BarItem
    {
        private readonly LinksInfo links = new LinksInfo();
        public LinksInfo LinksPersistInfo { get { return links; } }
    }

    public class OptionsBar
    {
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
        public bool MultiLine { get; set; }
        public bool UseWholeRow { get; set; }
    }

    public class Bar : Component
    {
        private readonly LinksInfo links = new LinksInfo();
        private readonly OptionsBar options = new OptionsBar();

        public string BarName { get; set; }
        public string Text { get; set; } = "";
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;
        public LinksInfo LinksPersistInfo { get { return links; } }
        public OptionsBar OptionsBar { get { return options; } }
        public bool Visible { get; set; } = true;
    }

    public class BarDockControl : Panel
    {
    }

    public class BarCollection : List<Bar>
    {
        public new void AddRange(IEnumerable<Bar> bars) { base.AddRange(bars); }
    }

    public class BarItemCollection : List<BarItem>
    {
        public new void AddRange(IEnumerable<BarItem> items) { base.AddRange(items); }
    }

    public class BarManager : Component, ISupportInitialize
    {
        private readonly BarCollection bars = new BarCollection();
        private readonly BarItemCollection items = new BarItemCollection();
        private readonly List<BarDockControl> dockControls = new List<BarDockControl>();
        private readonly RepositoryItemCollection repositoryItems = new RepositoryItemCollection();
        private readonly List<string> updates = new List<string>();

        public BarCollection Bars { get { return bars; } }
        public BarItemCollection Items { get { return items; } }
        public List<BarDockControl> DockControls { get { return dockControls; } }
        public RepositoryItemCollection RepositoryItems { get { return repositoryItems; } }
        public List<string> Updates { get { return updates; } }
        public Control Form { get; set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        public bool TransparentEditors { get; set; }
        public DevExpress.Utils.ImageCollectionStreamer ImageStream { get; set; }

        /// <summary>
        /// Empty here: bars are built once in EndInit, so later changes to links or captions never
        /// show (only Enabled reaches the built entries), while DevExpress bars follow such
        /// changes.
        /// </summary>
        public void BeginInit() { }

        public virtual void EndInit()
        {
            if (Form == null) return;
            foreach (Bar bar in bars)
            {
                if (!bar.Visible) continue;
                ToolStrip strip = bar == MainMenu ? (ToolStrip)new MenuStrip() : new ToolStrip();
                strip.Text = bar.Text;
                foreach (LinkPersistInfo link in bar.LinksPersistInfo)
                {
                    if (!link.Visible || link.Item.Visibility == BarItemVisibility.Never) continue;
                    if (link.BeginGroup && strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                    ToolStripItem t = bar == MainMenu ? MakeMenuItem(link.Item) : MakeToolItem(link.Item);
                    if (t != null) strip.Items.Add(t);
                }
                if (strip.Items.Count == 0) continue;
                Control host = HostFor(bar.DockStyle);
                // Left and right bars still become horizontal strips, unlike the vertical side
                // bars of DevExpress.
                strip.Dock = bar.DockStyle == BarDockStyle.Bottom ? DockStyle.Bottom : DockStyle.Top;
                host.Controls.Add(strip);
                if (bar == MainMenu && host == Form && Form is Form) ((Form)Form).MainMenuStrip = (MenuStrip)strip;
            }
        }

        private Control HostFor(BarDockStyle style)
        {
            // None and Standalone bars fall through to the top, unlike DevExpress, which floats a
            // None bar and puts a Standalone one in its own dock control.
            DockStyle d = style == BarDockStyle.Bottom ? DockStyle.Bottom : style == BarDockStyle.Left ? DockStyle.Left
                : style == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
            BarDockControl c = dockControls.Find(x => x.Dock == d);
            if (c == null) return Form;
            if (d == DockStyle.Top || d == DockStyle.Bottom) c.AutoSize = true;
            return c;
        }

        private static string Text(BarItem item)
        {
            return string.IsNullOrEmpty(item.Caption) ? (item.Name ?? "") : item.Caption;
        }

        private ToolStripItem MakeMenuItem(BarItem item)
        {
            ToolStripMenuItem m = new ToolStripMenuItem(Text(item), item.Glyph);
            BarSubItem sub = item as BarSubItem;
            if (sub != null)
            {
                foreach (LinkPersistInfo link in sub.LinksPersistInfo)
                {
                    if (!link.Visible || link.Item.Visibility == BarItemVisibility.Never) continue;
                    if (link.BeginGroup && m.DropDownItems.Count > 0) m.DropDownItems.Add(new ToolStripSeparator());
                    m.DropDownItems.Add(MakeMenuItem(link.Item));
                }
            }
            else
            {
                if (item.ItemShortcut != null) m.ShortcutKeys = item.ItemShortcut.Key;
                m.Click += (s, e) => item.PerformClick();
            }
            Bind(item, m);
            return m;
        }

        private ToolStripItem MakeToolItem(BarItem item)
        {
            // Edit items are left off bars entirely, while DevExpress shows the item's editor,
            // such as a combo box, inside the bar.
            if (item is BarEditItem) return null;
            if (item is BarSubItem) return MakeMenuItemDropDown((BarSubItem)item);
            ToolStripItem t;
            if (item is BarStaticItem)
            {
                ToolStripStatusLabel l = new ToolStripStatusLabel(item.Caption);
                l.Spring = ((BarStaticItem)item).AutoSize == BarStaticItemSize.Spring;
                t = l;
            }
            else
            {
                t = new ToolStripButton(Text(item), item.Glyph);
                t.DisplayStyle = item.Glyph != null ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
                t.Click += (s, e) => item.PerformClick();
            }
            t.ToolTipText = item.Hint;
            Bind(item, t);
            return t;
        }

        private ToolStripItem MakeMenuItemDropDown(BarSubItem sub)
        {
            ToolStripDropDownButton b = new ToolStripDropDownButton(Text(sub));
            foreach (LinkPersistInfo link in sub.LinksPersistInfo)
                if (link.Visible) b.DropDownItems.Add(MakeMenuItem(link.Item));
            Bind(sub, b);
            return b;
        }

        private static void Bind(BarItem item, ToolStripItem t)
        {
            t.Name = item.Name;
            t.Enabled = item.Enabled;
            item.Views.Add(t);
        }
    }
}
