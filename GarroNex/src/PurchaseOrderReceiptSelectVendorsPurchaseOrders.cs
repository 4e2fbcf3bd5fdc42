/*
 * Lists one vendor's receivable purchase orders in a grid and lets the user tick the ones to
 * receive. The constructor stores the vendor Guid, and Load later uses it to fetch the list. Load
 * then restores the saved grid layout, hides the Guid column and locks every column except a
 * boolean selection column, which it adds or relabels. On an OK close, the Guids of ticked rows go
 * into a one-column DataSet exposed by SelectedPurchaseOrders. The layout and form customization
 * are saved however the form closes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
namespace GarroNex
{ 
  public class PurchaseOrderReceiptSelectVendorsPurchaseOrders : System.Windows.Forms.Form
	{
		private Infragistics.Win.UltraWinGrid.UltraGrid grdData;
		private System.ComponentModel.Container components = null;
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.Misc.UltraButton btnOk;
    private System.Guid _vendor;
    /// <summary>
    /// Stays null until the form closes with OK; after that it holds one table with a Guid row per
    /// ticked purchase order.
    /// </summary>
    private System.Data.DataSet _dsSelection;



    public PurchaseOrderReceiptSelectVendorsPurchaseOrders(System.Guid SelectedVendor)
		{			
			InitializeComponent();
      _vendor = SelectedVendor;

		}

		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.grdData = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.btnOk = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.grdData)).BeginInit();
			this.SuspendLayout();
			// 
			// grdData
			// 
			this.grdData.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.grdData.Cursor = System.Windows.Forms.Cursors.Default;
			this.grdData.Location = new System.Drawing.Point(0, 0);
			this.grdData.Name = global::A.W.A(9303);
			this.grdData.Size = new System.Drawing.Size(456, 207);
			this.grdData.TabIndex = 0;
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(10, 235);
			this.btnCancel.Name = global::A.W.A(10187);
			this.btnCancel.Size = new System.Drawing.Size(124, 28);
			this.btnCancel.TabIndex = 52;
			this.btnCancel.Tag = "";
			this.btnCancel.Text = global::A.W.A(1556);
			// 
			// btnOk
			// 
			this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOk.Location = new System.Drawing.Point(322, 235);
			this.btnOk.Name = global::A.W.A(10206);
			this.btnOk.Size = new System.Drawing.Size(125, 28);
			this.btnOk.TabIndex = 51;
			this.btnOk.Tag = "";
			this.btnOk.Text = global::A.W.A(1523);
			// 
			// PurchaseOrderReceiptSelectVendorsPurchaseOrders
			// 
			this.AcceptButton = this.btnOk;
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(456, 273);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOk);
			this.Controls.Add(this.grdData);
			this.Name = global::A.W.A(122271);
			this.ShowInTaskbar = false;
			this.Text = global::A.W.A(122366);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.PurchaseOrderReceiptSelectVendorsPurchaseOrders_Closing);
			this.Load += new System.EventHandler(this.PurchaseOrderReceiptSelectVendorsPurchaseOrders_Load);
			((System.ComponentModel.ISupportInitialize)(this.grdData)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Private Methods

		private void PurchaseOrderReceiptSelectVendorsPurchaseOrders_Load(object sender, System.EventArgs e)
		{
      this.Icon = global::A.B.PurchaseOrderReceipt16icon;


      this.grdData.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
      //Default our grid
      GARRATO.GarroNex.BLL.PurchaseOrderListReceivableForVendor _list = GARRATO.GarroNex.BLL.PurchaseOrderListReceivableForVendor.GetList(this._vendor);
      this.grdData.DataSource = _list;
			//Load last used layout and customizations
			Util.FetchGridLayout(global::A.W.A(122271),"",this.grdData);
      this.grdData.DisplayLayout.Bands[0].Columns[global::A.W.A(9769)].Hidden = true;//hide guid column
			//Localize
			Util.Localize(this);
      //Make all columns but the checkbox not editable
      foreach (UltraGridColumn col in this.grdData.DisplayLayout.Bands[0].Columns)
      {
        // ActivateOnly lets cells take focus without being edited; the selection column is
        // switched back to AllowEdit below.
        col.CellActivation = Activation.ActivateOnly;
      }


      // A restored layout may already contain the selection column, so only its caption is
      // localized again; otherwise it is added as an unbound column.
      if (this.grdData.DisplayLayout.Bands[0].Columns.Exists(global::A.W.A(99585)))
      {
        this.grdData.DisplayLayout.Bands[0].Columns[global::A.W.A(99585)].Header.Caption = Util._ControlText.GetLocalizedText(global::A.W.A(122449));
      }
      else
      {

        UltraGridColumn chkCol = this.grdData.DisplayLayout.Bands[0].Columns.Add(global::A.W.A(99585), Util._ControlText.GetLocalizedText(global::A.W.A(122449)));
      }
      // Typing the column as bool is what lets Closing read ticked cells as bool values.
      this.grdData.DisplayLayout.Bands[0].Columns[global::A.W.A(99585)].DataType = typeof(bool);
      this.grdData.DisplayLayout.Bands[0].Columns[global::A.W.A(99585)].CellActivation = Activation.AllowEdit;
			//Load form customization
			Util.LoadFormCustomization(global::A.W.A(122271), this, null, false);
		}

		private void PurchaseOrderReceiptSelectVendorsPurchaseOrders_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
      // With no row ticked, DialogResult is switched to Cancel, so the caller sees Cancel and
      // SelectedPurchaseOrders holds an empty table rather than null.
      if (this.DialogResult == DialogResult.OK)
      {
        //Save selected
        this._dsSelection = new System.Data.DataSet();
        System.Data.DataTable dt = this._dsSelection.Tables.Add();
        System.Data.DataColumn dcol = this._dsSelection.Tables[0].Columns.Add(global::A.W.A(97165), typeof(System.Guid));
        foreach (UltraGridRow row in this.grdData.Rows)
        {
          object selected = row.Cells[global::A.W.A(99585)].Value;
          // Cells that were never ticked may hold null rather than false; that fails the type test
          // and counts as not selected.
          if (selected is bool && (bool)selected)
          {
            System.Data.DataRow r = this._dsSelection.Tables[0].NewRow();
            r[global::A.W.A(97165)] = (System.Guid)row.Cells[global::A.W.A(9769)].Value;
            System.Guid purchaseOrder = (System.Guid)row.Cells[global::A.W.A(9769)].Value;
            this._dsSelection.Tables[0].Rows.Add(r);
          }
        }
        //If none selected - cancel
        if (this._dsSelection.Tables[0].Rows.Count < 1)
          this.DialogResult = DialogResult.Cancel;
      }
			//Save last used layout
			Util.SaveGridLayout(global::A.W.A(122271),"","",grdData);
			//Save form customization
			Util.SaveFormCustomization(global::A.W.A(122271),this,null,false);
    }
      #endregion

    #region Public Properties and Methods
    
    /// <summary>
    /// Read after ShowDialog returns; it is null unless the form closed through OK.
    /// </summary>
    public System.Data.DataSet SelectedPurchaseOrders
    {
      get
      {
        return this._dsSelection;
      }
    }
		#endregion

	}
}
