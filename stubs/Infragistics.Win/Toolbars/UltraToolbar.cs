// Stand-in for UltraToolbar and its collection (Infragistics.Win.UltraWinToolbars), written from its
// callers: a toolbar holds placed tool instances and is shown by its manager as one ToolStrip.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Infragistics.Win.UltraWinToolbars
{
    public abstract class UltraToolbarBase
    {
        protected UltraToolbarBase(string key) { Key = key; NonInheritedTools = new NonInheritedTools(this); }
        /// <summary>The tools placed on this toolbar.</summary>
        public NonInheritedTools NonInheritedTools { get; }
        public string Key { get; set; }
        public string Text { get; set; }
        public object Tag { get; set; }
    }

    public class UltraToolbar : UltraToolbarBase
    {
        private bool visible = true;
        private DockedPosition dockedPosition = DockedPosition.Top;
        internal UltraToolbarsManager manager;

        public UltraToolbar(string key) : base(key) { }

        /// <summary>The tools placed on this toolbar.</summary>
        public ToolsCollection Tools => NonInheritedTools;
        public ToolbarSettings Settings { get; } = new ToolbarSettings();
        public UltraToolbarsManager ToolbarsManager => manager;
        public bool IsMainMenuBar { get; set; }
        /// <summary>
        /// DockedColumn, DockedRow, FloatingSize and FloatingLocation are only stored and nothing
        /// reads them, so here a toolbar is never placed by row or column and never floats;
        /// Infragistics uses them to position docked and floating toolbars.
        /// </summary>
        public int DockedColumn { get; set; }
        public int DockedRow { get; set; }
        public Size FloatingSize { get; set; }
        public Point FloatingLocation { get; set; }
        public bool ShowInToolbarList { get; set; } = true;
        public bool IsStockToolbar { get; set; }
        public int Index => manager == null ? -1 : manager.Toolbars.IndexOf(this);

        public DockedPosition DockedPosition
        {
            get => dockedPosition;
            set { dockedPosition = value; Changed(); }
        }

        public bool Visible
        {
            get => visible;
            set { visible = value; Changed(); }
        }

        internal void Changed() { manager?.ToolbarChanged(this); }
    }

    /// <summary>The tools placed on one toolbar.</summary>
    public class NonInheritedTools : ToolsCollection
    {
        internal NonInheritedTools(UltraToolbarBase owner) : base(owner) { }
    }

    public class ToolbarsCollection : IEnumerable<UltraToolbar>
    {
        private readonly UltraToolbarsManager manager;
        private readonly List<UltraToolbar> list = new List<UltraToolbar>();

        internal ToolbarsCollection(UltraToolbarsManager manager) { this.manager = manager; }

        public int Count => list.Count;
        public UltraToolbar this[int index] => list[index];
        public UltraToolbar this[string key]
        {
            get
            {
                UltraToolbar t = list.Find(x => x.Key == key);
                if (t == null) throw new KeyNotFoundException(key);
                return t;
            }
        }

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public int IndexOf(UltraToolbar toolbar) { return list.IndexOf(toolbar); }

        public UltraToolbar Add(string key)
        {
            UltraToolbar t = new UltraToolbar(key);
            Add(t);
            return t;
        }

        public int Add(UltraToolbar toolbar)
        {
            toolbar.manager = manager;
            list.Add(toolbar);
            toolbar.Changed();
            return list.Count - 1;
        }

        public void AddRange(UltraToolbar[] toolbars) { foreach (UltraToolbar t in toolbars) Add(t); }
        public IEnumerator<UltraToolbar> GetEnumerator() { return ((IEnumerable<UltraToolbar>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
