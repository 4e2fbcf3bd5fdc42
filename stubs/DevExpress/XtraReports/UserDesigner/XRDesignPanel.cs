// A stand-in for DevExpress XtraReports' end-user designer panel, written from the project's callers.
// It shows the open report's bands and controls as a tree (with a data preview tab), lets the
// dock panels edit the selected element, and runs report commands through command handlers and
// its menu command service.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;
using DevExpress.XtraReports.UserDesigner.Native;

namespace DevExpress.XtraReports.UserDesigner
{
    public class XRDesignPanel : Panel, ISupportInitialize
    {
        private readonly List<ICommandHandler> handlers = new List<ICommandHandler>();
        private readonly Dictionary<ReportCommand, CommandVisibility> visibility = new Dictionary<ReportCommand, CommandVisibility>();
        private readonly TreeView tree = new TreeView();
        private readonly TabControl tabs = new TabControl();
        private readonly TabPage previewPage = new TabPage("Preview");
        private ReportState reportState = ReportState.None;
        private ReportDesignerHost host;
        private XRControl selected;

        public XRDesignPanel()
        {
            tabs.Dock = DockStyle.Fill;
            TabPage layoutPage = new TabPage("Layout");
            tree.Dock = DockStyle.Fill;
            tree.HideSelection = false;
            tree.AfterSelect += (s, e) => SelectedControl = e.Node.Tag as XRControl;
            layoutPage.Controls.Add(tree);
            tabs.TabPages.Add(layoutPage);
            tabs.TabPages.Add(previewPage);
            tabs.SelectedIndexChanged += (s, e) => { if (tabs.SelectedTab == previewPage) RefreshPreview(); };
            Controls.Add(tabs);
        }

        public XtraReport Report { get; private set; }

        public event ReportStateEventHandler ReportStateChanged;
        internal event EventHandler SelectionChanged;
        internal event EventHandler ReportChanged;

        public ReportState ReportState
        {
            get { return reportState; }
            set
            {
                if (reportState == value) return;
                reportState = value;
                if (ReportStateChanged != null) ReportStateChanged(this, new ReportStateEventArgs(value));
            }
        }

        internal XRControl SelectedControl
        {
            get { return selected; }
            set
            {
                selected = value;
                if (SelectionChanged != null) SelectionChanged(this, EventArgs.Empty);
            }
        }

        internal ReportDesignerHost Host { get { return host; } }

        public void AddCommandHandler(ICommandHandler handler) { handlers.Add(handler); }
        public void RemoveCommandHandler(ICommandHandler handler) { handlers.Remove(handler); }

        public void SetCommandVisibility(ReportCommand command, CommandVisibility visibility)
        {
            this.visibility[command] = visibility;
        }

        public CommandVisibility GetCommandVisibility(ReportCommand command)
        {
            CommandVisibility v;
            if (visibility.TryGetValue(command, out v)) return v;
            return host != null && host.MenuCommands.FindCommand(UICommands.For(command)) != null ? CommandVisibility.All : CommandVisibility.None;
        }

        /// <summary>Runs a command: the command handlers first, then the designer's own command.</summary>
        public void ExecCommand(ReportCommand command)
        {
            bool handled = false;
            foreach (ICommandHandler h in handlers.ToArray())
            {
                if (h.CanHandleCommand(command)) h.HandleCommand(command, new object[0], ref handled);
                if (handled) return;
            }
            if (GetCommandVisibility(command) == CommandVisibility.None || host == null) return;
            host.MenuCommands.GlobalInvoke(UICommands.For(command));
        }

        public void OpenReport(XtraReport report)
        {
            Report = report;
            host = new ReportDesignerHost(this, report);
            AddCommand(ReportCommand.Close, (s, e) => CloseForm());
            // CloseReport closes the whole form in this stub, as Close and Exit do. In the
            // library's designer, CloseReport closes only the current report.
            AddCommand(ReportCommand.CloseReport, (s, e) => CloseForm());
            AddCommand(ReportCommand.Exit, (s, e) => CloseForm());
            AddCommand(ReportCommand.Delete, (s, e) => DeleteSelected());
            // SaveFile asks for a file name every time, the same as SaveFileAs. In the library,
            // SaveFile writes straight to a report that already has a file name.
            AddCommand(ReportCommand.SaveFile, (s, e) => SaveToFile());
            AddCommand(ReportCommand.SaveFileAs, (s, e) => SaveToFile());
            selected = null;
            RefreshTree();
            reportState = ReportState.Opening;
            report.OnDesignerLoaded(new DesignerLoadedEventArgs(host));
            ReportState = ReportState.Opened;
            if (ReportChanged != null) ReportChanged(this, EventArgs.Empty);
            SelectedControl = report;
        }

