// Stand-in for Infragistics.Win.UltraWinDock (docking panes), written from its callers in GarroNex:
// a working replacement over standard controls. Each dock area is the designer's WindowDockingArea
// (a panel docked to a form edge) holding DockableWindows that host the panes' controls; a splitter
// beside it resizes the area and raises AfterSplitterDrag.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
    public enum AnimationSpeed { Default, Slow, Normal, Fast, StandardSpeed }
    public enum DragWindowStyle { Default, Layered, LayeredIfSupported, Outline, OutlineWithIndicators, ExactTransparent }
    public enum DockedLocation { Floating, DockedLeft, DockedRight, DockedTop, DockedBottom }
    public enum ChildPaneStyle { Default, HorizontalSplit, VerticalSplit, TabGroup, SlidingGroup }

    public delegate void PanesEventHandler(object sender, PanesEventArgs e);
    public delegate void ControlPaneEventHandler(object sender, ControlPaneEventArgs e);
    public delegate void PaneEventHandler(object sender, PaneEventArgs e);

    public class PanesEventArgs : EventArgs
    {
        public PanesEventArgs(DockablePaneBase[] panes) { Panes = panes; }
        public DockablePaneBase[] Panes { get; }
    }

    public class ControlPaneEventArgs : EventArgs
    {
        public ControlPaneEventArgs(DockableControlPane pane) { Pane = pane; }
        public DockableControlPane Pane { get; }
    }

    public class PaneEventArgs : EventArgs
    {
        public PaneEventArgs(DockablePaneBase pane) { Pane = pane; }
        public DockablePaneBase Pane { get; }
    }

    public class PaneSettings
    {
        /// <summary>
        /// The library applies these settings to each pane's caption buttons, docking and dragging.
        /// This stub only stores them and never reads them.
        /// </summary>
        public DefaultableBoolean AllowClose { get; set; }
        public DefaultableBoolean AllowMaximize { get; set; }
        public DefaultableBoolean AllowMinimize { get; set; }
        public DefaultableBoolean AllowPin { get; set; }
        public DefaultableBoolean AllowFloating { get; set; }
        public DefaultableBoolean AllowDockLeft { get; set; }
        public DefaultableBoolean AllowDockRight { get; set; }
        public DefaultableBoolean AllowDockTop { get; set; }
        public DefaultableBoolean AllowDockBottom { get; set; }
        public DefaultableBoolean AllowDragging { get; set; }
        public DefaultableBoolean ShowCaption { get; set; }
        public Appearance CaptionAppearance { get; set; }
        public Appearance ActiveCaptionAppearance { get; set; }
        public Appearance TabAppearance { get; set; }
    }

    public abstract class DockablePaneBase
    {
        private string textTab;
        protected DockablePaneBase() { Key = Guid.NewGuid().ToString(); }
        protected DockablePaneBase(string key) { Key = key; }

        public string Key { get; set; }
        public string Text { get; set; }
        public string TextTab { get => textTab ?? Text ?? ""; set { textTab = value; OnTextChanged(); } }
        public Size Size { get; set; }
        public PaneSettings Settings { get; } = new PaneSettings();
        public DockAreaPane DockAreaPane { get; internal set; }
        public UltraDockManager Manager => DockAreaPane?.Manager;
        public bool Closed { get; set; }
        public bool Pinned { get; set; } = true;
        public Size ActualSize => ActualSizeCore();
        public object Tag { get; set; }

        protected virtual Size ActualSizeCore() { return Size; }
        internal virtual void OnTextChanged() { }
    }

    /// <summary>A pane that shows one control.</summary>
    public class DockableControlPane : DockablePaneBase
    {
        private Control control;

        public DockableControlPane() { }
        public DockableControlPane(string key) : base(key) { }
        public DockableControlPane(Control control) { Control = control; }
        public DockableControlPane(string key, string text, Control control) : base(key) { Text = text; Control = control; }
        /// <summary>
        /// The library uses these parent ids and indexes to place the pane in its docked and
        /// floating groups. This stub ignores all of them except the id, which becomes Key.
        /// </summary>
        public DockableControlPane(Guid id, Guid parentId, int parentIndex, Guid floatingParentId, int floatingParentIndex) : base(id.ToString()) { }

        public Control Control { get => control; set { control = value; } }
        public Size FlyoutSize { get; set; }
        public Rectangle OriginalControlBounds { get; set; }
        /// <summary>
        /// Always false in this stub, unlike the library, where it is true while the pane is flown
        /// out from an unpinned tab.
        /// </summary>
        public bool IsFlyoutPaneDisplayed => false;

        protected override Size ActualSizeCore()
        {
            Control host = DockAreaPane?.Window;
            return host != null ? host.Size : control != null ? control.Size : Size;
        }

        internal override void OnTextChanged() { DockAreaPane?.UpdateCaption(); }
    }

    public class DockablePanesCollection : IEnumerable
    {
        private readonly DockAreaPane owner;
        private readonly List<DockablePaneBase> list = new List<DockablePaneBase>();
        internal DockablePanesCollection(DockAreaPane owner) { this.owner = owner; }
        public int Count => list.Count;
        public DockablePaneBase this[int index] => list[index];
        public DockablePaneBase this[string key] => list.Find(p => p.Key == key);
        public void Add(DockablePaneBase pane) { pane.DockAreaPane = owner; list.Add(pane); }
        public void AddRange(DockablePaneBase[] panes) { foreach (DockablePaneBase p in panes) Add(p); }
        public bool Exists(string key) { return list.Exists(p => p.Key == key); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    /// <summary>A group of panes docked on one edge of the host.</summary>
    public class DockAreaPane : DockablePaneBase
    {
        private Size size;
        internal WindowDockingArea Area;
        internal Control Window;

        public DockAreaPane(DockedLocation location) { DockedLocation = location; Panes = new DockablePanesCollection(this); }
        public DockAreaPane(DockedLocation location, Guid id) : base(id.ToString()) { DockedLocation = location; Panes = new DockablePanesCollection(this); }

        public DockedLocation DockedLocation { get; set; }
        public DockablePanesCollection Panes { get; }
        public ChildPaneStyle ChildPaneStyle { get; set; }
        public new UltraDockManager Manager { get; internal set; }

        public new Size Size
        {
            get => Area != null && Area.Visible ? Area.Size : size;
            set
            {
                size = value;
                if (Area == null) return;
                if (Area.Dock == DockStyle.Left || Area.Dock == DockStyle.Right) Area.Width = value.Width; else Area.Height = value.Height;
            }
        }

        /// <summary>
        /// Empty in this stub, so a changed TextTab reaches no caption or tab on screen, unlike the
        /// library, which shows pane text there.
        /// </summary>
        internal void UpdateCaption() { }
    }

    public class DockAreasCollection : IEnumerable
    {
        private readonly UltraDockManager manager;
        private readonly List<DockAreaPane> list = new List<DockAreaPane>();
        internal DockAreasCollection(UltraDockManager manager) { this.manager = manager; }
        public int Count => list.Count;
        public DockAreaPane this[int index] => list[index];
        public void Add(DockAreaPane pane) { pane.Manager = manager; list.Add(pane); }
        public void AddRange(DockAreaPane[] panes) { foreach (DockAreaPane p in panes) Add(p); }
        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    public class DockableControlPanesCollection : IEnumerable
    {
        private readonly UltraDockManager manager;
        internal DockableControlPanesCollection(UltraDockManager manager) { this.manager = manager; }
        private List<DockableControlPane> All()
        {
            List<DockableControlPane> l = new List<DockableControlPane>();
            foreach (DockAreaPane a in manager.DockAreas)
                foreach (DockablePaneBase p in a.Panes)
                    if (p is DockableControlPane c) l.Add(c);
            return l;
        }
        public int Count => All().Count;
        public DockableControlPane this[int index] => All()[index];
        public DockableControlPane this[string key] => All().Find(p => p.Key == key);
        public DockableControlPane this[Control control] => All().Find(p => p.Control == control);
        public IEnumerator GetEnumerator() { return All().GetEnumerator(); }
    }

    /// <summary>The component that lays out the docked panes of its host control.</summary>
    public class UltraDockManager : Component, ISupportInitialize
    {
        private bool initializing;
        private bool attached;

        public UltraDockManager() { DockAreas = new DockAreasCollection(this); ControlPanes = new DockableControlPanesCollection(this); }
        public UltraDockManager(IContainer container) : this() { container?.Add(this); }

        public DockAreasCollection DockAreas { get; }
        public DockableControlPanesCollection ControlPanes { get; }
        public PaneSettings DefaultPaneSettings { get; } = new PaneSettings();
        public AnimationSpeed AnimationSpeed { get; set; }
        public DragWindowStyle DragWindowStyle { get; set; }
        public Control HostControl { get; set; }
        public string SettingsKey { get; set; }
        public bool ShowCloseButton { get; set; }
        public bool ShowDisabledButtons { get; set; }
        public bool ShowPinButton { get; set; }
        public bool ShowMaximizeButton { get; set; }
        public bool UseDefaultContextMenus { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public int SplitterBarWidth { get; set; } = 4;
        public object WindowStyle { get; set; }
        public Appearance CompressedTabAppearance { get; set; }

        /// <summary>The pane flown out from an unpinned tab; panes stay pinned here, so none.</summary>
        public DockableControlPane FlyoutPane => null;
        /// <summary>
        /// Both overloads do nothing in this stub, unlike the library, where they hide the pane
        /// that is flown out; this matches FlyoutPane always being null.
        /// </summary>
        public void FlyIn() { }
        public void FlyIn(bool animate) { }

        public event PanesEventHandler AfterSplitterDrag;
        /// <summary>
        /// This stub never raises these three events, because no pane flies out and no caption
        /// buttons are drawn. The library raises them when a flyout hides or shows, or when a
        /// pane's caption button is clicked.
        /// </summary>
        public event ControlPaneEventHandler AfterHideFlyout;
        public event ControlPaneEventHandler AfterDisplayFlyout;
        public event ControlPaneEventHandler AfterPaneButtonClick;

        public void BeginInit() { initializing = true; }

        public void EndInit()
        {
            initializing = false;
            Attach();
        }

        /// <summary>Shows each dock area's docking panel with its panes and a splitter beside it.</summary>
        private void Attach()
        {
            if (attached || HostControl == null) return;
            attached = true;
            List<WindowDockingArea> areas = new List<WindowDockingArea>();
            foreach (Control c in HostControl.Controls)
                if (c is WindowDockingArea w && w.Owner == this) areas.Add(w);
            for (int i = 0; i < DockAreas.Count && i < areas.Count; i++)
            {
                DockAreaPane pane = DockAreas[i];
                WindowDockingArea area = areas[i];
                pane.Area = area;
                area.Dock = pane.DockedLocation == DockedLocation.DockedRight ? DockStyle.Right
                    : pane.DockedLocation == DockedLocation.DockedTop ? DockStyle.Top
                    : pane.DockedLocation == DockedLocation.DockedBottom ? DockStyle.Bottom : DockStyle.Left;
                foreach (Control c in area.Controls)
                    if (c is DockableWindow dw) { dw.Dock = DockStyle.Fill; pane.Window = dw; }
                area.Visible = true;

                Splitter splitter = new Splitter { Dock = area.Dock, Width = SplitterBarWidth, Height = SplitterBarWidth };
                int index = HostControl.Controls.GetChildIndex(area);
                HostControl.Controls.Add(splitter);
                HostControl.Controls.SetChildIndex(splitter, index);
                DockAreaPane captured = pane;
                splitter.SplitterMoved += (s, e) =>
                {
                    List<DockablePaneBase> panes = new List<DockablePaneBase>();
                    foreach (DockablePaneBase p in captured.Panes) panes.Add(p);
                    AfterSplitterDrag?.Invoke(this, new PanesEventArgs(panes.ToArray()));
                };
            }
        }
    }

    /// <summary>The panel docked to a host edge that holds a dock area's windows.</summary>
    public class WindowDockingArea : Panel
    {
        public UltraDockManager Owner { get; set; }
    }

    /// <summary>Holds the control of one pane.</summary>
    public class DockableWindow : Panel
    {
        public UltraDockManager Owner { get; set; }
    }

    /// <summary>
    /// The edge strip that shows tabs of unpinned panes; panes stay pinned here, so it stays empty
    /// and hidden (under Mono an empty strip of no height ahead of a form's MdiClient left the
    /// MdiClient drawn over the form's other panels).
    /// </summary>
    public class UnpinnedTabArea : Panel
    {
        public UnpinnedTabArea() { Visible = false; }
        public UltraDockManager Owner { get; set; }
    }

    /// <summary>The sliding host of a flown-out unpinned pane; hidden, as panes stay pinned here.</summary>
    public class AutoHideControl : Panel
    {
        public AutoHideControl() { Visible = false; }
        public UltraDockManager Owner { get; set; }
    }
}
