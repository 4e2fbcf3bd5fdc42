/*
 * Each test builds or saves its records through the business layer, then opens a screen through
 * JobsBKit.Modal or Edit, which show the form on the fixture's UI thread and run the test's action
 * once it appears. The action types into bound controls with Enter, which writes through the
 * bindings, and clicks a toolbar tool by key. After the dialog returns, the test re-reads the
 * record from the database, so what it checks is what was saved. The shared fixture holds the
 * UI-thread error list and the dialog answer. Tests note the error count before opening and later
 * assert that no new errors appeared.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex;
using Xunit;
using static GarroNex.Tests.Desktop.JobsBKit;

namespace GarroNex.Tests.Desktop
{
    // Record editors of vendors, projects, purchase orders and receipts, regions and security groups,
    // each opened as the program opens it (Util.EditRecord): it shows the record from the database,
    // saves what is entered, and a new record without its required field shows the business
    // layer's broken-rule message. The purchase order's restock requests add order lines. The grid
    // filter's editor offers the security groups.
    [Collection("Desktop")]
    public class JobsBRecordTests
    {
        readonly DesktopFixture fx;
        /// <summary>
        /// Every test instance gets the collection's shared fixture and asks it for the main window
        /// before running; the returned window is not kept.
        /// </summary>
        public JobsBRecordTests(DesktopFixture fx) { this.fx = fx; fx.MainWindow(); }

        [Fact]
        public void VendorEditorShowsAndSaves()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("vendor");
            v.Phone1 = "555-0100";
            // Save returns the stored record, and it replaces the local one so the ID handed to
            // the editor is the saved ID.
            v = (Vendor)v.Save();
            // Edit asserts that Util.EditRecord returned true; if the action's save-and-exit tool
            // does not close the form, Modal closes it afterwards with prompts answered No.
            Edit<VendorInfoForm>(fx, RootObjectTypes.Vendor, v.ID, f =>
            {
                Showing("555-0100", C(f, "txtPhone1"));
                // Setting Text alone would leave the record unchanged; Enter then calls WriteValue
                // on the Text binding, so the vendor gets the new phone without any focus change.
                Enter(C(f, "txtPhone1"), "Text", "555-0199");
                Tool(f, "toolSaveAndExit");
            });
            // GetItem reads the vendor back from the database, so this fails if the tool only
            // changed the form's copy.
            Assert.Equal("555-0199", Vendor.GetItem(v.ID).Phone1);
        }

        [Fact]
        public void VendorEditorShowsAndSavesTheEmail()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("vendor");
            v.Email = "sales@example.com";
            v = (Vendor)v.Save();
            Edit<VendorInfoForm>(fx, RootObjectTypes.Vendor, v.ID, f =>
            {
                // The email box that the "Edit email address" tool shows.
                Showing("sales@example.com", C(f, "txtMailToAddress"));
                Enter(C(f, "txtMailToAddress"), "Text", "orders@example.com");
                Tool(f, "toolSaveAndExit");
            });
            Assert.Equal("orders@example.com", Vendor.GetItem(v.ID).Email);
        }

        [Fact]
        public void ProjectEditorShowsAndSaves()
        {
            Project p = Project.NewItem();
            p.Name = Name("project");
            p = (Project)p.Save();
            // The new name is made before the editor opens because the assertion after it needs
            // the same value.
            string changed = Name("project");
            Edit<ProjectInfoForm>(fx, RootObjectTypes.Project, p.ID, f =>
            {
                Showing(p.Name, C(f, "edName"));
                Enter(C(f, "edName"), "Text", changed);
                Tool(f, "_tool_SaveExit");
            });
            Assert.Equal(changed, Project.GetItem(p.ID).Name);
        }

        [Fact]
        public void PurchaseOrderEditorShowsAndSaves()
        {
            Vendor v = Vendor.NewItem();
            v.Name = Name("po vendor");
            v = (Vendor)v.Save();
            PurchaseOrder po = PurchaseOrder.NewItem();
            po.VendorID = v.ID;
            po.OrderedDate = DateTime.Now;
            po.ExpectedReceiveDate = DateTime.Now.AddDays(7);
            po.Notes = "first";
            po = (PurchaseOrder)po.Save();
            Edit<PurchaseOrderInfoForm>(fx, RootObjectTypes.PurchaseOrder, po.ID, f =>
            {
                Showing("first", C(f, "memNotes"));
                Enter(C(f, "memNotes"), "Text", "second");
                Tool(f, "ToolbarTool_SaveExit");
            });
            Assert.Equal("second", PurchaseOrder.GetItem(po.ID).Notes);
        }

        [Fact]
        public void RestockRequestsAddOrderLines()
        {
            // A part of the vendor's below its minimum stock level in the default warehouse.
            Vendor v = Vendor.NewItem();
            v.Name = Name("restock vendor");
            v = (Vendor)v.Save();
            Part p = Part.NewItem();
            p.PartNumber = Name("PN");
            p.WholesalerID = v.ID;
            p.Cost = 2.5m;
            p = (Part)p.Save();
            // The adjustment gives the part one unit on hand in the default warehouse, which
            // creates the single inventory row changed below.
            Adjust(p, 1);
            PartByWarehouseInventories inv = PartByWarehouseInventories.GetItems(p.ID);
            // A minimum of 10 with 1 on hand puts the part below its minimum, so the restock list
            // should offer it.
            inv[0].MinStockLevel = 10;
            inv.Save();
            // The order is never saved; the dialog adds lines to this in-memory object, which the
            // assertions below inspect directly.
            PurchaseOrder po = PurchaseOrder.NewItem();
            po.VendorID = v.ID;
            // The error count is taken here so NoErrorsSince counts only errors raised while the
            // dialog was open.
            int errors = fx.UiErrors.Count;
            // As the purchase order editor's make-requests tool opens it; the part's row is ticked.
            Assert.True(Modal<PartRestockRequiredByVendorForm, bool>(fx, () =>
            {
                PartRestockRequiredByVendorForm rf = new PartRestockRequiredByVendorForm();
                rf.PartInventoriesToEdit = PartRestockRequiredByVendorList.GetList(v.ID);
                rf.VendorNameToDisplay = v.Name;
                rf.PurchaseOrderToEdit = po;
                // The result is true only when the dialog closes with OK; if Modal had to close
                // it, the result is Cancel, and the assertion fails.
                return rf.ShowDialog() == DialogResult.OK;
            }, f =>
            {
                // Only the first row is ticked; the part-ID assertion below confirms that row was
                // this vendor's part.
                DesktopFixture.Field<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "ultraGridMain").Rows[0].Cells["AddPart"].Value = true;
                Tool(f, "AddItem");
            }));
            Assert.Equal(1, po.OrderItems.Count);
            Assert.Equal(p.ID, po.OrderItems[0].PartID);
            // The quantity ordered is the minimum minus the quantity on hand: 10 − 1 = 9.
            Assert.Equal(9m, po.OrderItems[0].QuantityOrdered);
            // The line's cost comes from the part's Cost of 2.5.
            Assert.Equal(2.5m, po.OrderItems[0].PurchaseOrderCost);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void PurchaseOrderReceiptEditorSavesANewReceipt()
        {
            // The editor asks the purchase order right, which the receipt checks, and binds the
            // received date; the save is confirmed ("ReallySave").
            DateTime received = DateTime.Today.AddDays(-3);
            Guid id = Guid.Empty;
            int errors = fx.UiErrors.Count;
            // NewObjectGuid opens the editor on a new receipt, so its ID is only known from the
            // form's record, captured inside the action.
            Edit<PurchaseOrderReceiptInfoForm>(fx, RootObjectTypes.PurchaseOrderReceipt, AyaBizUtils.NewObjectGuid, f =>
            {
                id = f.PurchaseOrderReceiptToEdit.ID;
                Enter(C(f, "ultraGZDateTimePickerDateReceived"), "Value", received);
                // Yes answers the save confirmation; Modal sets the answer back to Cancel once the
                // dialog returns.
                fx.DialogAnswer = DialogResult.Yes;
                Tool(f, "buttonToolSaveAndExit");
            });
            // Today minus three days has no time part, so an exact equality holds only if the date
            // was stored unchanged.
            Assert.Equal(received, (DateTime)PurchaseOrderReceipt.GetItem(id).ReceivedDate);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void RegionEditorShowsAndSaves()
        {
            Region g = Region.NewItem();
            g.Name = Name("region");
            g = (Region)g.Save();
            string changed = Name("region");
            Edit<RegionInfoForm>(fx, RootObjectTypes.Region, g.ID, f =>
            {
                Showing(g.Name, C(f, "EATBXName"));
                Enter(C(f, "EATBXName"), "Text", changed);
                Tool(f, "SAVE_AND_EXIT");
            });
            Assert.Equal(changed, Region.GetItem(g.ID).Name);
        }

        [Fact]
        public void SecurityGroupEditorShowsAndSaves()
        {
            SecurityGroup g = SecurityGroup.NewItem();
            g.Name = Name("group");
            g = (SecurityGroup)g.Save();
            string changed = Name("group");
            int errors = fx.UiErrors.Count;
            Edit<SecurityGroupInfoForm>(fx, RootObjectTypes.SecurityGroup, g.ID, f =>
            {
                Showing(g.Name, C(f, "txtName"));
                // The rights grid lists each right by its localized object name (the right's Right column).
                var rows = DesktopFixture.Field<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "UltraGrid1").Rows;
                // The rights grid must have one row per right of the group.
                Assert.Equal(g.Rights.Count, rows.Count);
                // The expected name is looked up in Util's private localized text table, as the
                // program itself does, for the first right.
                Assert.Equal(DesktopFixture.Field<LocalizedTextTable>(null, "_ControlText", typeof(Util)).GetLocalizedText(g.Rights[0].Right), rows[0].Cells["ObjectName"].Value);
                Enter(C(f, "txtName"), "Text", changed);
                // This editor's tool key is "Save"; if it leaves the form open, Modal closes it
                // afterwards.
                Tool(f, "Save");
            });
            Assert.Equal(changed, SecurityGroup.GetItem(g.ID).Name);
            NoErrorsSince(fx, errors);
        }

        [Fact]
        public void SecurityGroupApplyToAllWithClearedLevelChangesNothing()
        {
            // The level combo cleared, then "apply to all": no right changes and nothing fails.
            SecurityGroup g = SecurityGroup.NewItem();
            g.Name = Name("group");
            g = (SecurityGroup)g.Save();
            // The level is read before the editor opens, so it can be compared with the form's
            // copy after "apply to all".
            SecurityLevelTypes first = g.Rights[0].SecurityLevel;
            Edit<SecurityGroupInfoForm>(fx, RootObjectTypes.SecurityGroup, g.ID, f =>
            {
                ((Infragistics.Win.UltraWinToolbars.ComboBoxTool)DesktopFixture.Field<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(f, "mainMenu").Tools["SecurityLevel"]).Value = null;
                // If the assertion below fails inside the action, Modal rethrows it wrapped in an
                // InvalidOperationException with the form's name.
                Tool(f, "SecurityLevelApplyToAll");
                Assert.Equal(first, f.SecurityGroupToEdit.Rights[0].SecurityLevel);
            });
        }

        [Fact]
        public void GridFilterEditorOffersTheSecurityGroups()
        {
            SecurityGroup g = SecurityGroup.NewItem();
            g.Name = Name("group");
            g = (SecurityGroup)g.Save();
            // The filter's "security group only" choice lists the groups it may be kept to.
            Modal<GridFilterInfoForm, bool>(fx, () => { using (var f = new GridFilterInfoForm { GridFilterToEdit = GridFilter.NewItem() }) f.ShowDialog(); return true; },
                f => Assert.Contains(((Infragistics.Win.UltraWinEditors.UltraComboEditor)C(f, "cbSecurityGroup")).Items, i => g.ID.Equals(i.DataValue)));
        }

        [Fact]
        public void SecurityGroupEditorNamesMissingName()
        {
            // A new group has no name, so the form's error providers should flag the name box;
            // Error returns "" when no provider shows anything.
            Edit<SecurityGroupInfoForm>(fx, RootObjectTypes.SecurityGroup, AyaBizUtils.NewObjectGuid, f =>
                Assert.Equal(RuleMsg("Error.Object.RequiredFieldEmpty,SecurityGroup.Label.Name"), Error(f, C(f, "txtName"))));
        }

        [Fact]
        public void PurchaseOrderEditorNamesMissingVendor()
        {
            // RuleMsg formats the description with Util.BrokenRuleMsg, so the expected text
            // matches what the form displays for the empty vendor field.
            Edit<PurchaseOrderInfoForm>(fx, RootObjectTypes.PurchaseOrder, AyaBizUtils.NewObjectGuid, f =>
                Assert.Equal(RuleMsg("Error.Object.RequiredFieldEmpty,PurchaseOrder.Label.VendorID"), Error(f, C(f, "cbxVendorID"))));
        }
    }
}