        private void AddCommand(ReportCommand c, EventHandler h)
        {
            host.MenuCommands.AddCommand(new MenuCommand(h, UICommands.For(c)));
        }

        private void CloseForm()
        {
            Form f = FindForm();
            if (f != null) f.Close();
        }

        private void DeleteSelected()
        {
            if (selected == null || selected == Report || selected.Parent == null) return;
            selected.Parent.Controls.Remove(selected);
            selected = null;
            MarkChanged();
        }

        private void SaveToFile()
        {
            using (SaveFileDialog d = new SaveFileDialog())
            {
                d.Filter = "Report layout (*.repx)|*.repx";
                if (d.ShowDialog(this) != DialogResult.OK) return;
                Report.SaveLayout(d.FileName);
                ReportState = ReportState.Saved;
            }
        }

        /// <summary>Adds a new control of the given type to the selected band (or the detail band).</summary>
        internal void AddControl(Type t)
        {
            if (Report == null) return;
            XRControl parent = selected as Band;
            if (parent == null || parent is XtraReportBase) parent = Report.Bands[BandKind.Detail];
            if (parent == null)
            {
                parent = new DetailBand();
                Report.Bands.Add((Band)parent);
            }
            XRControl c = (XRControl)Activator.CreateInstance(t);
            // A name here is the type name without its first two characters, lowercased, plus the
            // parent's child count plus one. For example, an XRLabel added to a band that has two
            // controls becomes "label3". The number depends only on that one parent. So two bands
            // can each get a "label1", and a name can repeat after a deletion. The library's
            // designer keeps component names unique within the report.
            c.Name = t.Name.Substring(2).ToLowerInvariant() + (parent.Controls.Count + 1);
            c.Width = 100;
            c.Height = 20;
            parent.Controls.Add(c);
            MarkChanged();
            SelectedControl = c;
        }

        /// <summary>Called after an edit of the report: state Changed, views refreshed.</summary>
        internal void MarkChanged()
        {
            RefreshTree();
            ReportState = ReportState.Changed;
            if (ReportChanged != null) ReportChanged(this, EventArgs.Empty);
        }

        private void RefreshTree()
        {
            tree.BeginUpdate();
            tree.Nodes.Clear();
            if (Report != null) tree.Nodes.Add(Node(Report));
            tree.ExpandAll();
            tree.EndUpdate();
        }

        private static TreeNode Node(XRControl c)
        {
            string label = (string.IsNullOrEmpty(c.Name) ? c.GetType().Name : c.Name)
                + (c.DataField != "" ? " [" + c.DataField + "]" : c.Text != "" && !(c is Band) ? " \"" + c.Text + "\"" : "");
            TreeNode n = new TreeNode(label);
            n.Tag = c;
            foreach (XRControl child in c.Controls) n.Nodes.Add(Node(child));
            return n;
        }

