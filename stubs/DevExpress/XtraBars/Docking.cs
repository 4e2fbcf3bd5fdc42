// A stand-in for DevExpress XtraBars' dock panels, written from the project's callers.
// A dock panel is a docked Panel; a tabbed panel shows one child panel at a time with a row of
// buttons to pick it.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraBars.Docking.Helpers;

namespace DevExpress.XtraBars.Docking
{
    public enum DockingStyle { Float, Top, Bottom, Left, Right, Fill }

    public class DockPanelEventArgs : EventArgs
    {
        public DockPanelEventArgs(DockPanel panel) { Panel = panel; }
        public DockPanel Panel { get; private set; }
    }
    public delegate void DockPanelEventHandler(object sender, DockPanelEventArgs e);

    public class DockPanel : Panel
    {
        private DockingStyle dock = DockingStyle.Float;
        private DockPanel activeChild;
        private ToolStrip header;
        private readonly DockLayout layout;

        public DockPanel()
        {
            layout = new DockLayout(this);
        }

        public Guid ID { get; set; }
        public int ImageIndex { get; set; } = -1;
        public Size OriginalSize { get; set; }
        public bool FloatVertical { get; set; }
        /// <summary>
        /// Tabbed is only stored; child panels added to any panel are always shown as tabs, one at
        /// a time, while in DevExpress children form a split container unless Tabbed is set.
        /// </summary>
        public bool Tabbed { get; set; }

        public new DockingStyle Dock
        {
            get { return dock; }
            set
            {
                dock = value;
                switch (value)
                {
                    case DockingStyle.Top: base.Dock = DockStyle.Top; break;
                    case DockingStyle.Bottom: base.Dock = DockStyle.Bottom; break;
                    case DockingStyle.Left: base.Dock = DockStyle.Left; break;
                    case DockingStyle.Right: base.Dock = DockStyle.Right; break;
                    case DockingStyle.Fill: base.Dock = DockStyle.Fill; break;
                    // Float just clears docking and leaves the panel inside its parent, rather
                    // than opening the floating window DevExpress shows.
                    default: base.Dock = DockStyle.None; break;
                }
            }
        }

        public event DockPanelEventHandler ActiveChildChanged;

        public DockPanel ActiveChild
        {
            get { return activeChild; }
            set
            {
                if (activeChild == value) return;
                activeChild = value;
                ShowActive();
                if (ActiveChildChanged != null) ActiveChildChanged(this, new DockPanelEventArgs(value));
            }
        }

        /// <summary>The layout of the panel's children (which child is shown).</summary>
        internal DockLayout WindowLayout { get { return layout; } }

        internal void ShowActive()
        {
            foreach (Control c in Controls)
            {
                DockPanel p = c as DockPanel;
                if (p != null) p.Visible = p == activeChild;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            DockPanel p = e.Control as DockPanel;
            if (p == null) return;
            p.Dock = DockingStyle.Fill;
            if (header == null)
            {
                header = new ToolStrip();
                header.Dock = DockStyle.Top;
                header.GripStyle = ToolStripGripStyle.Hidden;
                Controls.Add(header);
            }
            ToolStripButton b = new ToolStripButton(p.Text == "" ? p.Name : p.Text);
            b.Click += (s, a) => ActiveChild = p;
            p.TextChanged += (s, a) => b.Text = p.Text == "" ? p.Name : p.Text;
            header.Items.Add(b);
            header.SendToBack();
            p.BringToFront();
            if (activeChild == null) activeChild = p;
            ShowActive();
        }
    }
}

namespace DevExpress.XtraBars.Docking.Helpers
{
    public class DockLayout
    {
        private readonly DockPanel owner;
        private int myActivePanelIndex = -1;

        internal DockLayout(DockPanel owner) { this.owner = owner; }

        /// <summary>Shows the child at the active index without raising ActiveChildChanged.</summary>
        internal void CreateAutoHideContainers()
        {
            if (myActivePanelIndex < 0 || myActivePanelIndex >= owner.Controls.Count) return;
            foreach (Control c in owner.Controls)
            {
                DockPanel p = c as DockPanel;
                if (p != null) p.Visible = c == owner.Controls[myActivePanelIndex];
            }
        }
    }
}
