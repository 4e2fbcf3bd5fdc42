// Confirmation written from its caller (Map): lists the names (DTRows, column "name") of the
// GarroNex items about to be linked to the Peachtree item named in ToLabel; OK links them.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class LinkAyaObjectToQBConfirm : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblTo;
        private System.Windows.Forms.DataGridView grid;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private DataTable dtRows;

        public LinkAyaObjectToQBConfirm()
        {
            this.lblTo = new System.Windows.Forms.Label();
            this.grid = new System.Windows.Forms.DataGridView();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblTo.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblTo.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold);
            this.lblTo.Name = "lblTo";
            this.lblTo.Size = new System.Drawing.Size(500, 36);
            this.grid.AllowUserToAddRows = false;
            this.grid.AllowUserToDeleteRows = false;
            this.grid.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.grid.Location = new System.Drawing.Point(0, 40);
            this.grid.Name = "grid";
            this.grid.ReadOnly = true;
            this.grid.RowHeadersVisible = false;
            this.grid.Size = new System.Drawing.Size(500, 250);
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(388, 300);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(102, 40);
            this.btnOK.Text = "OK";
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 300);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(102, 40);
            this.btnCancel.Text = "Cancel";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(500, 350);
            this.Controls.Add(this.grid);
            this.Controls.Add(this.lblTo);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Name = "LinkAyaObjectToQBConfirm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Confirm link";
            this.Load += new System.EventHandler(this.LinkAyaObjectToQBConfirm_Load);
            this.ResumeLayout(false);
        }

        private void LinkAyaObjectToQBConfirm_Load(object sender, EventArgs e)
        {
            this.grid.DataSource = dtRows;
        }

        public string ToLabel
        {
            set { this.lblTo.Text = value; }
        }

        public DataTable DTRows
        {
            set { dtRows = value; }
        }
    }
}