        private void RefreshPreview()
        {
            previewPage.Controls.Clear();
            if (Report == null) return;
            Report.CreateDocument();
            PreviewView v = new PreviewView(Report.PrintingSystem.Document);
            v.Dock = DockStyle.Fill;
            previewPage.Controls.Add(v);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>The designer host handed to DesignerLoaded: its services (the design panel, menu commands, toolbox).</summary>
    internal class ReportDesignerHost : IDesignerHost
    {
        private readonly ServiceContainer services = new ServiceContainer();
        private readonly XtraReport report;
        private readonly Container container = new Container();

        public ReportDesignerHost(XRDesignPanel panel, XtraReport report)
        {
            this.report = report;
            MenuCommands = new ReportMenuCommandService();
            Toolbox = new ReportToolboxService();
            services.AddService(typeof(XRDesignPanel), panel);
            services.AddService(typeof(IMenuCommandService), MenuCommands);
            services.AddService(typeof(IToolboxService), Toolbox);
            services.AddService(typeof(IDesignerHost), this);
        }

        public ReportMenuCommandService MenuCommands { get; private set; }
        public ReportToolboxService Toolbox { get; private set; }

        public object GetService(Type serviceType) { return services.GetService(serviceType); }
        public void AddService(Type serviceType, object serviceInstance) { services.AddService(serviceType, serviceInstance); }
        public void AddService(Type serviceType, object serviceInstance, bool promote) { services.AddService(serviceType, serviceInstance, promote); }
        public void AddService(Type serviceType, ServiceCreatorCallback callback) { services.AddService(serviceType, callback); }
        public void AddService(Type serviceType, ServiceCreatorCallback callback, bool promote) { services.AddService(serviceType, callback, promote); }
        public void RemoveService(Type serviceType) { services.RemoveService(serviceType); }
        public void RemoveService(Type serviceType, bool promote) { services.RemoveService(serviceType, promote); }

        public IContainer Container { get { return container; } }
        public bool InTransaction { get { return false; } }
        /// <summary>
        /// This is false even while DesignerLoaded runs, and InTransaction is always false. A
        /// designer host reports true for Loading while the root component is being loaded.
        /// </summary>
        public bool Loading { get { return false; } }
        public IComponent RootComponent { get { return report; } }
        public string RootComponentClassName { get { return report.GetType().FullName; } }
        public string TransactionDescription { get { return ""; } }

        /// <summary>
        /// These events drop their subscriptions, so they never fire in this stub. A designer host
        /// raises them on activation, on load completion and around transactions.
        /// </summary>
        public event EventHandler Activated { add { } remove { } }
        public event EventHandler Deactivated { add { } remove { } }
        public event EventHandler LoadComplete { add { } remove { } }
        public event DesignerTransactionCloseEventHandler TransactionClosed { add { } remove { } }
        public event DesignerTransactionCloseEventHandler TransactionClosing { add { } remove { } }
        public event EventHandler TransactionOpened { add { } remove { } }
        public event EventHandler TransactionOpening { add { } remove { } }

        public void Activate() { }
        public IComponent CreateComponent(Type componentClass) { return CreateComponent(componentClass, null); }

        public IComponent CreateComponent(Type componentClass, string name)
        {
            IComponent c = (IComponent)Activator.CreateInstance(componentClass);
            container.Add(c, name);
            return c;
        }

        /// <summary>
        /// The transaction's commit and cancel do nothing in this stub. Changes made inside one are
        /// neither grouped nor rolled back, and TransactionOpening/Closed are not raised.
        /// </summary>
        public DesignerTransaction CreateTransaction() { return new Transaction(""); }
        public DesignerTransaction CreateTransaction(string description) { return new Transaction(description); }
        public void DestroyComponent(IComponent component) { container.Remove(component); component.Dispose(); }
        /// <summary>
        /// This returns null for every component in this stub. A designer host returns the designer
        /// attached to a component that has one.
        /// </summary>
        public IDesigner GetDesigner(IComponent component) { return null; }
        public Type GetType(string typeName) { return typeof(XtraReport).Assembly.GetType(typeName) ?? Type.GetType(typeName); }

        private class Transaction : DesignerTransaction
        {
            public Transaction(string d) : base(d) { }
            protected override void OnCancel() { }
            protected override void OnCommit() { }
        }
    }

    internal class ReportMenuCommandService : IMenuCommandService
    {
        private readonly List<MenuCommand> commands = new List<MenuCommand>();
        private readonly DesignerVerbCollection verbs = new DesignerVerbCollection();

        public DesignerVerbCollection Verbs { get { return verbs; } }
        public void AddCommand(MenuCommand command) { commands.Add(command); }
        public void AddVerb(DesignerVerb verb) { verbs.Add(verb); }
        public MenuCommand FindCommand(CommandID commandID) { return commands.Find(c => c.CommandID.Equals(commandID)); }

        public bool GlobalInvoke(CommandID commandID)
        {
            MenuCommand c = FindCommand(commandID);
            if (c == null || !c.Enabled) return false;
            c.Invoke();
            return true;
        }

        public void RemoveCommand(MenuCommand command) { commands.Remove(command); }
        public void RemoveVerb(DesignerVerb verb) { verbs.Remove(verb); }
        /// <summary>
        /// This shows nothing in this stub, whereas the library's designer opens a context menu at
        /// the given point.
        /// </summary>
        public void ShowContextMenu(CommandID menuID, int x, int y) { }
    }

    /// <summary>The report controls a user can add, by category ("" = all).</summary>
    internal class ReportToolboxService : IToolboxService
    {
        private readonly List<ToolboxItem> items = new List<ToolboxItem>();
        private ToolboxItem selectedItem;

        public ReportToolboxService()
        {
            // This toolbox offers only XRLabel, XRLine, XRPanel and XRPageInfo, under one
            // category. The library's toolbox lists many more report controls, such as tables and
            // pictures.
            foreach (Type t in new Type[] { typeof(XRLabel), typeof(XRLine), typeof(XRPanel), typeof(XRPageInfo) })
                items.Add(new ToolboxItem(t));
        }

        public event EventHandler Changed;

        public CategoryNameCollection CategoryNames { get { return new CategoryNameCollection(new string[] { "Standard Controls" }); } }
        public string SelectedCategory { get; set; } = "Standard Controls";

        /// <summary>
        /// Creators are ignored in this stub, so data formats registered here never produce toolbox
        /// items.
        /// </summary>
        public void AddCreator(ToolboxItemCreatorCallback creator, string format) { }
        public void AddCreator(ToolboxItemCreatorCallback creator, string format, IDesignerHost host) { }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, IDesignerHost host) { AddToolboxItem(toolboxItem); }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, string category, IDesignerHost host) { AddToolboxItem(toolboxItem); }
        public void AddToolboxItem(ToolboxItem toolboxItem) { items.Add(toolboxItem); OnChanged(); }
        public void AddToolboxItem(ToolboxItem toolboxItem, string category) { AddToolboxItem(toolboxItem); }
        public ToolboxItem DeserializeToolboxItem(object serializedObject) { return serializedObject as ToolboxItem; }
        public ToolboxItem DeserializeToolboxItem(object serializedObject, IDesignerHost host) { return serializedObject as ToolboxItem; }
        public ToolboxItem GetSelectedToolboxItem() { return selectedItem; }
        public ToolboxItem GetSelectedToolboxItem(IDesignerHost host) { return selectedItem; }
        public ToolboxItemCollection GetToolboxItems() { return new ToolboxItemCollection(items.ToArray()); }
        public ToolboxItemCollection GetToolboxItems(IDesignerHost host) { return GetToolboxItems(); }
        /// <summary>
        /// The category argument is ignored in this stub: every overload returns the same full item
        /// list, and added items take no category.
        /// </summary>
        public ToolboxItemCollection GetToolboxItems(string category) { return GetToolboxItems(); }
        public ToolboxItemCollection GetToolboxItems(string category, IDesignerHost host) { return GetToolboxItems(); }
        public bool IsSupported(object serializedObject, IDesignerHost host) { return serializedObject is ToolboxItem; }
        public bool IsSupported(object serializedObject, ICollection filterAttributes) { return serializedObject is ToolboxItem; }
        public bool IsToolboxItem(object serializedObject) { return serializedObject is ToolboxItem; }
        public bool IsToolboxItem(object serializedObject, IDesignerHost host) { return serializedObject is ToolboxItem; }
        public void Refresh() { OnChanged(); }
        public void RemoveCreator(string format) { }
        public void RemoveCreator(string format, IDesignerHost host) { }
        public void RemoveToolboxItem(ToolboxItem toolboxItem) { items.Remove(toolboxItem); OnChanged(); }
        public void RemoveToolboxItem(ToolboxItem toolboxItem, string category) { RemoveToolboxItem(toolboxItem); }
        public void SelectedToolboxItemUsed() { selectedItem = null; }
        public object SerializeToolboxItem(ToolboxItem toolboxItem) { return toolboxItem; }
        /// <summary>
        /// This never sets a cursor and always returns false, so a selected toolbox item gives no
        /// drag cursor in this stub.
        /// </summary>
        public bool SetCursor() { return false; }
        public void SetSelectedToolboxItem(ToolboxItem toolboxItem) { selectedItem = toolboxItem; }

        private void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }
}

namespace DevExpress.XtraReports.UserDesigner.Native
{
    /// <summary>Menu command ids of the designer's report commands.</summary>
    public static class UICommands
    {
        private static readonly Guid Group = new Guid("5b0f3c2e-6f0e-4d0a-9a43-7c8f7e2d1a10");

        public static CommandID For(ReportCommand command) { return new CommandID(Group, (int)command); }

        public static readonly CommandID Closing = For(ReportCommand.Close);
    }
}
