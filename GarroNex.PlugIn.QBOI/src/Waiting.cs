/*
 * Shows a small borderless-close window with two centred text lines, an operation in bold and a
 * step below it, while long work keeps the UI thread busy. The constructor builds both labels by
 * hand, and the write-only Ops and Step setters repaint at once so progress stays visible without
 * the message loop running. On load the window takes the plugin's colours and forces itself to the
 * front.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using Microsoft.Win32;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.QBOI
{
    /*====================================
     * 
     * This file contains a number of clas-nested things for use around the plugin
     * 
     *--------------------------------------
    */
    
    //Modal popup that will say "wait" while
    //many events that don't refresh in the main thread take over
    public class Waiting : System.Windows.Forms.Form
    {
        /// <summary>
        /// lblOps is the bold top line that Ops sets; lblStep is the regular line under it that
        /// Step sets.
        /// </summary>
        Infragistics.Win.Misc.UltraLabel lblOps;
        Infragistics.Win.Misc.UltraLabel lblStep;

        public Waiting()
        {
            //Note: using Infragistics.Win.Appearance explicitly because System.Windows.Forms also has an Appearance type
            Infragistics.Win.Appearance flOpsAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance flStepAppearance = new Infragistics.Win.Appearance();

            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Waiting));
            this.lblOps = new Infragistics.Win.Misc.UltraLabel();
            this.lblStep = new Infragistics.Win.Misc.UltraLabel();
            // Layout is suspended while the labels and form are set up, then resumed at the end
            // without forcing an immediate layout pass.
            this.SuspendLayout();

            flOpsAppearance.TextHAlignAsString = "Center";
            flOpsAppearance.TextVAlignAsString = "Middle";

            this.lblOps.Appearance = flOpsAppearance;
            this.lblOps.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None;
            this.lblOps.Cursor = System.Windows.Forms.Cursors.AppStarting;

            this.lblOps.Dock = DockStyle.Top;
            this.lblOps.Font = new System.Drawing.Font("Courier New", 11.0f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOps.Location = new System.Drawing.Point(0, 0);
            // The control's Name is "lblWorking", not "lblOps", so any lookup by name must use
            // that string.
            this.lblOps.Name = "lblWorking";
            this.lblOps.Size = new System.Drawing.Size(363, 44);
            this.lblOps.TabIndex = 0;

            flStepAppearance.TextHAlignAsString = "Center";
            flStepAppearance.TextVAlignAsString = "Middle";

            this.lblStep.Appearance = flStepAppearance;
            this.lblStep.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None;
            this.lblStep.Cursor = System.Windows.Forms.Cursors.AppStarting;

            this.lblStep.Dock = DockStyle.Top;
            this.lblStep.Font = new System.Drawing.Font("Courier New", 11.0f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // The Y of 44 matches lblOps' height, though top docking decides the final position.
            this.lblStep.Location = new System.Drawing.Point(0, 44);
            this.lblStep.Name = "lblStep";
            this.lblStep.Size = new System.Drawing.Size(363, 50);
            this.lblStep.TabIndex = 1;

            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.BackColor = System.Drawing.SystemColors.Window;
            // The height of 106 fits the 44 and 50 pixel labels plus 12 pixels to spare.
            this.ClientSize = new System.Drawing.Size(363, 106);
            // With no control box and a fixed tool window border, the user has no button to close
            // the window and must wait for the caller.
            this.ControlBox = false;
            // Docking handles the last-added control first, so adding lblStep before lblOps puts
            // lblOps at the top with lblStep beneath it.
            this.Controls.Add(this.lblStep);
            this.Controls.Add(this.lblOps);
            this.Cursor = System.Windows.Forms.Cursors.AppStarting;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Waiting";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Working please wait...";
            this.Load += new System.EventHandler(this.Waiting_Load);
            this.ResumeLayout(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Refresh repaints right away, since a caller that is blocking the UI thread would leave a
        /// plain text change unpainted.
        /// </summary>
        public string Ops
        {
            set
            {
                lblOps.Text = value;
                this.Refresh();
            }
        }

        public string Step
        {
            set
            {
                lblStep.Text = value;
                this.Refresh();
            }
        }

        private void Waiting_Load(object sender, EventArgs e)
        {
            //Set colors and/or back image if applicable for business color or unique image
            Util.SetControlBackQBOIColor(this);

            //bring to front trick
            WindowState = FormWindowState.Minimized;  // set the window state to minimized. 
            Show();                                   // make window visible. got minimized  
            WindowState = FormWindowState.Normal;     // now set the window state to normal.. so it position is retored. 
        }

        /// <summary>
        /// Dispose releases this container only when it is not null.
        /// </summary>
        private System.ComponentModel.Container components = null;
    }
}
