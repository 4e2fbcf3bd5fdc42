// Stand-in for Telerik.Web.UI (written from its callers in ASP): RadTabStrip, RadMultiPage and RadPageView.
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadTab : ControlItem
    {
        RadTabCollection tabs;
        public RadTab() { }
        public RadTab(string text) { Text = text; }
        public RadTab(string text, string value) { Text = text; Value = value; }
        public string PageViewID { get { return (string)ViewState["PageViewID"] ?? ""; } set { ViewState["PageViewID"] = value; } }
        /// <summary>
        /// The strip's rendering never reads ImageUrl, Target or IsBreak in this stub; Telerik
        /// shows the image, opens NavigateUrl in Target and starts a new row after a break.
        /// </summary>
        public string ImageUrl { get; set; }
        public string NavigateUrl { get; set; }
        public string Target { get; set; }
        public bool IsBreak { get; set; }
        /// <summary>
        /// Child tabs are never rendered in this stub; Telerik shows them as a further level of
        /// tabs.
        /// </summary>
        public RadTabCollection Tabs { get { return tabs ?? (tabs = new RadTabCollection(this)); } }
        public RadTabStrip TabStrip { get { Control c = Parent; while (c != null && !(c is RadTabStrip)) c = c.Parent; return (RadTabStrip)c; } }
        public RadPageView PageView
        {
            get { var ts = TabStrip; var mp = ts != null ? ts.MultiPage : null; return mp != null && PageViewID.Length > 0 ? mp.FindPageViewByID(PageViewID) : null; }
        }
        protected override void Render(HtmlTextWriter writer) { }
    }

    public class RadTabCollection : ControlItemCollection<RadTab>
    {
        public RadTabCollection(Control owner) : base(owner) { }
        public RadTab FindTabByValue(string value) { foreach (RadTab t in this) if (t.Value == value) return t; return null; }
        public RadTab FindTabByText(string text) { foreach (RadTab t in this) if (t.Text == text) return t; return null; }
    }

    public class RadTabStripEventArgs : EventArgs
    {
        public RadTabStripEventArgs(RadTab tab) { Tab = tab; }
        public RadTab Tab { get; private set; }
    }
    public delegate void RadTabStripEventHandler(object sender, RadTabStripEventArgs e);

    /// <summary>Tabs switch their page views in the browser; the chosen index posts back in a hidden field.</summary>
    public class RadTabStrip : RadWebControl, IPostBackDataHandler
    {
        RadTabCollection tabs;
        public RadTabStrip() : base(HtmlTextWriterTag.Div) { }
        public RadTabCollection Tabs { get { return tabs ?? (tabs = new RadTabCollection(this)); } }
        public string MultiPageID { get; set; }
        /// <summary>
        /// Ignored: the click's postback reference runs no validation, whereas Telerik validates
        /// the page before posting back when this is true.
        /// </summary>
        public bool CausesValidation { get; set; }
        public bool AutoPostBack { get; set; }
        /// <summary>
        /// Orientation, Align, ShowBaseLine and ReorderTabsOnSelect have no effect here, so tabs
        /// always render as one row of inline blocks.
        /// </summary>
        public TabStripOrientation Orientation { get; set; }
        public TabStripAlign Align { get; set; }
        public bool ShowBaseLine { get; set; }
        public bool ReorderTabsOnSelect { get; set; }
        /// <summary>
        /// These names are stored but never written to the page, so the named client functions are
        /// not called, unlike Telerik.
        /// </summary>
        public string OnClientTabSelected { get; set; }
        public string OnClientTabSelecting { get; set; }
        public event RadTabStripEventHandler TabClick;

        public int SelectedIndex
        {
            get { return (int?)ViewState["SelectedIndex"] ?? 0; }
            set { ViewState["SelectedIndex"] = value; var mp = MultiPage; if (mp != null && value >= 0 && value < Tabs.Count) { var pv = Tabs[value].PageView; if (pv != null) mp.SelectedIndex = mp.PageViews.IndexOf(pv); } }
        }
        public RadTab SelectedTab { get { int i = SelectedIndex; return i >= 0 && i < Tabs.Count ? Tabs[i] : null; } }
        public RadTab FindTabByValue(string value) { return Tabs.FindTabByValue(value); }
        public RadTab FindTabByText(string text) { return Tabs.FindTabByText(text); }

        public RadMultiPage MultiPage { get { return FindNear(this, MultiPageID) as RadMultiPage; } }

        protected override object SaveViewState()
        {
            return new Pair(base.SaveViewState(), ItemTreeState.Save(Tabs, null));
        }
        protected override void LoadViewState(object savedState)
        {
            Pair p = (Pair)savedState;
            base.LoadViewState(p.First);
            ItemTreeState.Load(p.Second, c => ((RadTabCollection)c).Count, c => ((RadTabCollection)c).Add(new RadTab()), Tabs, null);
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            int k;
            if (!int.TryParse(postCollection[UniqueID], out k) || k == SelectedIndex) return false;
            SelectedIndex = k;
            return true;
        }

        public void RaisePostDataChangedEvent()
        {
            if (TabClick != null && SelectedTab != null) TabClick(this, new RadTabStripEventArgs(SelectedTab));
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            if (SelectedTab != null && !SelectedTab.Visible)
                for (int i = 0; i < Tabs.Count; i++) if (Tabs[i].Visible) { SelectedIndex = i; break; }
            SelectedIndex = SelectedIndex;
        }

        protected override void RenderContents(HtmlTextWriter w)
        {
            var mp = MultiPage;
            string hidden = ClientID + "_sel";
            w.AddAttribute(HtmlTextWriterAttribute.Type, "hidden");
            w.AddAttribute(HtmlTextWriterAttribute.Id, hidden);
            w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            w.AddAttribute(HtmlTextWriterAttribute.Value, SelectedIndex.ToString());
            w.RenderBeginTag(HtmlTextWriterTag.Input); w.RenderEndTag();
            w.AddAttribute(HtmlTextWriterAttribute.Class, "rtsUL");
            w.RenderBeginTag(HtmlTextWriterTag.Ul);
            ArrayList views = new ArrayList();
            if (mp != null) foreach (RadPageView pv in mp.PageViews) views.Add(pv.ClientID);
            for (int i = 0; i < Tabs.Count; i++)
            {
                RadTab t = Tabs[i];
                if (!t.Visible) continue;
                w.AddAttribute(HtmlTextWriterAttribute.Class, i == SelectedIndex ? "rtsLI rtsSelected" : "rtsLI");
                w.AddStyleAttribute("display", "inline-block");
                w.RenderBeginTag(HtmlTextWriterTag.Li);
                string show = "";
                RadPageView target = t.PageView;
                if (target != null)
                {
                    show = "var v=" + JsArray(views) + ";for(var i=0;i<v.length;i++){var d=document.getElementById(v[i]);if(d)d.style.display=(v[i]=='" + target.ClientID + "')?'':'none';}";
                }
                string click = "document.getElementById('" + hidden + "').value='" + i + "';" +
                    "var l=this.parentNode.parentNode.children;for(var j=0;j<l.length;j++)l[j].className='rtsLI';this.parentNode.className='rtsLI rtsSelected';" + show +
                    (AutoPostBack || TabClick != null ? Page.ClientScript.GetPostBackEventReference(this, "") + ";" : "") + "return false;";
                w.AddAttribute(HtmlTextWriterAttribute.Href, string.IsNullOrEmpty(t.NavigateUrl) ? "#" : ResolveUrl(t.NavigateUrl));
                if (string.IsNullOrEmpty(t.NavigateUrl)) w.AddAttribute(HtmlTextWriterAttribute.Onclick, click);
                w.RenderBeginTag(HtmlTextWriterTag.A);
                w.WriteEncodedText(t.Text);
                w.RenderEndTag();
                w.RenderEndTag();
            }
            w.RenderEndTag();
        }

        static string JsArray(ArrayList a)
        {
            var sb = new System.Text.StringBuilder("[");
            foreach (string s in a) sb.Append(sb.Length > 1 ? "," : "").Append("'").Append(Js(s)).Append("'");
            return sb.Append("]").ToString();
        }
    }

    public enum TabStripOrientation { HorizontalTop, HorizontalBottom, VerticalLeft, VerticalRight }
    public enum TabStripAlign { Left, Center, Right, Justify }

    public class RadPageView : WebControl
    {
        public RadPageView() : base(HtmlTextWriterTag.Div) { }
        public bool Selected { get { var mp = Parent as RadMultiPage; return mp != null && mp.SelectedPageView == this; } set { var mp = Parent as RadMultiPage; if (value && mp != null) mp.SelectedIndex = mp.PageViews.IndexOf(this); } }
        public RadMultiPage MultiPage { get { return Parent as RadMultiPage; } }
        public int Index { get { var mp = MultiPage; return mp != null ? mp.PageViews.IndexOf(this) : -1; } }
        protected override void AddAttributesToRender(HtmlTextWriter w)
        {
            if (!Selected) w.AddStyleAttribute("display", "none");
            base.AddAttributesToRender(w);
        }
    }

    public class PageViewCollection : IEnumerable
    {
        readonly RadMultiPage owner;
        internal PageViewCollection(RadMultiPage owner) { this.owner = owner; }
        ArrayList Views { get { ArrayList a = new ArrayList(); foreach (Control c in owner.Controls) if (c is RadPageView) a.Add(c); return a; } }
        public int Count { get { return Views.Count; } }
        public RadPageView this[int index] { get { return (RadPageView)Views[index]; } }
        public void Add(RadPageView view) { owner.Controls.Add(view); }
        public void Remove(RadPageView view) { owner.Controls.Remove(view); }
        public int IndexOf(RadPageView view) { return Views.IndexOf(view); }
        public IEnumerator GetEnumerator() { return Views.GetEnumerator(); }
    }

    /// <summary>Renders every page view; those not selected are hidden, so their fields still post back.</summary>
    public class RadMultiPage : WebControl
    {
        PageViewCollection views;
        public RadMultiPage() : base(HtmlTextWriterTag.Div) { }
        public PageViewCollection PageViews { get { return views ?? (views = new PageViewCollection(this)); } }
        public int SelectedIndex { get { return (int?)ViewState["SelectedIndex"] ?? 0; } set { ViewState["SelectedIndex"] = value; } }
        public RadPageView SelectedPageView { get { int i = SelectedIndex; return i >= 0 && i < PageViews.Count ? PageViews[i] : null; } }
        /// <summary>
        /// Never read: every page view is still rendered, whereas Telerik renders only the selected
        /// one when this is true.
        /// </summary>
        public bool RenderSelectedPageOnly { get; set; }
        public RadPageView FindPageViewByID(string id) { foreach (RadPageView v in PageViews) if (v.ID == id) return v; return null; }
        protected override void AddParsedSubObject(object obj) { if (obj is Control) Controls.Add((Control)obj); }
    }
}
