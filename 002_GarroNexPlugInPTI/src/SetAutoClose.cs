// Setting dialog written from its caller (Util.ValidateSettings): whether invoiced work orders are
// closed; AutoClose is read after OK.
using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class SetAutoClose : SetBase
    {
        private System.Windows.Forms.CheckBox chkAutoClose;

        public SetAutoClose()
        {
            this.chkAutoClose = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            this.chkAutoClose.Location = new System.Drawing.Point(32, 300);
            this.chkAutoClose.Name = "chkAutoClose";
            this.chkAutoClose.Size = new System.Drawing.Size(557, 24);
            this.chkAutoClose.Text = "Close work orders once invoiced";
            this.Controls.Add(this.chkAutoClose);
            this.Name = "SetAutoClose";
            this.ResumeLayout(false);
        }

        public bool AutoClose
        {
            get { return this.chkAutoClose.Checked; }
            set { this.chkAutoClose.Checked = value; }
        }
    }
}
