// Choice of how to settle a price difference, written from its caller (FixInvoiceProblems), which
// shows PriceDescription and acts on SelectedResolution. The four answers are the keys the caller
// compares, in the caller's order: use the price on this invoice only (A.HB.A(1332)), set the work
// order line's price (1347), set it and the part's retail price (1360), change the Peachtree item's
// price (1379).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// The caller reads the chosen key from SelectedResolution after ShowDialog returns OK. Cancel
    /// or Esc returns Cancel before that key is read.
    /// </summary>
    public class FixPriceDifference : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblPriceDescription;
        private System.Windows.Forms.RadioButton[] options;
        private System.Windows.Forms.Button oOK;
        private System.Windows.Forms.Button oCancel;

        public FixPriceDifference()
        {
            // keys and texts are parallel arrays, matched by index. A new option needs an entry in
            // both at the same position. The loop runs over keys.Length, so a shorter texts array
            // would throw.
            string[] keys = { A.HB.A(1332), A.HB.A(1347), A.HB.A(1360), A.HB.A(1379) };
            string[] texts = {
                "Keep the price difference on this invoice only",
                "Change the price on this work order",
                "Change the price on this work order and the part's retail price in GarroNex",
                "Change the item's price in Peachtree" };
            this.lblPriceDescription = new System.Windows.Forms.Label();
            this.oOK = new System.Windows.Forms.Button();
            this.oCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblPriceDescription.BackColor = System.Drawing.SystemColors.Window;
            this.lblPriceDescription.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.lblPriceDescription.Location = new System.Drawing.Point(0, 0);
            this.lblPriceDescription.Name = "lblPriceDescription";
            this.lblPriceDescription.Size = new System.Drawing.Size(630, 89);
            this.lblPriceDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.Controls.Add(this.lblPriceDescription);
            this.options = new System.Windows.Forms.RadioButton[keys.Length];
            for (int i = 0; i < keys.Length; i++)
            {
                this.options[i] = new System.Windows.Forms.RadioButton();
                // Options stack 30 pixels apart from y = 95. The fourth (i = 3) sits at 185 and
                // ends at 211, above the buttons at y = 225.
                this.options[i].Location = new System.Drawing.Point(10, 95 + i * 30);
                this.options[i].Size = new System.Drawing.Size(610, 26);
                // Tag holds the key that SelectedResolution returns; Text is only what the user
                // sees.
                this.options[i].Tag = keys[i];
                this.options[i].Text = texts[i];
                this.Controls.Add(this.options[i]);
            }
            // Radio buttons in the same container uncheck each other automatically, so at most one
            // is checked. Pre-checking the first one means pressing OK without choosing returns
            // the first key.
            this.options[0].Checked = true;
            this.oOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.oOK.Location = new System.Drawing.Point(518, 225);
            this.oOK.Name = "oOK";
            this.oOK.Size = new System.Drawing.Size(102, 40);
            this.oOK.Text = "OK";
            this.oCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.oCancel.Location = new System.Drawing.Point(10, 225);
            this.oCancel.Name = "oCancel";
            this.oCancel.Size = new System.Drawing.Size(102, 40);
            this.oCancel.Text = "Cancel";
            this.AcceptButton = this.oOK;
            this.CancelButton = this.oCancel;
            this.ClientSize = new System.Drawing.Size(630, 275);
            // ControlBox off and a tool-window border remove the title-bar close button, so the
            // buttons or Esc are the normal ways out.
            this.ControlBox = false;
            this.Controls.Add(this.oOK);
            this.Controls.Add(this.oCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FixPriceDifference";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Resolve price difference";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// This property is write-only and is set by the caller before ShowDialog. The bold 630 ×
        /// 89 label shows its text left-aligned and vertically centred.
        /// </summary>
        public string PriceDescription
        {
            set { this.lblPriceDescription.Text = value; }
        }

        /// <summary>
        /// The getter scans the options in array order and returns the Tag of the first checked
        /// one. It returns null if none is checked, which matches none of the caller's comparisons.
        /// </summary>
        public string SelectedResolution
        {
            get
            {
                foreach (System.Windows.Forms.RadioButton option in this.options)
                    if (option.Checked)
                        return (string)option.Tag;
                return null;
            }
        }
    }
}
