// Window that tells the user a long operation is running, written from its callers: shown
// modeless, Ops names the operation, Step the current step; both repaint at once because the
// UI thread stays busy. The caller closes it.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class Waiting : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblOps;
        private System.Windows.Forms.Label lblStep;

        public Waiting()
        {
            this.lblOps = new System.Windows.Forms.Label();
            this.lblStep = new System.Windows.Forms.Label();
            this.SuspendLayout();
            this.lblOps.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblOps.Font = new System.Drawing.Font("Courier New", 11F, System.Drawing.FontStyle.Bold);
            this.lblOps.Name = "lblOps";
            this.lblOps.Size = new System.Drawing.Size(363, 44);
            this.lblOps.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblStep.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblStep.Font = new System.Drawing.Font("Courier New", 11F, System.Drawing.FontStyle.Regular);
            this.lblStep.Name = "lblStep";
            this.lblStep.Size = new System.Drawing.Size(363, 50);
            this.lblStep.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(363, 106);
            this.ControlBox = false;
            this.Controls.Add(this.lblStep);
            this.Controls.Add(this.lblOps);
            this.Cursor = System.Windows.Forms.Cursors.AppStarting;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "Waiting";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Working please wait...";
            this.TopMost = true;
            this.ResumeLayout(false);
        }

        public string Ops
        {
            set { lblOps.Text = value; this.Refresh(); }
        }

        public string Step
        {
            set { lblStep.Text = value; this.Refresh(); }
        }
    }
}
