// Setting dialog written from its caller (Util.ValidateSettings): whether invoices get the memo
// field filled in; FillMemoField is read after OK.
using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class SetMemoField : SetBase
    {
        private System.Windows.Forms.CheckBox chkFillMemoField;

        public SetMemoField()
        {
            this.chkFillMemoField = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            this.chkFillMemoField.Location = new System.Drawing.Point(32, 300);
            this.chkFillMemoField.Name = "chkFillMemoField";
            this.chkFillMemoField.Size = new System.Drawing.Size(557, 24);
            this.chkFillMemoField.Text = "Fill in the memo field";
            this.Controls.Add(this.chkFillMemoField);
            this.Name = "SetMemoField";
            this.ResumeLayout(false);
        }

        public bool FillMemoField
        {
            get { return this.chkFillMemoField.Checked; }
            set { this.chkFillMemoField.Checked = value; }
        }
    }
}
