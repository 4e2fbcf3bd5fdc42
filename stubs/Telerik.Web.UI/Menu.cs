// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadMenu, RadContextMenu and their items.
using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadMenuItem : ControlItem
    {
        ITemplate itemTemplate;
        RadMenuItemCollection items;

        public RadMenuItem() { }
        public RadMenuItem(string text) { Text = text; }
        public RadMenuItem(string text, string navigateUrl) { Text = text; NavigateUrl = navigateUrl; }

        public RadMenuItemCollection Items { get { return items ?? (items = new RadMenuItemCollection(this)); } }
        public string ImageUrl { get { return (string)ViewState["ImageUrl"] ?? ""; } set { ViewState["ImageUrl"] = value; } }
        /// <summary>
        /// Kept but never rendered in this stub; Telerik shows this image while the pointer is over
        /// the item.
        /// </summary>
        public string HoveredImageUrl { get; set; }
        public string NavigateUrl { get { return (string)ViewState["NavigateUrl"] ?? ""; } set { ViewState["NavigateUrl"] = value; } }
        public string Target { get { return (string)ViewState["Target"] ?? ""; } set { ViewState["Target"] = value; } }
        public bool IsSeparator { get { return (bool?)ViewState["Sep"] ?? false; } set { ViewState["Sep"] = value; } }
        /// <summary>
        /// Render never reads this in this stub, so an item with no NavigateUrl still posts back
        /// when it is set to false; in Telerik, false stops the postback. PostBackUrl below is also
        /// never read.
        /// </summary>
        public bool PostBack { get { return (bool?)ViewState["PostBack"] ?? true; } set { ViewState["PostBack"] = value; } }
        public string PostBackUrl { get; set; }
        public string CssClass2 { get; set; }
        /// <summary>
        /// Never read when rendering in this stub; in Telerik these settings size and place the
        /// item's sub menu.
        /// </summary>
        public GroupSettings GroupSettings { get; } = new GroupSettings();

        /// <summary>The template's controls become children of the item at once, so FindControl on the item reaches them.</summary>
        public ITemplate ItemTemplate
        {
            get { return itemTemplate; }
            set { itemTemplate = value; if (value != null) value.InstantiateIn(this); }
        }

        /// <summary>
        /// Null for a root item in this stub; Telerik's Owner is the item's container, which for a
        /// root item is the menu itself.
        /// </summary>
        public RadMenuItem Owner { get { return Parent as RadMenuItem; } }
        public RadMenu Menu { get { Control c = Parent; while (c != null && !(c is RadMenu)) c = c.Parent; return (RadMenu)c; } }
        public RadMenuItem ParentItem { get { return Parent as RadMenuItem; } }
        public string FullPath { get { return ParentItem == null ? Text : ParentItem.FullPath + "/" + Text; } }

        internal string Path
        {
            get
            {
                int i = Parent is RadMenuItem ? ((RadMenuItem)Parent).Items.IndexOf(this) : (Menu != null ? Menu.Items.IndexOf(this) : 0);
                return Parent is RadMenuItem ? ((RadMenuItem)Parent).Path + ":" + i : i.ToString();
            }
        }

        protected override void Render(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Class, "rmItem " + CssClass);
            w.RenderBeginTag(HtmlTextWriterTag.Li);
            if (IsSeparator) { w.Write("<hr/>"); }
            else if (itemTemplate != null) { RenderChildrenOnly(w); }
            else
            {
                RadMenu m = Menu;
                string href = NavigateUrl;
                if (string.IsNullOrEmpty(href))
                    href = m != null && Enabled ? "javascript:" + m.Page.ClientScript.GetPostBackEventReference(m, Path) : "#";
                else href = ResolveUrl(href);
                w.AddAttribute(HtmlTextWriterAttribute.Href, href);
                if (!string.IsNullOrEmpty(Target)) w.AddAttribute(HtmlTextWriterAttribute.Target, Target);
                if (!string.IsNullOrEmpty(ToolTip)) w.AddAttribute(HtmlTextWriterAttribute.Title, ToolTip);
                foreach (string k in Attributes.Keys) w.AddAttribute(k, Attributes[k]);
                w.RenderBeginTag(HtmlTextWriterTag.A);
                if (!string.IsNullOrEmpty(ImageUrl))
                {
                    w.AddAttribute(HtmlTextWriterAttribute.Src, ResolveUrl(ImageUrl));
                    w.AddAttribute(HtmlTextWriterAttribute.Alt, ToolTip ?? "");
                    w.AddStyleAttribute("border", "0");
                    w.RenderBeginTag(HtmlTextWriterTag.Img); w.RenderEndTag();
                }
                w.WriteEncodedText(Text);
                w.RenderEndTag();
            }
            if (items != null && items.Count > 0)
            {
                w.AddAttribute(HtmlTextWriterAttribute.Class, "rmGroup");
                w.RenderBeginTag(HtmlTextWriterTag.Ul);
                foreach (RadMenuItem i in items) i.RenderControl(w);
                w.RenderEndTag();
            }
            w.RenderEndTag();
        }

        void RenderChildrenOnly(HtmlTextWriter w)
        {
            foreach (Control c in Controls) if (!(c is RadMenuItem)) c.RenderControl(w);
        }
    }

    public class GroupSettings
    {
        public Unit Width { get; set; }
        public Unit Height { get; set; }
        public ExpandDirection ExpandDirection { get; set; }
        public int RepeatColumns { get; set; }
    }

    public enum ExpandDirection { Auto, Up, Down, Left, Right }

    public class RadMenuItemCollection : ControlItemCollection<RadMenuItem>
    {
        public RadMenuItemCollection(Control owner) : base(owner) { }
        public RadMenuItem FindItemByValue(string value) { return Find(this, i => i.Value == value); }
        public RadMenuItem FindItemByText(string text) { return Find(this, i => i.Text == text); }
        public RadMenuItem FindItemByUrl(string url) { return Find(this, i => i.NavigateUrl == url); }
        public RadMenuItem FindItem(Predicate<RadMenuItem> match) { return Find(this, match); }

        static RadMenuItem Find(RadMenuItemCollection items, Predicate<RadMenuItem> match)
        {
            foreach (RadMenuItem i in items)
            {
                if (match(i)) return i;
                RadMenuItem f = Find(i.Items, match);
                if (f != null) return f;
            }
            return null;
        }
    }

    public class RadMenuEventArgs : EventArgs
    {
        public RadMenuEventArgs(RadMenuItem item) { Item = item; }
        public RadMenuItem Item { get; private set; }
    }

    public delegate void RadMenuEventHandler(object sender, RadMenuEventArgs e);

    /// <summary>A list of links; a click posts back and raises ItemClick with the clicked item.</summary>
    public class RadMenu : RadWebControl, IPostBackEventHandler, INamingContainer
    {
        RadMenuItemCollection items;
        public RadMenu() : base(HtmlTextWriterTag.Div) { }

        public RadMenuItemCollection Items { get { return items ?? (items = new RadMenuItemCollection(this)); } }
        /// <summary>
        /// This and the other OnClient names are stored but never written to the page, so no client
        /// function is called, unlike Telerik.
        /// </summary>
        public string OnClientItemClicking { get; set; }
        public string DataTextField { get; set; }
        public string DataValueField { get { return (string)ViewState["DataValueField"]; } set { ViewState["DataValueField"] = value; } }
        public string DataNavigateUrlField { get; set; }
        public string OnClientItemClicked { get; set; }
        public string OnClientShowing { get; set; }
        public string OnClientLoad { get; set; }
        /// <summary>
        /// This flag and the three below have no effect in this stub; in Telerik, ClickToOpen makes
        /// sub menus open on click rather than on hover.
        /// </summary>
        public bool ClickToOpen { get; set; }
        public bool EnableRoundedCorners { get; set; }
        public bool EnableShadows { get; set; }
        public bool EnableScreenBoundaryDetection { get; set; }
        public RadMenuItem SelectedItem { get; private set; }
        public string SelectedValue { get { return SelectedItem != null ? SelectedItem.Value : ""; } }
        /// <summary>
        /// Neither animation setting is read here, so sub menus appear and close without animation,
        /// unlike Telerik.
        /// </summary>
        public AnimationSettings ExpandAnimation { get; } = new AnimationSettings();
        public AnimationSettings CollapseAnimation { get; } = new AnimationSettings();
        public MenuFlow Flow { get; set; }
        public MenuItemGroupSettings DefaultGroupSettings { get; } = new MenuItemGroupSettings();
        /// <summary>Milliseconds before a sub menu opens; sub menus here open by the browser's hover, so it is kept only.</summary>
        public int ExpandDelay { get; set; }
        public event RadMenuEventHandler ItemClick;

        public RadMenuItem FindItemByValue(string value) { return Items.FindItemByValue(value); }
        public RadMenuItem FindItemByText(string text) { return Items.FindItemByText(text); }

        public System.Collections.Generic.IList<RadMenuItem> GetAllItems()
        {
            var all = new System.Collections.Generic.List<RadMenuItem>();
            Collect(Items, all);
            return all;
        }
        static void Collect(RadMenuItemCollection c, System.Collections.Generic.List<RadMenuItem> all)
        {
            foreach (RadMenuItem i in c) { all.Add(i); Collect(i.Items, all); }
        }

        protected override object SaveViewState()
        {
            return new Pair(base.SaveViewState(), ItemTreeState.Save(Items, i => ((RadMenuItem)i).Items));
        }

        protected override void LoadViewState(object savedState)
        {
            Pair p = savedState as Pair;
            if (p == null) { base.LoadViewState(savedState); return; }
            base.LoadViewState(p.First);
            ItemTreeState.Load(p.Second, c => ((RadMenuItemCollection)c).Count, c => ((RadMenuItemCollection)c).Add(new RadMenuItem()),
                Items, i => ((RadMenuItem)i).Items);
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            RadMenuItem item = null;
            RadMenuItemCollection level = Items;
            foreach (string part in (eventArgument ?? "").Split(':'))
            {
                int k;
                if (!int.TryParse(part, out k) || level == null || k < 0 || k >= level.Count) { item = null; break; }
                item = level[k];
                level = item.Items;
            }
            if (item == null) return;
            SelectedItem = item;
            if (ItemClick != null) ItemClick(this, new RadMenuEventArgs(item));
        }

        protected override void AddAttributesToRender(HtmlTextWriter w)
        {
            base.AddAttributesToRender(w);
            w.AddAttribute(HtmlTextWriterAttribute.Class, ("RadMenu " + CssClass).Trim());
        }

        protected override void RenderContents(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Class, "rmRootGroup");
            if (Flow == MenuFlow.Horizontal) w.AddStyleAttribute("list-style", "none");
            if (!DefaultGroupSettings.Height.IsEmpty) { w.AddStyleAttribute(HtmlTextWriterStyle.Height, DefaultGroupSettings.Height.ToString()); w.AddStyleAttribute(HtmlTextWriterStyle.OverflowY, "auto"); }
            if (!DefaultGroupSettings.Width.IsEmpty) w.AddStyleAttribute(HtmlTextWriterStyle.Width, DefaultGroupSettings.Width.ToString());
            if (DefaultGroupSettings.Flow == ItemFlow.Horizontal) w.AddStyleAttribute(HtmlTextWriterStyle.Display, "flex");
            w.RenderBeginTag(HtmlTextWriterTag.Ul);
            foreach (RadMenuItem i in Items) i.RenderControl(w);
            w.RenderEndTag();
        }
    }

    public enum MenuFlow { Horizontal, Vertical }
    public enum ItemFlow { Vertical, Horizontal }

    /// <summary>How a menu lays out its items: their flow and the size of the group (scrolling past the height).</summary>
    public class MenuItemGroupSettings
    {
        public ItemFlow Flow { get; set; }
        public Unit Height { get; set; }
        public Unit Width { get; set; }
    }

    /// <summary>A menu shown on demand: rendered hidden, shown by the script show(id, x, y) it writes.</summary>
    public class RadContextMenu : RadMenu
    {
        /// <summary>
        /// Nothing in this stub reads this plain list, so the listed targets do not open the menu
        /// on right-click as they do in Telerik.
        /// </summary>
        public ContextMenuTargetCollection Targets { get; } = new ContextMenuTargetCollection();
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            ClientShim.Register(this, "__radCtx('" + ClientID + "')");
        }
        protected override void AddAttributesToRender(HtmlTextWriter w)
        {
            base.AddAttributesToRender(w);
            w.AddStyleAttribute("display", "none");
            w.AddStyleAttribute("position", "absolute");
        }
    }

    public class ContextMenuTargetCollection : ArrayList { }
}
