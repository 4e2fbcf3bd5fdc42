using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Asks which QuickBooks income account new service items get when GarroNex rates are
	/// exported and keeps the choice in the integration settings.
	/// </summary>
	public class SetQBImportServiceRateAccounts : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboIncome;

		public SetQBImportServiceRateAccounts()
		{
			DialogTitle = "Export rates to QuickBooks";
			OptionTitle = "Account for new QuickBooks service items";
			OptionDescription = "Each rate exported to QuickBooks becomes a service item, which QuickBooks books against an income account. Select the account to use.";
			cboIncome = AddPicker("Income account", 299);
			this.Name = "SetQBImportServiceRateAccounts";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			FillPicker(cboIncome, Util.QBAccounts, Util.QDat.QBServiceIncomeAccountRef);
		}

		public override void btnOK_Click(object sender, EventArgs e)
		{
			Util.QDat.QBServiceIncomeAccountRef = PickedID(cboIncome);
			Util.SaveQBIData();
			base.btnOK_Click(sender, e);
		}
	}
}
