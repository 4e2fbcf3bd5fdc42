// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadPanelBar and RadButton.
using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadPanelItem : ControlItem
    {
        RadPanelItemCollection items;
        ITemplate itemTemplate;
        public RadPanelItem() { }
        public RadPanelItem(string text) { Text = text; }
        public RadPanelItem(string text, string navigateUrl) { Text = text; NavigateUrl = navigateUrl; }
        public RadPanelItemCollection Items { get { return items ?? (items = new RadPanelItemCollection(this)); } }
        public string NavigateUrl { get { return (string)ViewState["NavigateUrl"] ?? ""; } set { ViewState["NavigateUrl"] = value; } }
        public string ImageUrl { get { return (string)ViewState["ImageUrl"] ?? ""; } set { ViewState["ImageUrl"] = value; } }
        public string Target { get { return (string)ViewState["Target"] ?? ""; } set { ViewState["Target"] = value; } }
        public bool Expanded { get { return (bool?)ViewState["Expanded"] ?? false; } set { ViewState["Expanded"] = value; } }
        /// <summary>
        /// Render ignores this in this stub and draws a separator item as a normal link; Telerik
        /// renders a separator instead.
        /// </summary>
        public bool IsSeparator { get; set; }
        /// <summary>
        /// No effect here, since the header's onclick hides the group regardless; Telerik keeps
        /// such an item open.
        /// </summary>
        public bool PreventCollapse { get; set; }
        public RadPanelItem ParentItem { get { return Parent as RadPanelItem; } }
        public ITemplate ItemTemplate
        {
            get { return itemTemplate; }
            set { itemTemplate = value; if (value != null) value.InstantiateIn(this); }
        }

        protected override void Render(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Class, "rpItem " + CssClass);
            w.RenderBeginTag(HtmlTextWriterTag.Li);
            if (itemTemplate != null) { foreach (Control c in Controls) if (!(c is RadPanelItem)) c.RenderControl(w); }
            else
            {
                w.AddAttribute(HtmlTextWriterAttribute.Href, NavigateUrl.Length > 0 ? ResolveUrl(NavigateUrl) : "#");
                if (Target.Length > 0) w.AddAttribute(HtmlTextWriterAttribute.Target, Target);
                if (!string.IsNullOrEmpty(ToolTip)) w.AddAttribute(HtmlTextWriterAttribute.Title, ToolTip);
                if (NavigateUrl.Length == 0 && items != null && items.Count > 0)
                    w.AddAttribute(HtmlTextWriterAttribute.Onclick, "var u=this.nextSibling;if(u)u.style.display=u.style.display=='none'?'':'none';return false;");
                w.RenderBeginTag(HtmlTextWriterTag.A);
                if (ImageUrl.Length > 0)
                {
                    w.AddAttribute(HtmlTextWriterAttribute.Src, ResolveUrl(ImageUrl));
                    w.AddAttribute(HtmlTextWriterAttribute.Alt, "");
                    w.RenderBeginTag(HtmlTextWriterTag.Img); w.RenderEndTag();
                }
                w.WriteEncodedText(Text);
                w.RenderEndTag();
            }
            if (items != null && items.Count > 0)
            {
                if (!Expanded) w.AddStyleAttribute("display", "none");
                w.RenderBeginTag(HtmlTextWriterTag.Ul);
                foreach (RadPanelItem i in items) i.RenderControl(w);
                w.RenderEndTag();
            }
            w.RenderEndTag();
        }
    }

    public class RadPanelItemCollection : ControlItemCollection<RadPanelItem>
    {
        public RadPanelItemCollection(Control owner) : base(owner) { }
        public RadPanelItem FindItemByValue(string value) { return Find(this, i => i.Value == value); }
        public RadPanelItem FindItemByText(string text) { return Find(this, i => i.Text == text); }
        static RadPanelItem Find(RadPanelItemCollection c, Predicate<RadPanelItem> m)
        {
            foreach (RadPanelItem i in c) { if (m(i)) return i; var f = Find(i.Items, m); if (f != null) return f; }
            return null;
        }
    }

    /// <summary>A list of link groups; a group's header opens and closes its links in the browser.</summary>
    public class RadPanelBar : RadWebControl, INamingContainer
    {
        RadPanelItemCollection items;
        public RadPanelBar() : base(HtmlTextWriterTag.Div) { }
        public RadPanelItemCollection Items { get { return items ?? (items = new RadPanelItemCollection(this)); } }
        /// <summary>
        /// This setting and the two below have no effect in this stub, so any number of groups may
        /// be open at once, unlike Telerik in SingleExpandedItem mode, and nothing is kept in a
        /// cookie.
        /// </summary>
        public PanelBarExpandMode ExpandMode { get; set; }
        public bool PersistStateInCookie { get; set; }
        public bool AllowCollapseAllItems { get; set; }
        /// <summary>
        /// Stored but never written to the page, so the named client function is not called, unlike
        /// Telerik.
        /// </summary>
        public string OnClientItemClicked { get; set; }
        public RadPanelItem FindItemByValue(string value) { return Items.FindItemByValue(value); }
        public RadPanelItem FindItemByText(string text) { return Items.FindItemByText(text); }

        protected override object SaveViewState()
        {
            return new Pair(base.SaveViewState(), ItemTreeState.Save(Items, i => ((RadPanelItem)i).Items));
        }
        protected override void LoadViewState(object savedState)
        {
            Pair p = (Pair)savedState;
            base.LoadViewState(p.First);
            ItemTreeState.Load(p.Second, c => ((RadPanelItemCollection)c).Count, c => ((RadPanelItemCollection)c).Add(new RadPanelItem()), Items, i => ((RadPanelItem)i).Items);
        }

        protected override void RenderContents(HtmlTextWriter w)
        {
            w.AddAttribute(HtmlTextWriterAttribute.Class, "rpRootGroup");
            w.RenderBeginTag(HtmlTextWriterTag.Ul);
            foreach (RadPanelItem i in Items) i.RenderControl(w);
            w.RenderEndTag();
        }
    }

    public enum PanelBarExpandMode { MultipleExpandedItems, SingleExpandedItem, FullExpandedItem }

    public class RadButtonIcon
    {
        public string PrimaryIconUrl { get; set; }
        public string PrimaryIconCssClass { get; set; }
        public string SecondaryIconUrl { get; set; }
        public Unit PrimaryIconLeft { get; set; }
        public Unit PrimaryIconTop { get; set; }
        public Unit PrimaryIconWidth { get; set; }
        public Unit PrimaryIconHeight { get; set; }
    }

    public enum RadButtonType { StandardButton, LinkButton, SkinnedButton, ToggleButton }

    /// <summary>A submit button with an optional icon; raises Click and Command as a Button does.</summary>
    public class RadButton : Button
    {
        public string Skin { get; set; }
        public RadButtonIcon Icon { get; } = new RadButtonIcon();
        /// <summary>
        /// ButtonType and NavigateUrl are ignored, so the stub always renders the Button's submit
        /// input, whereas Telerik can render a link button or go to NavigateUrl.
        /// </summary>
        public RadButtonType ButtonType { get; set; }
        public string NavigateUrl { get; set; }
        /// <summary>
        /// The client handler names are stored but never rendered, so no client function runs,
        /// unlike Telerik.
        /// </summary>
        public string OnClientClicked { get; set; }
        public string OnClientClicking { get; set; }
        /// <summary>
        /// Kept only: false does not stop the submit here, whereas in Telerik it stops the
        /// postback.
        /// </summary>
        public bool AutoPostBack { get; set; } = true;
        /// <summary>
        /// Ignored; Telerik disables the button after its first click and shows SingleClickText.
        /// </summary>
        public bool SingleClick { get; set; }
        public string SingleClickText { get; set; }
        public bool EnableEmbeddedSkins { get; set; }

        protected override void Render(HtmlTextWriter w)
        {
            if (!string.IsNullOrEmpty(Icon.PrimaryIconUrl))
            {
                w.AddStyleAttribute("background-image", "url(" + ResolveUrl(Icon.PrimaryIconUrl) + ")");
                w.AddStyleAttribute("background-repeat", "no-repeat");
                w.AddStyleAttribute("padding-left", "20px");
            }
            base.Render(w);
        }
    }
}
