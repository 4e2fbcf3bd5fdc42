/*
 * Shows a small dialog whose combo lists the vendors returned by VendorsWithReceivablePONVList,
 * each stored as a Guid value with its display text. Load fills and localizes the combo and
 * preselects the first entry when there is one. OK and Cancel close the form through AcceptButton
 * and CancelButton, after which the caller reads SelectedVendor.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
namespace GarroNex
{ 
  public class PurchaseOrderReceiptSelectVendor : System.Windows.Forms.Form
	{
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.Misc.UltraButton btnOk;
    private Infragistics.Win.UltraWinEditors.UltraComboEditor cboVendor;
		private System.ComponentModel.Container components = null;

    public PurchaseOrderReceiptSelectVendor()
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
            this.btnCancel = new Infragistics.Win.Misc.UltraButton();
            this.btnOk = new Infragistics.Win.Misc.UltraButton();
            this.cboVendor = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            ((System.ComponentModel.ISupportInitialize)(this.cboVendor)).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 55);
            this.btnCancel.Name = global::A.W.A(10187);
            this.btnCancel.Size = new System.Drawing.Size(124, 28);
            this.btnCancel.TabIndex = 50;
            this.btnCancel.Tag = "";
            this.btnCancel.Text = global::A.W.A(1556);
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Location = new System.Drawing.Point(249, 55);
            this.btnOk.Name = global::A.W.A(10206);
            this.btnOk.Size = new System.Drawing.Size(125, 28);
            this.btnOk.TabIndex = 49;
            this.btnOk.Tag = "";
            this.btnOk.Text = global::A.W.A(1523);
            // 
            // cboVendor
            // 
            this.cboVendor.Location = new System.Drawing.Point(10, 9);
            this.cboVendor.Name = global::A.W.A(122138);
            this.cboVendor.Size = new System.Drawing.Size(364, 24);
            this.cboVendor.TabIndex = 51;
            // 
            // PurchaseOrderReceiptSelectVendor
            // 
            this.AcceptButton = this.btnOk;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(401, 106);
            this.Controls.Add(this.cboVendor);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = global::A.W.A(122157);
            this.ShowInTaskbar = false;
            this.Text = global::A.W.A(122222);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.PurchaseOrderReceiptSelectVendor_Closing);
            this.Load += new System.EventHandler(this.PurchaseOrderReceiptSelectVendor_Load);
            ((System.ComponentModel.ISupportInitialize)(this.cboVendor)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
		#region Private Methods

		private void PurchaseOrderReceiptSelectVendor_Load(object sender, System.EventArgs e)
		{

      GARRATO.GarroNex.BLL.VendorsWithReceivablePONVList vendors = 
        GARRATO.GarroNex.BLL.VendorsWithReceivablePONVList.GetList();

      // Each key is parsed through its string form into a Guid, so a key that is not in Guid
      // format throws FormatException and stops the load.
      foreach (DictionaryEntry d in vendors.BindableList)
      {
        Infragistics.Win.ValueListItem vItem = 
          this.cboVendor.Items.Add(new System.Guid(d.Key.ToString()), d.Value.ToString());      
      }

			//Localize
			Util.Localize(this);

      //Select first item
      if (this.cboVendor.Items.Count > 0)
        cboVendor.SelectedIndex = 0;
		}

		private void PurchaseOrderReceiptSelectVendor_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{

    }

    #endregion

    #region Public Properties and Methods
    /// <summary>
    /// Returns Guid.Empty when nothing is selected, as with an empty vendor list; otherwise the
    /// value is a Guid, because Load adds only Guid values.
    /// </summary>
    public System.Guid SelectedVendor
    {
      get
      {
        if (this.cboVendor.Value == null)
          return System.Guid.Empty;
        return (System.Guid)this.cboVendor.Value;
      }
    }
		#endregion

	}
}
