// A stand-in for the DevExpress end-user designer's bars, items and dock panels, written from the
// project's callers. Command items run their report command on the design panel; the dock panels
// show the report explorer, properties (filtered through XtraReport.FilterControlProperties),
// field list and toolbox of the panel they are attached to.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing.Design;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Docking;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;

namespace DevExpress.XtraReports.UserDesigner
{
    public class DesignBar : Bar { }

    public class CommandBarItem : BarButtonItem
    {
        public ReportCommand Command { get; set; }

        /// <summary>Design panel the item's bar manager works on.</summary>
        internal XRDesignPanel Panel { get; set; }

        protected override void OnClick()
        {
            // An item whose click the form handles runs that handler; otherwise its command runs.
            if (HasClickHandlers) base.OnClick();
            else if (Panel != null) Panel.ExecCommand(Command);
        }

        internal bool HasClickHandlers { get { return ClickSubscribers > 0; } }

        private int ClickSubscribers;

        public new event ItemClickEventHandler ItemClick
        {
            add { base.ItemClick += value; ClickSubscribers++; }
            remove { base.ItemClick -= value; ClickSubscribers--; }
        }
    }

    public class CommandBarCheckItem : CommandBarItem
    {
        public bool Checked { get; set; }
        /// <summary>
        /// CheckedCommand and UncheckedCommand are never run in this stub, and a click does not
        /// toggle Checked. In the library, clicking the item switches its state and runs the
        /// matching command.
        /// </summary>
        public ReportCommand CheckedCommand { get; set; }
        public ReportCommand UncheckedCommand { get; set; }
    }

    public class CommandColorBarItem : CommandBarItem { }

    public class XRZoomBarEditItem : BarEditItem { }
    public class BarDockPanelsListItem : BarItem
    {
        public bool ShowCustomizationItem { get; set; }
        public bool ShowDockPanels { get; set; } = true;
        public bool ShowToolbars { get; set; }
    }
    public class BarReportTabButtonsListItem : BarItem { }
    public class XRBarToolbarsListItem : BarItem { }

    public class RecentlyUsedItemsComboBox : RepositoryItemComboBox { }
    public class DesignRepositoryItemComboBox : RepositoryItemComboBox { }

    public class DesignControlContainer : Panel
    {
        public DesignControlContainer() { Dock = DockStyle.Fill; }
    }

    public class XRDesignBarManager : BarManager
    {
        public XRDesignPanel XRDesignPanel { get; set; }
        public XRDesignDockManager DockManager { get; set; }
        public RepositoryItem FontNameBox { get; set; }
        public BarEditItem FontNameEdit { get; set; }
        public RepositoryItem FontSizeBox { get; set; }
        public BarEditItem FontSizeEdit { get; set; }
        public Bar FormattingToolbar { get; set; }
        public Bar LayoutToolbar { get; set; }
        public Bar Toolbar { get; set; }
        public BarStaticItem HintStaticItem { get; set; }
        public BarEditItem ZoomItem { get; set; }

        public override void EndInit()
        {
            if (XRDesignPanel != null)
            {
                foreach (BarItem item in Items)
                {
                    CommandBarItem c = item as CommandBarItem;
                    if (c == null) continue;
                    c.Panel = XRDesignPanel;
                    if (IsDesignerCommand(c.Command)) c.Enabled = true;
                }
            }
            base.EndInit();
        }

        private static bool IsDesignerCommand(ReportCommand c)
        {
            return c == ReportCommand.Close || c == ReportCommand.CloseReport || c == ReportCommand.Exit
                || c == ReportCommand.Delete || c == ReportCommand.SaveFile || c == ReportCommand.SaveFileAs;
        }
    }

    public class XRDesignDockManager : Component, ISupportInitialize
    {
        private readonly List<DockPanel> rootPanels = new List<DockPanel>();
        private readonly List<string> topZIndexControls = new List<string>();

        public Control Form { get; set; }
        public XRDesignPanel XRDesignPanel { get; set; }
        public DevExpress.Utils.ImageCollectionStreamer ImageStream { get; set; }
        public List<DockPanel> RootPanels { get { return rootPanels; } }
        public List<string> TopZIndexControls { get { return topZIndexControls; } }

        public void BeginInit() { }
        /// <summary>
        /// Both init methods are empty in this stub. Neither RootPanels nor ImageStream is applied,
        /// so the dock manager lays out no panels itself.
        /// </summary>
        public void EndInit() { }
    }

    /// <summary>A dock panel of the designer: shows its content for the attached design panel.</summary>
    public abstract class DesignDockPanel : DockPanel
    {
        private XRDesignPanel designPanel;
        private Control content;

        public XRDesignPanel XRDesignPanel
        {
            get { return designPanel; }
            set
            {
                if (designPanel != null)
                {
                    designPanel.SelectionChanged -= DesignPanelChanged;
                    designPanel.ReportChanged -= DesignPanelChanged;
                }
                designPanel = value;
                if (designPanel == null) return;
                designPanel.SelectionChanged += DesignPanelChanged;
                designPanel.ReportChanged += DesignPanelChanged;
                if (content == null)
                {
                    content = CreateContent();
                    content.Dock = DockStyle.Fill;
                    Control host = this;
                    foreach (Control c in Controls) if (c is DesignControlContainer) host = c;
                    host.Controls.Add(content);
                    content.BringToFront();
                }
            }
        }

        private void DesignPanelChanged(object sender, EventArgs e) { UpdateContent(); }

        protected abstract Control CreateContent();
        protected abstract void UpdateContent();
    }

    public class PropertyGridDockPanel : DesignDockPanel
    {
        private PropertyGrid grid;

        protected override Control CreateContent()
        {
            grid = new PropertyGrid();
            grid.PropertyValueChanged += (s, e) => XRDesignPanel.MarkChanged();
            return grid;
        }

