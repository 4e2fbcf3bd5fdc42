// Stand-in for Infragistics.Win.UltraWinTree (UltraTree), written from its callers in GarroNex: a
// working replacement that keeps its own node model and shows it in a standard TreeView. Selecting a
// node (by the user or in code) raises AfterSelect with the new selection.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// Holds a tree of nodes in its own collections and mirrors the visible ones into a hosted
    /// WinForms TreeView. The TreeView is rebuilt in full after each add, insert, remove, clear or
    /// visibility change, except between BeginInit and EndInit. Each TreeNode's Tag points back to
    /// its node, so the view's select, expand, collapse and check events update the model. The
    /// syncing flag stops changes that code makes to the view from echoing back. Selection holds at
    /// most one node and always goes through SetSelected, which raises BeforeSelect, AfterSelect
    /// and AfterActivate.
    /// </summary>
    public enum NodeConnectorStyle { Default, None, Dotted, Solid, Dashed, Inset }
    public enum AllowCellEdit { Default, NotAllowed, ReadOnly, Full }
    public enum SortType { Default, None, Ascending, Descending }
    public enum ShowExpansionIndicator { Default, Always, Never, CheckOnDisplay, CheckOnExpand }
    public enum SelectType { Default, None, Single, SingleAutoDrag, Extended, ExtendedAutoDrag }
    public enum CellClickAction { Default, ActivateCell, EditCell, SelectNodeOnly, ActivateNodeOnly }
    public enum AllowAutoDragExpand { Default, None, ExpandOnDragHover, ExpandOnDragHoverWhenExpansionIndicatorVisible, ExpandOnDragHoverAndStayExpanded }
    public enum NodeStyle { Default, Standard, CheckBox, CheckBoxTriState, OptionButton, Synchronized }

    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void BeforeNodeSelectEventHandler(object sender, BeforeSelectEventArgs e);
    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);

    public class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }

    public class BeforeSelectEventArgs : CancelEventArgs
    {
        public BeforeSelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { TreeNode = node; }
        public UltraTreeNode TreeNode { get; }
    }

    /// <summary>Node display settings; kept as set (Sort and SelectionType are used).</summary>
    public class Override
    {
        public SortType Sort { get; set; }
        public ShowExpansionIndicator ShowExpansionIndicator { get; set; }
        /// <summary>
        /// Selection stays single here whatever SelectionType says, unlike Infragistics, where
        /// Extended lets several nodes be selected at once.
        /// </summary>
        public SelectType SelectionType { get; set; }
        public DefaultableBoolean ReserveCheckBoxSpace { get; set; }
        public DefaultableBoolean HotTracking { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public UIElementBorderStyle BorderStyleNode { get; set; }
        public DefaultableBoolean AllowPaste { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public DefaultableBoolean AllowCut { get; set; }
        public DefaultableBoolean AllowCopy { get; set; }
        public AllowAutoDragExpand AllowAutoDragExpand { get; set; }
        /// <summary>
        /// This stub never turns on the TreeView's CheckBoxes, so no NodeStyle shows a check box,
        /// unlike Infragistics, where the check box styles draw one on each node.
        /// </summary>
        public NodeStyle NodeStyle { get; set; }
        public Appearance NodeAppearance { get; set; }
        public Appearance SelectedNodeAppearance { get; set; }
        public Appearance ActiveNodeAppearance { get; set; }
        public Appearance HotTrackingNodeAppearance { get; set; }
        public DefaultableBoolean LabelEdit { get; set; }
    }

    public class SelectedNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> list = new List<UltraTreeNode>();
        public SelectedNodesCollection() { }
        internal SelectedNodesCollection(IEnumerable<UltraTreeNode> nodes) { list.AddRange(nodes); }
        public int Count => list.Count;
        public UltraTreeNode this[int index] => list[index];
        public bool Contains(UltraTreeNode node) { return list.Contains(node); }
        public IEnumerator<UltraTreeNode> GetEnumerator() { return ((IEnumerable<UltraTreeNode>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        internal void Set(UltraTreeNode node) { list.Clear(); if (node != null) list.Add(node); }
        internal void Remove(UltraTreeNode node) { list.Remove(node); }
        public void Clear() { foreach (UltraTreeNode n in list.ToArray()) n.Selected = false; }
    }

    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> list = new List<UltraTreeNode>();
        internal UltraTreeNode ParentNode;
        internal UltraTree Tree;

        internal TreeNodesCollection(UltraTree tree, UltraTreeNode parent) { Tree = tree; ParentNode = parent; }

        public int Count => list.Count;
        public UltraTreeNode this[int index] => list[index];
        public UltraTreeNode this[string key]
        {
            get
            {
                UltraTreeNode n = list.Find(x => x.Key == key);
                if (n == null) throw new ArgumentException("Key not found: " + key);
                return n;
            }
        }

        internal UltraTree OwnerTree => ParentNode != null ? ParentNode.Control : Tree;

        public bool Exists(string key) { return list.Exists(x => x.Key == key); }
        public int IndexOf(UltraTreeNode node) { return list.IndexOf(node); }
        public UltraTreeNode Add() { return Add(new UltraTreeNode()); }
        public UltraTreeNode Add(string key) { return Add(new UltraTreeNode(key, key)); }
        public UltraTreeNode Add(string key, string text) { return Add(new UltraTreeNode(key, text)); }
        public UltraTreeNode Add(UltraTreeNode node) { Adopt(node); list.Add(node); Changed(); return node; }
        public void AddRange(UltraTreeNode[] nodes) { foreach (UltraTreeNode n in nodes) { Adopt(n); list.Add(n); } Changed(); }
        public UltraTreeNode Insert(int index, string key, string text) { UltraTreeNode n = new UltraTreeNode(key, text); Adopt(n); list.Insert(index, n); Changed(); return n; }
        public void Remove(UltraTreeNode node) { list.Remove(node); node.parent = null; Changed(); }
        public void RemoveAt(int index) { Remove(list[index]); }
        public void Clear() { list.Clear(); Changed(); }
        public IEnumerator<UltraTreeNode> GetEnumerator() { return ((IEnumerable<UltraTreeNode>)list.ToArray()).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        private void Adopt(UltraTreeNode n) { n.parent = ParentNode; n.ownerCollection = this; }
        private void Changed() { OwnerTree?.Rebuild(); }
    }

    public class UltraTreeNode
    {
        private string text;
        private bool visible = true;
        private bool enabled = true;
        private bool expanded;
        private CheckState checkedState;
        internal UltraTreeNode parent;
        internal TreeNodesCollection ownerCollection;
        internal TreeNode View;

        public UltraTreeNode() { Nodes = new TreeNodesCollection(null, this); }
        public UltraTreeNode(string key) : this() { Key = key; }
        public UltraTreeNode(string key, string text) : this() { Key = key; this.text = text; }

        public string Key { get; set; }
        public object Tag { get; set; }
        public TreeNodesCollection Nodes { get; }
        /// <summary>
        /// Only the first left image is drawn, through the tree's shared image list; right images
        /// and any later left images are never shown, unlike Infragistics, which draws them all.
        /// </summary>
        public List<object> LeftImages { get; } = new List<object>();
        public List<object> RightImages { get; } = new List<object>();
        public AllowCellEdit AllowCellEdit { get; set; }
        public Override Override { get; set; } = new Override();
        public Appearance Appearance { get; set; }
        public UltraTreeNode Parent => parent;
        public UltraTree Control => parent != null ? parent.Control : ownerCollection?.Tree;
        public int Index => ownerCollection == null ? -1 : ownerCollection.IndexOf(this);
        public int Level => parent == null ? 0 : parent.Level + 1;
        public bool HasNodes => Nodes.Count > 0;
        public string FullPath => parent == null ? text : parent.FullPath + "\\" + text;

        public string Text { get => text; set { text = value; if (View != null) View.Text = value; } }
        public bool Enabled { get => enabled; set { enabled = value; if (View != null) View.ForeColor = value ? Color.Empty : SystemColors.GrayText; } }
        public bool Visible { get => visible; set { if (visible == value) return; visible = value; Control?.Rebuild(); } }

        public bool Expanded
        {
            get => expanded;
            set { expanded = value; if (View != null) { if (value) View.Expand(); else View.Collapse(); } }
        }

        public CheckState CheckedState
        {
            get => checkedState;
            set { checkedState = value; if (View != null) View.Checked = value == CheckState.Checked; }
        }

        public bool Selected
        {
            get { UltraTree t = Control; return t != null && t.SelectedNodes.Contains(this); }
            set { Control?.SetSelected(this, value); }
        }

        internal void SetExpandedCore(bool value) { expanded = value; }
        internal void SetCheckedCore(CheckState value) { checkedState = value; }

        public void ExpandAll() { Expanded = true; foreach (UltraTreeNode n in Nodes) n.ExpandAll(); }
        public void CollapseAll() { Expanded = false; foreach (UltraTreeNode n in Nodes) n.CollapseAll(); }
        public void BringIntoView() { BringIntoView(false); }
        /// <summary>
        /// This stub ignores includeChildren and only ensures that the node itself is visible; in
        /// Infragistics, true also scrolls the node's descendants into view.
        /// </summary>
        public void BringIntoView(bool includeChildren) { View?.EnsureVisible(); }
        public void Remove() { ownerCollection?.Remove(this); }
    }

    public class UltraTree : UserControl, ISupportInitialize
    {
        private readonly TreeView view = new TreeView();
        private readonly ImageList images = new ImageList();
        private readonly Dictionary<Image, int> imageIndex = new Dictionary<Image, int>();
        private bool initializing;
        private bool syncing;

        public UltraTree()
        {
            Nodes = new TreeNodesCollection(this, null);
            view.Dock = DockStyle.Fill;
            view.HideSelection = false;
            view.BorderStyle = System.Windows.Forms.BorderStyle.None;
            images.ColorDepth = ColorDepth.Depth32Bit;
            images.ImageSize = new Size(16, 16);
            view.AfterSelect += (s, e) => { if (!syncing && e.Node?.Tag is UltraTreeNode n) SetSelected(n, true); };
            view.AfterExpand += (s, e) => { if (!syncing && e.Node?.Tag is UltraTreeNode n) n.SetExpandedCore(true); };
            view.AfterCollapse += (s, e) => { if (!syncing && e.Node?.Tag is UltraTreeNode n) n.SetExpandedCore(false); };
            view.AfterCheck += (s, e) => { if (!syncing && e.Node?.Tag is UltraTreeNode n) n.SetCheckedCore(e.Node.Checked ? CheckState.Checked : CheckState.Unchecked); };
            Controls.Add(view);
        }

        public TreeNodesCollection Nodes { get; }
        public SelectedNodesCollection SelectedNodes { get; } = new SelectedNodesCollection();
        public Override Override { get; set; } = new Override();
        /// <summary>
        /// The constructor and AddViews read none of NodeConnectorStyle, NodeConnectorColor,
        /// ImageTransparentColor, UseFlatMode, UseOsThemes, Appearance, BorderStyle or ViewStyle,
        /// so they are only stored, unlike Infragistics, where they change how the tree is drawn.
        /// </summary>
        public NodeConnectorStyle NodeConnectorStyle { get; set; }
        public Color NodeConnectorColor { get; set; }
        public Color ImageTransparentColor { get; set; }
        public DefaultableBoolean UseFlatMode { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public object ImageList { get; set; }
        public Appearance Appearance { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public string SettingsKey { get; set; }
        public ViewStyle ViewStyle { get; set; }

        public bool HideSelection { get => view.HideSelection; set => view.HideSelection = value; }
        public int Indent { get => view.Indent; set => view.Indent = value; }
        public bool ShowLines { get => view.ShowLines; set => view.ShowLines = value; }
        public bool ShowRootLines { get => view.ShowRootLines; set => view.ShowRootLines = value; }
        public bool Scrollable { get => view.Scrollable; set => view.Scrollable = value; }

        public UltraTreeNode ActiveNode
        {
            get => SelectedNodes.Count > 0 ? SelectedNodes[0] : null;
            set { if (value != null) value.Selected = true; }
        }

        public event AfterNodeSelectEventHandler AfterSelect;
        public event BeforeNodeSelectEventHandler BeforeSelect;
        public event AfterNodeChangedEventHandler AfterActivate;

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Rebuild(); }

        public UltraTreeNode GetNodeByKey(string key) { return Find(Nodes, key); }

        private static UltraTreeNode Find(TreeNodesCollection nodes, string key)
        {
            foreach (UltraTreeNode n in nodes)
            {
                if (n.Key == key) return n;
                UltraTreeNode c = Find(n.Nodes, key);
                if (c != null) return c;
            }
            return null;
        }

        public void ExpandAll() { foreach (UltraTreeNode n in Nodes) n.ExpandAll(); }
        public void CollapseAll() { foreach (UltraTreeNode n in Nodes) n.CollapseAll(); }

        public UltraTreeNode GetNodeFromPoint(Point point) { return GetNodeFromPoint(point.X, point.Y); }
        public UltraTreeNode GetNodeFromPoint(int x, int y)
        {
            Point p = view.PointToClient(PointToScreen(new Point(x, y)));
            return view.GetNodeAt(p)?.Tag as UltraTreeNode;
        }

        /// <summary>Selects (or deselects) a node, raising BeforeSelect and AfterSelect.</summary>
        internal void SetSelected(UltraTreeNode node, bool value)
        {
            if (value == SelectedNodes.Contains(node)) { if (value && view.SelectedNode != node.View) SyncSelection(); return; }
            SelectedNodesCollection newSel = new SelectedNodesCollection(value ? new[] { node } : new UltraTreeNode[0]);
            BeforeSelectEventArgs b = new BeforeSelectEventArgs(newSel);
            BeforeSelect?.Invoke(this, b);
            if (b.Cancel) { SyncSelection(); return; }
            if (value) SelectedNodes.Set(node); else SelectedNodes.Remove(node);
            SyncSelection();
            AfterSelect?.Invoke(this, new SelectEventArgs(value ? newSel : new SelectedNodesCollection(new[] { node })));
            if (value) AfterActivate?.Invoke(this, new NodeEventArgs(node));
        }

        private void SyncSelection()
        {
            syncing = true;
            try { view.SelectedNode = ActiveNode?.View; }
            finally { syncing = false; }
        }

        /// <summary>Rebuilds the TreeView from the node model (visible nodes only).</summary>
        internal void Rebuild()
        {
            if (initializing) return;
            syncing = true;
            try
            {
                view.BeginUpdate();
                view.Nodes.Clear();
                AddViews(view.Nodes, Nodes);
                view.ImageList = images.Images.Count > 0 ? images : null;
                view.SelectedNode = ActiveNode?.View;
                view.EndUpdate();
            }
            finally { syncing = false; }
        }

        private void AddViews(TreeNodeCollection target, TreeNodesCollection nodes)
        {
            List<UltraTreeNode> ordered = new List<UltraTreeNode>();
            foreach (UltraTreeNode n in nodes) ordered.Add(n);
            if (Override.Sort == SortType.Ascending) ordered.Sort((a, b) => string.Compare(a.Text, b.Text, StringComparison.CurrentCulture));
            else if (Override.Sort == SortType.Descending) ordered.Sort((a, b) => string.Compare(b.Text, a.Text, StringComparison.CurrentCulture));
            foreach (UltraTreeNode n in ordered)
            {
                if (!n.Visible) { n.View = null; continue; }
                TreeNode tn = new TreeNode(n.Text ?? "") { Tag = n };
                int img = ImageIndexOf(n.LeftImages.Count > 0 ? n.LeftImages[0] : null);
                tn.ImageIndex = tn.SelectedImageIndex = img;
                tn.Checked = n.CheckedState == CheckState.Checked;
                if (!n.Enabled) tn.ForeColor = SystemColors.GrayText;
                n.View = tn;
                target.Add(tn);
                AddViews(tn.Nodes, n.Nodes);
                if (n.Expanded) tn.Expand();
            }
        }

        private int ImageIndexOf(object image)
        {
            Image img = image as Image;
            if (img == null && image is int i && ImageList is ImageList il && i >= 0 && i < il.Images.Count) img = il.Images[i];
            if (img == null) return -1;
            int idx;
            if (!imageIndex.TryGetValue(img, out idx))
            {
                images.Images.Add(img);
                idx = images.Images.Count - 1;
                imageIndex[img] = idx;
            }
            return idx;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) images.Dispose();
            base.Dispose(disposing);
        }
    }

    public enum ViewStyle { Default, Standard, Grid, OutlookExpress, FreeForm }
}
