/*
 * Shows a dialog, built on SetBase, for choosing a work order status. On load it sets the label
 * from localized text, adds a leading entry keyed by Guid.Empty whose caption depends on
 * PreStatus, then appends each status from the aWorkorderStatus list and selects the one whose ID
 * equals the stored SelectedStatus. Callers set SelectedStatus and PreStatus before the form
 * loads; after OK, SelectedStatus casts the chosen item's value back to a Guid, so Guid.Empty
 * means the leading entry.
 */
using System;
using PeachtreeAccounting;
using System.Windows.Forms;

using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using System.Drawing;
using System.Collections;



namespace GarroNex.PlugIn.PTI
{
    public class SetWOStatus : SetBase
    {
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private System.ComponentModel.IContainer components;
        Guid selectedStatusId = Guid.Empty;
        /// <summary>
        /// Defaults to true, giving the leading entry the caption Before Status Change unless
        /// PreStatus is set to false.
        /// </summary>
        bool isPreStatus = true;

        public SetWOStatus()
        {
            InitializeComponent();
        }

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
            this.ultraComboEditor1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraComboEditor1
            // 
            this.ultraComboEditor1.LimitToList = true;
            this.ultraComboEditor1.Location = new System.Drawing.Point(32, 312);
            this.ultraComboEditor1.Name = "ultraComboEditor1";
            this.ultraComboEditor1.Size = new System.Drawing.Size(557, 24);
            this.ultraComboEditor1.TabIndex = 29;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Location = new System.Drawing.Point(32, 293);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(557, 19);
            this.ultraLabel1.TabIndex = 30;
            // 
            // SetWOStatus
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(637, 408);
            this.Controls.Add(this.ultraLabel1);
            this.Controls.Add(this.ultraComboEditor1);
            this.Name = "SetRPTRemote";
            this.Text = "";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.SetWOStatus_Closing);
            this.Load += new System.EventHandler(this.SetWOStatus_Load);
            this.Controls.SetChildIndex(this.ultraComboEditor1, 0);
            this.Controls.SetChildIndex(this.ultraLabel1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        #region Public properties
        public Guid SelectedStatus
        {
            get
            { return (Guid)this.ultraComboEditor1.SelectedItem.DataValue; }
            set
            { this.selectedStatusId = value; }
        }
        public bool PreStatus
        {
            set
            { this.isPreStatus = value; }
        }

        private void SetWOStatus_Load(object sender, EventArgs e)
        {
            this.ultraLabel1.Text = Util.LocaleText.GetLocalizedText("label");

            GenericNVList statusList = GenericNVList.GetList("aWorkorderStatus", "aID", "aName", true, false, false);

            if (isPreStatus == true)
            {
                // The leading entry is selected first so it stays chosen when the stored ID is
                // Guid.Empty or matches no status; a later match replaces it.
                this.ultraComboEditor1.SelectedItem = this.ultraComboEditor1.Items.Add(Guid.Empty, "Before Status Change");
            }
            else
            {
                this.ultraComboEditor1.SelectedItem = this.ultraComboEditor1.Items.Add(Guid.Empty, "After Status Change");
            }


            foreach (DictionaryEntry s in statusList.BindableList)
            {
                // Each key must be text in Guid format, or the Guid constructor throws.
                Guid key = new Guid(s.Key.ToString());
                Infragistics.Win.ValueListItem statusItem = this.ultraComboEditor1.Items.Add(key, s.Value.ToString());
                if (selectedStatusId == key)
                {
                    this.ultraComboEditor1.SelectedItem = statusItem;
                }
            }   
        }

        private void SetWOStatus_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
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
