using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Asks how GarroNex parts exported to QuickBooks are created: as inventory items (income, cost
    /// of goods sold and asset accounts) or as non-inventory items (income account), whether they are
    /// taxable (US companies) or which tax code they get (other companies). The accounts and the
    /// taxable flag are kept in the integration settings.
    /// </summary>
    public class SetQBImportInventoryAccounts : SetBase
    {
        private CheckBox chkInventory;
        private CheckBox chkTaxable;
        private ComboBox cboIncome;
        private ComboBox cboCOGS;
        private ComboBox cboAsset;
        private ComboBox cboTaxCode;

        public SetQBImportInventoryAccounts()
        {
            DialogTitle = "Export parts to QuickBooks";
            OptionTitle = "Accounts for new QuickBooks items";
            OptionDescription = "Each part exported to QuickBooks becomes an item booked against an income account; an inventory item also needs a cost of goods sold account and an inventory asset account. Select the item kind and the accounts to use.";
            chkInventory = AddCheck("Create inventory items (track quantity on hand)", 290);
            cboIncome = AddPicker("Income account", 318);
            cboCOGS = AddPicker("Cost of goods sold account", 362);
            cboAsset = AddPicker("Inventory asset account", 406);
            if (Util.QUSA)
                chkTaxable = AddCheck("Items are taxable", 452);
            else
                cboTaxCode = AddPicker("Sales tax code", 452);
            chkInventory.CheckedChanged += delegate { cboCOGS.Enabled = cboAsset.Enabled = chkInventory.Checked; };
            this.ClientSize = new System.Drawing.Size(637, 560);
            this.Name = "SetQBImportInventoryAccounts";
        }

        /// <summary>True when the parts are to become inventory items.</summary>
        public bool ImportPartAsInventory { get { return chkInventory.Checked; } }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Inventory items are offered only when the company tracks quantity on hand.
            chkInventory.Enabled = Util.QBSupportsInventory;
            chkInventory.Checked = Util.QBSupportsInventory;
            cboCOGS.Enabled = cboAsset.Enabled = chkInventory.Checked;
            FillPicker(cboIncome, Util.QBAccounts.Copy(), Util.QDat.QBInventoryIncomeAccountReference);
            FillPicker(cboCOGS, Util.QBAccounts.Copy(), Util.QDat.QBInventoryCOGSAccountRef);
            FillPicker(cboAsset, Util.QBAccounts.Copy(), Util.QDat.QBInventoryAssetAccountRef);
            if (chkTaxable != null)
                chkTaxable.Checked = Util.QDat.ImportItemTaxable;
            if (cboTaxCode != null)
                FillPicker(cboTaxCode, Util.QBTaxCodes.Copy(), Util._ImportPartToQBDefaultTaxCodeId);
        }

        public override void btnOK_Click(object sender, EventArgs e)
        {
            Util.QDat.QBInventoryIncomeAccountReference = PickedID(cboIncome);
            if (chkInventory.Checked)
            {
                Util.QDat.QBInventoryCOGSAccountRef = PickedID(cboCOGS);
                Util.QDat.QBInventoryAssetAccountRef = PickedID(cboAsset);
            }
            if (chkTaxable != null)
                Util.QDat.ImportItemTaxable = chkTaxable.Checked;
            if (cboTaxCode != null)
                Util._ImportPartToQBDefaultTaxCodeId = PickedID(cboTaxCode);
            Util.SaveQBIData();
            base.btnOK_Click(sender, e);
        }
    }
}
