using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Asks which income account the service items made from exported GarroNex rates are booked
    /// against, and whether they are taxable (US companies) or which tax code they get (other
    /// companies). The account and the taxable flag are kept in the integration settings.
    /// </summary>
    public class SetQBImportServiceRateAccounts : SetBase
    {
        private ComboBox cboIncome;
        private CheckBox chkTaxable;
        private ComboBox cboTaxCode;

        public SetQBImportServiceRateAccounts()
        {
            DialogTitle = "Export rates to QuickBooks";
            OptionTitle = "Account for new QuickBooks service items";
            OptionDescription = "Each rate exported to QuickBooks becomes a service item booked against an income account. Select the account to use.";
            cboIncome = AddPicker("Income account", 299);
            if (Util.QUSA)
                chkTaxable = AddCheck("Items are taxable", 345);
            else
                cboTaxCode = AddPicker("Sales tax code", 345);
            this.ClientSize = new System.Drawing.Size(637, 460);
            this.Name = "SetQBImportServiceRateAccounts";
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            FillPicker(cboIncome, Util.QBAccounts.Copy(), Util.QDat.QBServiceIncomeAccountRef);
            if (chkTaxable != null)
                chkTaxable.Checked = Util.QDat.ImportItemTaxable;
            if (cboTaxCode != null)
                FillPicker(cboTaxCode, Util.QBTaxCodes.Copy(), Util._ImportRateToQBDefaultTaxCodeId);
        }

        public override void btnOK_Click(object sender, EventArgs e)
        {
            Util.QDat.QBServiceIncomeAccountRef = PickedID(cboIncome);
            if (chkTaxable != null)
                Util.QDat.ImportItemTaxable = chkTaxable.Checked;
            if (cboTaxCode != null)
                Util._ImportRateToQBDefaultTaxCodeId = PickedID(cboTaxCode);
            Util.SaveQBIData();
            base.btnOK_Click(sender, e);
        }
    }
}
