// Base of the plug-in's one-setting dialogs (SetWOStatus, SetPTChargeAs, SetMemoField, SetAutoClose),
// written from its callers: a title, the option's name and description above the place (y 290 on)
// where each dialog puts its own control, and OK / Cancel below. A dialog that is closed any other
// way than through btnOK_Click answers Cancel.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    public class SetBase : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblDialogTitle;
        private System.Windows.Forms.Label lblOptionTitle;
        private System.Windows.Forms.Label lblOptionDescription;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        /// <summary>
        /// Set by btnOK_Click (and its overrides) before closing with OK.
        /// </summary>
        protected bool ClosingHandled = false;

        public SetBase()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.lblDialogTitle = new System.Windows.Forms.Label();
            this.lblOptionTitle = new System.Windows.Forms.Label();
            this.lblOptionDescription = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblDialogTitle.BackColor = System.Drawing.SystemColors.Window;
            this.lblDialogTitle.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblDialogTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Bold);
            this.lblDialogTitle.Name = "lblDialogTitle";
            this.lblDialogTitle.Size = new System.Drawing.Size(637, 48);
            this.lblDialogTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblOptionTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.lblOptionTitle.Location = new System.Drawing.Point(10, 60);
            this.lblOptionTitle.Name = "lblOptionTitle";
            this.lblOptionTitle.Size = new System.Drawing.Size(613, 24);
            this.lblOptionDescription.Location = new System.Drawing.Point(10, 90);
            this.lblOptionDescription.Name = "lblOptionDescription";
            this.lblOptionDescription.Size = new System.Drawing.Size(613, 195);
            this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.btnOK.Location = new System.Drawing.Point(525, 358);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(102, 40);
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 358);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(102, 40);
            this.btnCancel.Text = "Cancel";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lblOptionDescription);
            this.Controls.Add(this.lblOptionTitle);
            this.Controls.Add(this.lblDialogTitle);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SetBase";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SetBase_FormClosing);
            this.ResumeLayout(false);
        }

        public string DialogTitle
        {
            set { this.Text = value; this.lblDialogTitle.Text = value; }
        }

        public string OptionTitle
        {
            set { this.lblOptionTitle.Text = value; }
        }

        public string OptionDescription
        {
            set { this.lblOptionDescription.Text = value; }
        }

        public virtual void btnOK_Click(object sender, System.EventArgs e)
        {
            ClosingHandled = true;
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

        private void SetBase_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (!ClosingHandled)
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
    }
}
