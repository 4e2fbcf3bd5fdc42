// Confirmation written from its caller (Util.ValidateSettings): shows the Peachtree company that is
// open and its path; OK goes on with that company, Cancel stops.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// The dialog reports its answer only through the DialogResult that ShowDialog returns. Each
    /// button carries its own DialogResult, so no click handlers are needed, and AcceptButton and
    /// CancelButton map Enter to OK and Esc to Cancel.
    /// </summary>
    public class ApproveCompanyFile : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblQuestion;
        /// <summary>
        /// The name and path labels start empty; their text comes only from the two write-only
        /// properties below.
        /// </summary>
        private System.Windows.Forms.Label lblCompanyName;
        private System.Windows.Forms.Label lblCompanyPath;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        public ApproveCompanyFile()
        {
            this.lblQuestion = new System.Windows.Forms.Label();
            this.lblCompanyName = new System.Windows.Forms.Label();
            this.lblCompanyPath = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            // Layout is suspended while every control is sized and placed. ResumeLayout(false)
            // does not force an immediate layout pass; the form lays itself out when shown.
            this.SuspendLayout();
            this.lblQuestion.Location = new System.Drawing.Point(10, 10);
            this.lblQuestion.Size = new System.Drawing.Size(500, 24);
            this.lblQuestion.Text = "Work with this Peachtree company?";
            this.lblCompanyName.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold);
            this.lblCompanyName.Location = new System.Drawing.Point(10, 40);
            this.lblCompanyName.Name = "lblCompanyName";
            this.lblCompanyName.Size = new System.Drawing.Size(500, 24);
            this.lblCompanyPath.Location = new System.Drawing.Point(10, 70);
            this.lblCompanyPath.Name = "lblCompanyPath";
            // The path label is 40 high, against 24 for the others, so a long path can wrap onto a
            // second line instead of being cut off.
            this.lblCompanyPath.Size = new System.Drawing.Size(500, 40);
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            // OK sits at the right edge (408 + 102 = 510) and Cancel at x = 10. That leaves the
            // same 10-pixel margin on both sides of the 520-wide client area.
            this.btnOK.Location = new System.Drawing.Point(408, 120);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(102, 40);
            this.btnOK.Text = "OK";
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 120);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(102, 40);
            this.btnCancel.Text = "Cancel";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            // The buttons end at 120 + 40 = 160, leaving a 10-pixel bottom margin in the 170-high
            // client area.
            this.ClientSize = new System.Drawing.Size(520, 170);
            this.Controls.Add(this.lblQuestion);
            this.Controls.Add(this.lblCompanyName);
            this.Controls.Add(this.lblCompanyPath);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApproveCompanyFile";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Peachtree company";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// This property is write-only and should be set before ShowDialog. Setting null leaves the
        /// label showing empty text.
        /// </summary>
        public string PTCompanyName
        {
            set { this.lblCompanyName.Text = value; }
        }

        public string PTCompanyPath
        {
            set { this.lblCompanyPath.Text = value; }
        }
    }
}
