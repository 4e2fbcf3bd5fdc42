/*
 * A SetBase dialog that lets the user pick one term from a table the caller supplies. The caller
 * assigns QBTerms, and optionally SelectedQBTerm, before the form loads. On load the table is
 * bound to the combo box, and either the given term or the first row is preselected. After OK,
 * SelectedQBTerm reads the chosen row's Id back as a string.
 */
using System;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using System.ComponentModel;
using System.Data;

namespace GarroNex.PlugIn.QBOI
{
    public class SetQBTerms : GarroNex.PlugIn.QBOI.SetBase
    {
        private UltraLabel lblQBTerms;

        private UltraComboEditor cboQBTerms;

        private IContainer components;

        /// <summary>
        /// Read only once, by the Load handler, so it must be assigned through QBTerms before the
        /// form is shown.
        /// </summary>
        private DataTable mQBTerms;

        /// <summary>
        /// An empty value means nothing was requested, and Load then selects the first row instead.
        /// </summary>
        private string mSelectedQBTerm = "";

        public SetQBTerms()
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
            this.lblQBTerms = new Infragistics.Win.Misc.UltraLabel();
            this.cboQBTerms = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            ((System.ComponentModel.ISupportInitialize)(this.cboQBTerms)).BeginInit();
            this.SuspendLayout();
            this.lblQBTerms.Location = new System.Drawing.Point(13, 299);
            this.lblQBTerms.Name = new string(new char[]
            {'l','b','l',
                'Q',
                'B',
                'T',
                'e',
                'r',
                'm',
                's'
            });
            this.lblQBTerms.Size = new System.Drawing.Size(613, 18);
            this.lblQBTerms.TabIndex = 34;
            this.lblQBTerms.Text = new string(new char[]
            {
                'T',
                'e',
                'r',
                'm',
                's'
            });
            this.cboQBTerms.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            this.cboQBTerms.LimitToList = true;
            ((System.Windows.Forms.Control)this.cboQBTerms).Location = new System.Drawing.Point(13, 317);
            this.cboQBTerms.MaxDropDownItems = 16;
            ((System.Windows.Forms.Control)this.cboQBTerms).Name = new string(new char[]
            {
                'c',
                'b',
                'o',
                'Q',
                'B',
                'T',
                'e',
                'r',
                'm',
                's'
            });
            this.cboQBTerms.Nullable = false;
            ((System.Windows.Forms.Control)this.cboQBTerms).Size = new System.Drawing.Size(613, 24);
            this.cboQBTerms.TabIndex = 33;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.lblQBTerms);
            this.Controls.Add(this.cboQBTerms);
            this.Name = new string(new char[]
            {
                'S',
                'e',
                't',
                'Q',
                'B',
                'T',
                'e',
                'r',
                'm',
                's'
            });
            this.ShowInTaskbar = true;
            this.Text = "";
            this.Load += new System.EventHandler(this.SetQBTerms_Load);
            this.Controls.SetChildIndex(this.cboQBTerms, 0);
            this.Controls.SetChildIndex(this.lblQBTerms, 0);
            ((System.ComponentModel.ISupportInitialize)(this.cboQBTerms)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
            return;
        }

        private void SetQBTerms_Load(object sender, EventArgs e)
        {
            this.cboQBTerms.ValueMember = new string(new char[]
            {
                'I',
                'd'
            });
            this.cboQBTerms.DisplayMember = new string(new char[]
            {
                'N',
                'a',
                'm',
                'e'
            });
            this.cboQBTerms.DataSource = this.mQBTerms;
            // The stored term is matched against the Id column, because that column is the
            // ValueMember.
            if (!string.IsNullOrEmpty(this.mSelectedQBTerm))
            {
                this.cboQBTerms.Value = this.mSelectedQBTerm;
            }
            else
            {
                this.cboQBTerms.SelectedIndex = 0;
            }
            return;
        }

        public DataTable QBTerms
        {
            set
            {
                this.mQBTerms = value;
                return;
            }
        }

        /// <summary>
        /// The setter only stores a preselection for Load, while the getter reads the live combo
        /// selection. Set it before showing the form and read it after OK.
        /// </summary>
        public string SelectedQBTerm
        {
            get
            {
                return this.cboQBTerms.SelectedItem.DataValue.ToString();
            }
            set
            {
                this.mSelectedQBTerm = value;
                return;
            }
        }

        /// <summary>
        /// Sets ClosingHandled and the OK result before Close, so the caller sees DialogResult.OK.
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
