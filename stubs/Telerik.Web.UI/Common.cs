// Stand-in for Telerik.Web.UI (written from its callers in ASP): shared bases of the controls.
using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>Base of the controls: a WebControl with a skin name and client-side settings kept as values.</summary>
    public abstract class RadWebControl : WebControl
    {
        protected RadWebControl() { }
        protected RadWebControl(HtmlTextWriterTag tag) : base(tag) { }
        public virtual string Skin { get { return (string)ViewState["Skin"] ?? ""; } set { ViewState["Skin"] = value; } }
        /// <summary>
        /// These three flags and RegisterWithScriptManager are plain properties that default to
        /// false, and nothing in this stub reads them. In Telerik, EnableEmbeddedSkins,
        /// EnableEmbeddedBaseStylesheet and RegisterWithScriptManager default to true and decide
        /// which embedded stylesheets and scripts get registered.
        /// </summary>
        public bool EnableEmbeddedSkins { get; set; }
        public bool EnableEmbeddedBaseStylesheet { get; set; }
        public bool RegisterWithScriptManager { get; set; }
        public bool EnableAjaxSkinRendering { get; set; }

        internal static string Js(string s)
        {
            return (s ?? "").Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "").Replace("\n", "\\n");
        }

        internal static Control FindNear(Control from, string id)
        {
            if (string.IsNullOrEmpty(id)) return null;
            for (Control c = from; c != null; c = c.NamingContainer)
            {
                Control f = c.FindControl(id);
                if (f != null) return f;
                if (c.NamingContainer == null && c.Page != null && c != c.Page) { f = c.Page.FindControl(id); if (f != null) return f; }
            }
            return from.Page != null ? FindDeep(from.Page, id) : null;
        }

        internal static Control FindDeep(Control root, string id)
        {
            foreach (Control c in root.Controls)
            {
                if (c.ID == id) return c;
                Control f = FindDeep(c, id);
                if (f != null) return f;
            }
            return null;
        }
    }

    /// <summary>Base of the items of menus, combos, tabs and panels: a WebControl with Text and Value.</summary>
    public class ControlItem : WebControl, INamingContainer
    {
        public ControlItem() : base(HtmlTextWriterTag.Li) { }
        public virtual string Text { get { return (string)ViewState["Text"] ?? ""; } set { ViewState["Text"] = value; } }
        public virtual string Value { get { return (string)ViewState["Value"] ?? ""; } set { ViewState["Value"] = value; } }
        public virtual bool Selected { get { return (bool?)ViewState["Selected"] ?? false; } set { ViewState["Selected"] = value; } }
        public object DataItem { get; set; }

        /// <summary>Items made in code before they joined the page keep all their settings across postbacks.</summary>
        protected override object SaveViewState()
        {
            ViewState.SetDirty(true);
            return base.SaveViewState();
        }

        public int Index
        {
            get { return Parent != null ? IndexIn(Parent.Controls) : -1; }
        }
        int IndexIn(ControlCollection cc)
        {
            int i = 0;
            foreach (Control c in cc) { if (c == this) return i; if (c.GetType() == GetType() || c is ControlItem) i++; }
            return -1;
        }
    }

    /// <summary>Items kept as child controls of their owner, in order.</summary>
    public class ControlItemCollection<T> : IEnumerable where T : ControlItem
    {
        readonly Control owner;
        readonly ArrayList list = new ArrayList();
        public ControlItemCollection(Control owner) { this.owner = owner; }
        public Control Owner { get { return owner; } }
        public int Count { get { return list.Count; } }
        public T this[int index] { get { return (T)list[index]; } }
        public virtual void Add(T item) { list.Add(item); if (owner != null) owner.Controls.Add(item); }
        /// <summary>
        /// In this stub the list gets the item at index, but the owner's Controls gets it at the
        /// end, so the two orders differ after an Insert. Telerik places the item at that index
        /// among the owner's items.
        /// </summary>
        public void Insert(int index, T item) { list.Insert(index, item); if (owner != null) owner.Controls.Add(item); }
        public void AddRange(IEnumerable items) { foreach (T i in items) Add(i); }
        public void Remove(T item) { if (item == null) return; list.Remove(item); if (owner != null) owner.Controls.Remove(item); }
        public void RemoveAt(int index) { Remove(this[index]); }
        public void Clear() { foreach (T i in new ArrayList(list)) Remove(i); }
        public bool Contains(T item) { return list.Contains(item); }
        public int IndexOf(T item) { return list.IndexOf(item); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
        internal ArrayList List { get { return list; } }
    }

    /// <summary>Saves the number of items at each level so items added in code on a first request come back on postbacks.</summary>
    internal static class ItemTreeState
    {
        public static object Save(IEnumerable items, Func<object, IEnumerable> children)
        {
            ArrayList a = new ArrayList();
            foreach (object i in items) a.Add(children == null ? null : Save(children(i), children));
            return a;
        }

        public static void Load(object state, Func<IEnumerable, int> count, Action<IEnumerable> addNew, IEnumerable items, Func<object, IEnumerable> children)
        {
            ArrayList a = state as ArrayList;
            if (a == null) return;
            while (count(items) < a.Count) addNew(items);
            int k = 0;
            foreach (object i in items)
            {
                if (k >= a.Count) break;
                if (children != null && a[k] != null) Load(a[k], count, addNew, children(i), children);
                k++;
            }
        }
    }

    public class AnimationSettings
    {
        public AnimationType Type { get; set; }
        public int Duration { get; set; }
    }

    public enum AnimationType { None, Linear, InQuad, OutQuad, InOutQuad, InCubic, OutCubic, InOutCubic, InQuart, OutQuart, InOutQuart, InQuint, OutQuint, InOutQuint, InSine, OutSine, InOutSine, InExpo, OutExpo, InOutExpo, InBack, OutBack, InOutBack, InBounce, OutBounce, InOutBounce, InElastic, OutElastic, InOutElastic }
}
