/*
 * Lets the user pick which active GarroNex wholesaler becomes the vendor of parts imported from
 * QuickBooks items. OnLoad lists the wholesalers from Util.AyaVendorList, so that cache must be
 * filled first. It preselects the vendor held in Util._ImportPartToGarroNexDefaultVendorId, and OK
 * writes the pick back to that field before the base handler closes with DialogResult.OK.
 */
using System;
using System.Data;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Asks which GarroNex vendor becomes the wholesaler of the parts imported from QuickBooks
    /// items (Util._ImportPartToGarroNexDefaultVendorId).
    /// </summary>
    public class SetAYImportPartVendor : SetBase
    {
        private ComboBox cboVendor;

        public SetAYImportPartVendor()
        {
            DialogTitle = "Import QuickBooks items as parts";
            OptionTitle = "Wholesaler of the imported parts";
            OptionDescription = "Each QuickBooks item imported into GarroNex becomes a part. Select the vendor that is set as the wholesaler of these parts.";
            // At 299 the label sits just below the description, which ends at 45 + 240 = 285, and
            // the combo box sits 18 pixels lower at 317.
            cboVendor = AddPicker("Wholesaler", 299);
            this.Name = "SetAYImportPartVendor";
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Active wholesalers from the GarroNex vendor cache, keyed on the vendor ID.
            DataTable t = new DataTable();
            t.Columns.Add("ID", typeof(string));
            t.Columns.Add("Name", typeof(string));
            // The key lets FillPicker use Rows.Contains to see whether the stored vendor is still
            // listed; if it is not, the first vendor by name is selected.
            t.PrimaryKey = new DataColumn[] { t.Columns[0] };
            t.DefaultView.Sort = "Name";
            foreach (VendorPickList.VendorPickListInfo v in Util.AyaVendorList)
            {
                if (v.Active && v.VendorType == VendorTypes.Wholesaler)
                    t.Rows.Add(v.ID.ToString(), v.Name);
            }
            FillPicker(cboVendor, t, Util._ImportPartToGarroNexDefaultVendorId.ToString());
        }

        public override void btnOK_Click(object sender, EventArgs e)
        {
            string id = PickedID(cboVendor);
            // With no active wholesalers nothing is picked, PickedID gives "", and this maps it to
            // Guid.Empty instead of letting new Guid("") throw FormatException.
            Util._ImportPartToGarroNexDefaultVendorId = id == "" ? Guid.Empty : new Guid(id);
            base.btnOK_Click(sender, e);
        }
    }
}
