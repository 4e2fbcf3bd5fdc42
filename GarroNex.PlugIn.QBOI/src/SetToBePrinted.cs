/*
 * A SetBase dialog with a single checkbox. ToBePrinted reads and writes that checkbox directly, so
 * a caller can set it before showing the dialog and read it after OK.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

namespace GarroNex.PlugIn.QBOI
{
    public class SetToBePrinted : GarroNex.PlugIn.QBOI.SetBase
    {
        private CheckBox chkToBePrinted;

        private IContainer components;

        public SetToBePrinted()
        {
            this.InitializeComponent();
            return;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.chkToBePrinted = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            this.chkToBePrinted.Location = new System.Drawing.Point(16, 302);
            this.chkToBePrinted.Name = new string(new char[]
            {
                'c',
                'h',
                'k',
                'T',
                'o',
                'B',
                'e',
                'P',
                'r',
                'i',
                'n',
                't',
                'e',
                'd'
            });
            this.chkToBePrinted.Size = new System.Drawing.Size(367, 28);
            this.chkToBePrinted.TabIndex = 29;
            this.chkToBePrinted.Text = new string(new char[]
            {
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                'T',
                'o',
                ' ',
                'B',
                'e',
                ' ',
                'P',
                'r',
                'i',
                'n',
                't',
                'e',
                'd',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' ',
                ' '
            });
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.chkToBePrinted);
            this.Name = new string(new char[]
            {
                'S',
                'e',
                't',
                'T',
                'o',
                'B',
                'e',
                'P',
                'r',
                'i',
                'n',
                't',
                'e',
                'd'
            });
            this.ShowInTaskbar = true;
            this.Text = "";
            this.Load += new System.EventHandler(this.SetWOStatus_Load);
            this.Controls.SetChildIndex(this.chkToBePrinted, 0);
            this.ResumeLayout(false);
            return;
        }

        private void SetWOStatus_Load(object sender, EventArgs e)
        {
            return;
        }

        /// <summary>
        /// There is no backing field. The control exists as soon as the constructor has run
        /// InitializeComponent, so this property works before the form is shown.
        /// </summary>
        public bool ToBePrinted
        {
            get
            {
                return this.chkToBePrinted.Checked;
            }
            set
            {
                this.chkToBePrinted.Checked = value;
                return;
            }
        }

        /// <summary>
        /// Marks closing as handled and returns OK to the caller.
        /// </summary>
        public override void btnOK_Click(object sender, EventArgs e)
        {
            base.ClosingHandled = true;
            base.DialogResult = System.Windows.Forms.DialogResult.OK;
            base.Close();
            return;
        } 
    }
}
