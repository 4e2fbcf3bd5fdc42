using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Asks which QuickBooks sales tax code customers exported from GarroNex get (the no-tax code
    /// makes them non-taxable) and keeps the choice in the integration settings.
    /// </summary>
    public class SetQBImportCustomerTaxCode : SetBase
    {
        private ComboBox cboTaxCode;

        public SetQBImportCustomerTaxCode()
        {
            DialogTitle = "Export clients to QuickBooks";
            OptionTitle = "Sales tax code for new QuickBooks customers";
            OptionDescription = "Each client exported to QuickBooks becomes a customer. Select the sales tax code these customers are given; choose the no-tax code for customers that are not taxed.";
            cboTaxCode = AddPicker("Sales tax code", 299);
            this.Name = "SetQBImportCustomerTaxCode";
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            FillPicker(cboTaxCode, Util.QBTaxCodes.Copy(), Util.QDat.CustomerTaxCodeDefault);
        }

        public override void btnOK_Click(object sender, EventArgs e)
        {
            Util.QDat.CustomerTaxCodeDefault = PickedID(cboTaxCode);
            Util.SaveQBIData();
            base.btnOK_Click(sender, e);
        }
    }
}