        protected override void UpdateContent()
        {
            XRControl c = XRDesignPanel.SelectedControl;
            grid.SelectedObject = c == null ? null : new FilteredProperties(c);
        }

        /// <summary>Shows the control's properties less those removed by FilterControlProperties.</summary>
        private class FilteredProperties : CustomTypeDescriptor
        {
            private readonly XRControl control;

            public FilteredProperties(XRControl control) : base(TypeDescriptor.GetProvider(control).GetTypeDescriptor(control))
            {
                this.control = control;
            }

            public override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
            {
                Hashtable props = new Hashtable();
                foreach (PropertyDescriptor p in base.GetProperties(attributes))
                    if (p.IsBrowsable && p.Name != "Site" && p.Name != "Container") props[p.Name] = p;
                XtraReport.OnFilterControlProperties(this, new FilterControlPropertiesEventArgs(control, props));
                PropertyDescriptor[] a = new PropertyDescriptor[props.Count];
                props.Values.CopyTo(a, 0);
                return new PropertyDescriptorCollection(a);
            }

            public override PropertyDescriptorCollection GetProperties() { return GetProperties(null); }
            public override object GetPropertyOwner(PropertyDescriptor pd) { return control; }
        }
    }

    public class ReportExplorerDockPanel : DesignDockPanel
    {
        private ListBox list;

        protected override Control CreateContent()
        {
            list = new ListBox();
            list.SelectedIndexChanged += (s, e) =>
            {
                Item i = list.SelectedItem as Item;
                if (i != null && i.Control != XRDesignPanel.SelectedControl) XRDesignPanel.SelectedControl = i.Control;
            };
            return list;
        }

        protected override void UpdateContent()
        {
            list.BeginUpdate();
            list.Items.Clear();
            if (XRDesignPanel.Report != null) Add(XRDesignPanel.Report, 0);
            foreach (Item i in list.Items) if (i.Control == XRDesignPanel.SelectedControl) list.SelectedItem = i;
            list.EndUpdate();
        }

        private void Add(XRControl c, int depth)
        {
            list.Items.Add(new Item { Control = c, Depth = depth });
            foreach (XRControl child in c.Controls) Add(child, depth + 1);
        }

        private class Item
        {
            public XRControl Control;
            public int Depth;
            public override string ToString() { return new string(' ', Depth * 2) + (string.IsNullOrEmpty(Control.Name) ? Control.GetType().Name : Control.Name); }
        }
    }

    public class FieldListDockPanel : DesignDockPanel
    {
        private TreeView tree;

        public bool ShowParametersNode { get; set; } = true;

        protected override Control CreateContent()
        {
            tree = new TreeView();
            // Double-clicking a field binds the selected control to it.
            tree.NodeMouseDoubleClick += (s, e) =>
            {
                XRControl c = XRDesignPanel.SelectedControl;
                if (e.Node.Parent == null || c == null || c is Band) return;
                c.DataField = e.Node.Parent.Text + "." + e.Node.Text;
                XRDesignPanel.MarkChanged();
            };
            return tree;
        }

        protected override void UpdateContent()
        {
            // The tree is rebuilt only when a different report object is opened. A data source
            // that changes on the same report is not picked up until then, unlike the library's
            // field list, which follows data source changes.
            if (tree.Nodes.Count > 0 && tree.Tag == XRDesignPanel.Report) return;
            tree.Tag = XRDesignPanel.Report;
            tree.Nodes.Clear();
            XtraReport r = XRDesignPanel.Report;
            if (r == null) return;
            List<object> sources = new List<object>();
            if (r.DataSource != null) sources.Add(r.DataSource);
            foreach (Band b in r.Bands)
            {
                DetailReportBand d = b as DetailReportBand;
                if (d != null && d.DataSource != null && !sources.Contains(d.DataSource)) sources.Add(d.DataSource);
            }
            foreach (object src in sources)
                foreach (DataTable t in ReportData.ToTables(src, null))
                {
                    TreeNode n = tree.Nodes.Add(t.TableName);
                    foreach (DataColumn c in t.Columns) n.Nodes.Add(c.ColumnName);
                }
            // The Parameters node is always empty in this stub. The library lists the report's
            // parameters under it.
            if (ShowParametersNode) tree.Nodes.Add("Parameters");
        }
    }

    public class ToolBoxDockPanel : DesignDockPanel
    {
        private ListBox list;

        protected override Control CreateContent()
        {
            list = new ListBox();
            list.DoubleClick += (s, e) =>
            {
                ToolboxItem ti = list.SelectedItem as ToolboxItem;
                if (ti == null) return;
                Type t = typeof(XtraReport).Assembly.GetType(ti.TypeName);
                if (t != null) XRDesignPanel.AddControl(t);
            };
            list.DisplayMember = "DisplayName";
            return list;
        }

        protected override void UpdateContent()
        {
            list.Items.Clear();
            if (XRDesignPanel.Host == null) return;
            foreach (ToolboxItem ti in XRDesignPanel.Host.Toolbox.GetToolboxItems()) list.Items.Add(ti);
        }
    }

    public class ErrorListDockPanel : DesignDockPanel
    {
        /// <summary>
        /// This panel shows an empty list that is never filled in this stub, where the library
        /// lists the report's errors.
        /// </summary>
        protected override Control CreateContent() { return new ListBox(); }
        protected override void UpdateContent() { }
    }

    public class GroupAndSortDockPanel : DesignDockPanel
    {
        /// <summary>
        /// This panel stays an empty list in this stub. The library shows the report's grouping and
        /// sorting here for editing.
        /// </summary>
        protected override Control CreateContent() { return new ListBox(); }
        protected override void UpdateContent() { }
    }
}
