// Stand-in for Telerik.Web.UI (written from its callers in ASP): ajax manager, loading panel, script manager,
// code block, form decorator and windows. Without the vendor's client library, ajax requests become full postbacks:
// a small script gives $find(id).ajaxRequest(arg), context menus' show(e) and radopen(url, name).
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>
    /// Every shimmed control registers one shared script block per page and a startup line that
    /// stores its client object in window.__rad under its ClientID. That is how $find(id) finds it.
    /// The GetPostBackEventReference call makes the page emit __doPostBack. The manager's object
    /// calls __doPostBack with its UniqueID, so the postback reaches RaisePostBackEvent and raises
    /// AjaxRequest. Scripts queued in ResponseScripts by that handler or by Alert are rendered
    /// inline in the re-rendered page. Windows register a show that calls radopen, and can open at
    /// startup.
    /// </summary>
    internal static class ClientShim
    {
        const string Script =
            "window.__rad=window.__rad||{};" +
            "if(!window.$find)window.$find=function(id){return window.__rad[id]||null;};" +
            "if(!window.radopen)window.radopen=function(u,n){return window.open(u,n||'_blank');};" +
            "window.__radCtx=function(id){return{show:function(e){var d=document.getElementById(id);if(!d)return;e=e||window.event;" +
            "d.style.display='block';d.style.left=(e.pageX||e.clientX||0)+'px';d.style.top=(e.pageY||e.clientY||0)+'px';" +
            "var h=function(){d.style.display='none';document.removeEventListener('click',h);};setTimeout(function(){document.addEventListener('click',h);},0);" +
            "if(e.preventDefault)e.preventDefault();},hide:function(){var d=document.getElementById(id);if(d)d.style.display='none';}," +
            "get_element:function(){return document.getElementById(id);}};};";

        public static void Register(Control c, string objectScript)
        {
            Page p = c.Page;
            if (p == null) return;
            p.ClientScript.GetPostBackEventReference(c, "");
            p.ClientScript.RegisterClientScriptBlock(typeof(ClientShim), "shim", Script, true);
            p.ClientScript.RegisterStartupScript(typeof(ClientShim), c.ClientID, "window.__rad['" + c.ClientID + "']=" + objectScript + ";", true);
        }
    }

    public class AjaxUpdatedControl
    {
        public AjaxUpdatedControl() { }
        public AjaxUpdatedControl(string controlID, string loadingPanelID) { ControlID = controlID; LoadingPanelID = loadingPanelID; }
        public string ControlID { get; set; }
        public string LoadingPanelID { get; set; }
        public bool UpdatePanelRenderMode { get; set; }
    }

    public class AjaxUpdatedControlsCollection : CollectionBase
    {
        public AjaxUpdatedControl this[int index] { get { return (AjaxUpdatedControl)List[index]; } }
        public int Add(AjaxUpdatedControl c) { return List.Add(c); }
    }

    public class AjaxSetting
    {
        public AjaxSetting() { }
        public AjaxSetting(string ajaxControlID) { AjaxControlID = ajaxControlID; }
        public string AjaxControlID { get; set; }
        public AjaxUpdatedControlsCollection UpdatedControls { get; } = new AjaxUpdatedControlsCollection();
    }

    public class AjaxSettingsCollection : CollectionBase
    {
        public AjaxSetting this[int index] { get { return (AjaxSetting)List[index]; } }
        public void Add(AjaxSetting s) { List.Add(s); }
        public void AddAjaxSetting(Control ajaxified, Control updated) { AddAjaxSetting(ajaxified, updated, null); }
        public void AddAjaxSetting(Control ajaxified, Control updated, RadAjaxLoadingPanel panel)
        {
            var s = new AjaxSetting(ajaxified.ID);
            s.UpdatedControls.Add(new AjaxUpdatedControl(updated.ID, panel != null ? panel.ID : null));
            Add(s);
        }
    }

    public class AjaxClientEvents
    {
        public string OnRequestStart { get; set; }
        public string OnResponseEnd { get; set; }
    }

    public class AjaxRequestEventArgs : EventArgs
    {
        public AjaxRequestEventArgs(string argument) { Argument = argument; }
        public string Argument { get; private set; }
    }
    public delegate void RadAjaxControl_AjaxRequestEventHandler(object sender, AjaxRequestEventArgs e);

    /// <summary>Raises AjaxRequest for $find(id).ajaxRequest(arg) (sent as a postback) and writes its ResponseScripts into the page.</summary>
    public class RadAjaxManager : RadWebControl, IPostBackEventHandler
    {
        public AjaxSettingsCollection AjaxSettings { get; } = new AjaxSettingsCollection();
        public AjaxClientEvents ClientEvents { get; } = new AjaxClientEvents();
        public string DefaultLoadingPanelID { get; set; }
        public bool EnableAJAX { get; set; } = true;
        public bool EnableHistory { get; set; }
        public bool EnablePageHeadUpdate { get; set; }
        public StringCollection ResponseScripts { get; } = new StringCollection();
        /// <summary>
        /// In this stub this is always false, because requests arrive as full postbacks, unlike
        /// Telerik, where it is true during an ajax request.
        /// </summary>
        public bool IsAjaxRequest { get { return false; } }
        public event RadAjaxControl_AjaxRequestEventHandler AjaxRequest;

        public static RadAjaxManager GetCurrent(Page page)
        {
            return page == null ? null : FindFirst(page);
        }
        static RadAjaxManager FindFirst(Control root)
        {
            foreach (Control c in root.Controls) { if (c is RadAjaxManager) return (RadAjaxManager)c; var f = FindFirst(c); if (f != null) return f; }
            return null;
        }

        public void Alert(string message) { ResponseScripts.Add("alert('" + Js(message) + "');"); }
        public void Redirect(string url) { Page.Response.Redirect(url); }
        public void RaisePostBackEvent(string eventArgument) { if (AjaxRequest != null) AjaxRequest(this, new AjaxRequestEventArgs(eventArgument)); }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            ClientShim.Register(this, "{ajaxRequest:function(a){__doPostBack('" + UniqueID + "',a);},ajaxRequestWithTarget:function(t,a){__doPostBack(t,a);}}");
        }

        protected override void Render(HtmlTextWriter w)
        {
            if (ResponseScripts.Count == 0) return;
            w.Write("<script type=\"text/javascript\">");
            foreach (string s in ResponseScripts) w.Write(s);
            w.Write("</script>");
        }
    }

    /// <summary>The panel shown during an ajax request; requests are full postbacks here, so it stays hidden.</summary>
    public class RadAjaxLoadingPanel : RadWebControl
    {
        public RadAjaxLoadingPanel() : base(HtmlTextWriterTag.Div) { }
        public int Transparency { get; set; }
        public int InitialDelayTime { get; set; }
        public int MinDisplayTime { get; set; }
        public bool IsSticky { get; set; }
        public string BackgroundPosition { get; set; }
        public static string GetWebResourceUrl(Page page, string resourceName)
        {
            return page.ClientScript.GetWebResourceUrl(typeof(RadAjaxLoadingPanel), resourceName);
        }
        protected override void AddAttributesToRender(HtmlTextWriter w) { base.AddAttributesToRender(w); w.AddStyleAttribute("display", "none"); }
    }

    /// <summary>Renders its content and the controls inside it.</summary>
    public class RadAjaxPanel : RadWebControl
    {
        public RadAjaxPanel() : base(HtmlTextWriterTag.Div) { }
        public string LoadingPanelID { get; set; }
    }


    /// <summary>Holds the page's script settings; the client script it needs is written by the controls themselves.</summary>
    public class RadScriptManager : Control
    {
        public int AsyncPostBackTimeout { get; set; }
        public bool EnablePartialRendering { get; set; }
        public bool EnablePageMethods { get; set; }
        public bool EnableScriptGlobalization { get; set; }
        public bool EnableScriptLocalization { get; set; }
        public bool EnableTheming { get; set; }
        public bool EnableCdn { get; set; }
        public bool OutputCompression { get; set; }
        public static RadScriptManager GetCurrent(Page page) { return page == null ? null : Find(page); }
        static RadScriptManager Find(Control root)
        {
            foreach (Control c in root.Controls) { if (c is RadScriptManager) return (RadScriptManager)c; var f = Find(c); if (f != null) return f; }
            return null;
        }
        public static void RegisterStartupScript(Control control, Type type, string key, string script, bool addScriptTags)
        {
            control.Page.ClientScript.RegisterStartupScript(type, key, script, addScriptTags);
        }
    }

    /// <summary>Holds markup with code blocks; renders its content as any control does.</summary>
    public class RadCodeBlock : Control { }
    public class RadScriptBlock : Control { }

    /// <summary>Styles the page's form elements in the vendor's skin; here the page keeps its own styles.</summary>
    public class RadFormDecorator : RadWebControl
    {
        public FormDecoratorDecoratedControls DecoratedControls { get; set; }
        public string DecorationZoneID { get; set; }
        /// <summary>
        /// In this stub nothing is rendered, so no skin is applied, unlike Telerik, which renders
        /// its decoration.
        /// </summary>
        protected override void Render(HtmlTextWriter writer) { }
    }

    [Flags]
    public enum FormDecoratorDecoratedControls { None = 0, CheckBoxes = 1, Buttons = 2, RadioButtons = 4, Scrollbars = 8, Textbox = 16, Textarea = 32, Fieldset = 64, Label = 128, H4H5H6 = 256, Select = 512, Zone = 1024, GridFormDetailsViews = 2048, ValidationSummary = 4096, LoginControls = 8192, Default = 3, All = 16383 }

    [Flags]
    public enum WindowBehaviors { None = 0, Resize = 1, Minimize = 2, Close = 4, Pin = 8, Maximize = 16, Move = 32, Reload = 64, Default = 127 }

    /// <summary>A window over a page: opened by script (radopen or show()) as a browser window on NavigateUrl.</summary>
    public class RadWindow : RadWebControl
    {
        public string NavigateUrl { get; set; }
        public string Title { get; set; }
        public Unit Left { get; set; }
        public Unit Top { get; set; }
        public bool Modal { get; set; }
        public bool VisibleOnPageLoad { get; set; }
        public bool VisibleStatusbar { get; set; }
        public bool VisibleTitlebar { get; set; }
        public bool DestroyOnClose { get; set; }
        public bool ReloadOnShow { get; set; }
        public bool KeepInScreenBounds { get; set; }
        public bool ShowContentDuringLoad { get; set; }
        public string OpenerElementID { get; set; }
        public string OffsetElementID { get; set; }
        public string OnClientClose { get; set; }
        public string OnClientShow { get; set; }
        public string OnClientPageLoad { get; set; }
        public WindowBehaviors Behaviors { get; set; }
        public WindowBehaviors InitialBehaviors { get; set; }
        public WindowAnimation Animation { get; set; }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            string name = string.IsNullOrEmpty(ID) ? ClientID : ID;
            // The close function here does nothing, unlike Telerik, where close() shuts the
            // window. A window opened with window.open stays open.
            ClientShim.Register(this, "{show:function(){return radopen(" + (string.IsNullOrEmpty(NavigateUrl) ? "null" : "'" + Js(ResolveUrl(NavigateUrl)) + "'") + ",'" + Js(name) + "');},close:function(){}}");
            if (VisibleOnPageLoad && !string.IsNullOrEmpty(NavigateUrl))
                Page.ClientScript.RegisterStartupScript(typeof(RadWindow), ClientID + "_open", "radopen('" + Js(ResolveUrl(NavigateUrl)) + "','" + Js(name) + "');", true);
        }
        /// <summary>
        /// In this stub the window renders no markup, unlike Telerik, which renders the window's
        /// client element. Only the script registered in OnPreRender reaches the page.
        /// </summary>
        protected override void Render(HtmlTextWriter writer) { }
    }

    public enum WindowAnimation { None, Resize, Fade, Slide, FlyIn }

    public class WindowCollection : CollectionBase
    {
        readonly Control owner;
        public WindowCollection(Control owner) { this.owner = owner; }
        public RadWindow this[int index] { get { return (RadWindow)List[index]; } }
        public void Add(RadWindow w) { List.Add(w); owner.Controls.Add(w); }
    }

    public class RadWindowManager : RadWindow
    {
        WindowCollection windows;
        public WindowCollection Windows { get { return windows ?? (windows = new WindowCollection(this)); } }
        public bool PreserveClientState { get; set; }
        /// <summary>
        /// The manager renders just its child controls, which include the windows added through
        /// Windows.Add. Its own Render draws nothing.
        /// </summary>
        protected override void Render(HtmlTextWriter writer) { RenderChildren(writer); }
    }
}
