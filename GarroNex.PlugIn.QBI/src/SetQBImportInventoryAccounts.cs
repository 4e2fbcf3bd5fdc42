/*
 * Fills three account pickers from the shared QuickBooks account cache, each preselected with the
 * account reference already stored in the settings. When OK is pressed, the IDs picked in the
 * three boxes are written back into those settings and saved before the base OK handling runs.
 */
using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Asks which QuickBooks accounts new inventory items get when GarroNex parts are exported
	/// (income, cost of goods sold, asset) and keeps the choice in the integration settings.
	/// </summary>
	public class SetQBImportInventoryAccounts : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboIncome;
		private ComboBox cboCOGS;
		private ComboBox cboAsset;

		public SetQBImportInventoryAccounts()
		{
			DialogTitle = "Export parts to QuickBooks";
			OptionTitle = "Accounts for new QuickBooks inventory items";
			OptionDescription = "Each part exported to QuickBooks becomes an inventory item, which QuickBooks books against an income account, a cost of goods sold account and an asset account. Select the accounts to use.";
			cboIncome = AddPicker("Income account", 299);
			cboCOGS = AddPicker("Cost of goods sold account", 349);
			cboAsset = AddPicker("Inventory asset account", 399);
			this.ClientSize = new System.Drawing.Size(637, 508);
			this.Name = "SetQBImportInventoryAccounts";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			// Each picker is handed its own copy of the account table rather than the one shared
			// table.
			FillPicker(cboIncome, Util.QBAccounts.Copy(), Util.QDat.QBInventoryIncomeAccountReference);
			FillPicker(cboCOGS, Util.QBAccounts.Copy(), Util.QDat.QBInventoryCOGSAccountRef);
			FillPicker(cboAsset, Util.QBAccounts.Copy(), Util.QDat.QBInventoryAssetAccountRef);
		}

		public override void btnOK_Click(object sender, EventArgs e)
		{
			// All three references are assigned first so the single save that follows stores them
			// together.
			Util.QDat.QBInventoryIncomeAccountReference = PickedID(cboIncome);
			Util.QDat.QBInventoryCOGSAccountRef = PickedID(cboCOGS);
			Util.QDat.QBInventoryAssetAccountRef = PickedID(cboAsset);
			Util.SaveQBIData();
			base.btnOK_Click(sender, e);
		}
	}
}
