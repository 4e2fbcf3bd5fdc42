// Link details of one GarroNex item, written from its caller (Map): the item, what it is linked to,
// and a box that, cleared on a linked item, removes the link after OK. Unlinked items can't be
// linked here, so the box is then read-only.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class AyaMapDetails : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblObject;
        private System.Windows.Forms.CheckBox chkLinked;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private string linkedTo = "";

        public AyaMapDetails()
        {
            this.lblObject = new System.Windows.Forms.Label();
            this.chkLinked = new System.Windows.Forms.CheckBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblObject.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold);
            this.lblObject.Location = new System.Drawing.Point(10, 10);
            this.lblObject.Name = "lblObject";
            this.lblObject.Size = new System.Drawing.Size(480, 40);
            this.chkLinked.Location = new System.Drawing.Point(10, 60);
            this.chkLinked.Name = "chkLinked";
            this.chkLinked.Size = new System.Drawing.Size(480, 40);
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(388, 110);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(102, 40);
            this.btnOK.Text = "OK";
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 110);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(102, 40);
            this.btnCancel.Text = "Cancel";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(500, 160);
            this.Controls.Add(this.lblObject);
            this.Controls.Add(this.chkLinked);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AyaMapDetails";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Link details";
            this.Load += new System.EventHandler(this.AyaMapDetails_Load);
            this.ResumeLayout(false);
        }

        private void AyaMapDetails_Load(object sender, EventArgs e)
        {
            this.chkLinked.Text = "Linked to: " + linkedTo;
            this.chkLinked.Enabled = this.chkLinked.Checked;
        }

        public string ObjectDescription
        {
            set { this.lblObject.Text = value; }
        }

        public string LinkedToDescription
        {
            set { linkedTo = value; }
        }

        public bool IsLinked
        {
            get { return this.chkLinked.Checked; }
            set { this.chkLinked.Checked = value; }
        }
    }
}
