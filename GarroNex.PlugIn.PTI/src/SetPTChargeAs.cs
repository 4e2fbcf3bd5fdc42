/*
 * Shows a dialog, built on SetBase, where the user picks one chargeable item from a DataTable the
 * caller supplies. The caller assigns PTItems and, optionally, the stored SelectedPTItem before
 * the form loads, because the Load handler reads both to bind the combo and choose its starting
 * entry. After OK closes the dialog with DialogResult.OK, SelectedPTItem returns the ID of the
 * chosen row as text.
 */
using System;
using System.Linq;
using System.Data;
using PeachtreeAccounting;
using System.Windows.Forms;


using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;
using System.Drawing;
using Infragistics.Win;

namespace GarroNex.PlugIn.PTI
{
    public class SetPTChargeAs : SetBase
    {
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private System.ComponentModel.IContainer components;

        private System.Data.DataTable ptItems;
        /// <summary>
        /// Stored ID to preselect; the empty string means none was stored, which makes Load pick
        /// the first row.
        /// </summary>
        string selectedPTItemId = "";

        public SetPTChargeAs()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraComboEditor1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Location = new System.Drawing.Point(10, 294);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(613, 19);
            this.ultraLabel2.TabIndex = 32;
            this.ultraLabel2.Text = "What chargeable item are you connecting to in PTI Connect?";
            // 
            // ultraComboEditor1
            // 
            this.ultraComboEditor1.LimitToList = true;
            this.ultraComboEditor1.Location = new System.Drawing.Point(10, 313);
            this.ultraComboEditor1.MaxDropDownItems = 16;
            this.ultraComboEditor1.Name = "ultraComboEditor1";
            this.ultraComboEditor1.Size = new System.Drawing.Size(607, 24);
            this.ultraComboEditor1.TabIndex = 31;

            // 
            // SetPTChargeAs
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.ultraLabel2);
            this.Controls.Add(this.ultraComboEditor1);
            this.Name = "SetPTChargeAs";
            this.Text = "";
            this.Load += new System.EventHandler(this.SetPTChargeAs_Load);
            this.Controls.SetChildIndex(this.ultraComboEditor1, 0);
            this.Controls.SetChildIndex(this.ultraLabel2, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        #region Private methods
        private void SetPTChargeAs_Load(object sender, EventArgs e)
        {
            this.ultraComboEditor1.ValueMember = "ID";
            this.ultraComboEditor1.DisplayMember = "Name";
            this.ultraComboEditor1.DataSource = this.ptItems;
            // With no stored ID the first row is chosen; otherwise the items are scanned for a
            // matching ID, and if none matches this method sets no selection.
            if (selectedPTItemId == "" && ultraComboEditor1.Items.Count > 0)
            {
                this.ultraComboEditor1.SelectedIndex = 0;
            }
            else
            { 
                foreach (Infragistics.Win.ValueListItem ptItem in ultraComboEditor1.Items)
                {
                    // The cast needs the table's ID column to hold strings.
                    if ((string)ptItem.DataValue == selectedPTItemId)
                    {
                        //set selected item to this
                        ultraComboEditor1.SelectedItem = ptItem;
                        break;
                    }
                }
            }
        }
        #endregion
        #region Public properties

        public System.Data.DataTable PTItems
        {
            set 
            { 
                this.ptItems = value; 
            }
        }
        public string SelectedPTItem
        {
            get
            { return ultraComboEditor1.SelectedItem.DataValue.ToString();}
            set
            {//set from stored configuration
                selectedPTItemId = value;
            }
        }
        #endregion
        public override void btnOK_Click(object sender, System.EventArgs e)
        {
            ClosingHandled = true;
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

    }//eoc
}//eons
