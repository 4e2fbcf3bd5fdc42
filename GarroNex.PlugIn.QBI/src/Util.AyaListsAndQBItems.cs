/*
 * Drives the settings dialogs that tie the work-order side to a QuickBooks company, and keeps
 * in-memory caches of the lists on both sides. ValidateSettings walks through a fixed chain of
 * modal dialogs. It reads and writes QDat, checks stored choices against the cached QuickBooks
 * tables, and saves QDat into QBI only when something changed. PopulateAyaListCache and
 * PopulateQBListCache refill the static caches behind the list properties while a Waiting form
 * shows progress. LoadQBItems queries QuickBooks through a QBFC session and fills the shared item
 * table, with small helpers turning optional QBFC values into plain defaults. AyaVendorForQBItem
 * goes from the item table to the vendor table to QBI.Maps to resolve a linked vendor.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Interop.QBFC7;
using Resources;

namespace GarroNex.PlugIn.QBI
{
    public partial class Util
    {
        //***********************************
        //METHODS
        //***********************************

        /// <summary>
        /// Checks the IQBIDataEx to ensure that the pre and post work order selections are set.  If not, the
        /// user is asked to do so.
        /// </summary>
        public static pfstat ValidateSettings(bool ForceReset)
        {
            // isNew makes every prompt below appear, not just the ones whose stored value is
            // missing or stale; it is set by ForceReset or by QDat.NothingSet.
            bool isNew = false;

            if (ForceReset)
            {
                isNew = true;
            }

            // When QDat.NothingSet is true the user only gets an OK notice here; the dialogs below
            // then run as they do for a forced reset.
            if (QDat.NothingSet)
            {
                //The data was just created, it's completely new.
                isNew = true;
                DialogResult r = MessageBox.Show("Before you may continue, please establish the Quickbooks settings.", "Quickbooks Integration", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            //Verify that there is a working company set that the user is ok with.
            ApproveCompanyFile ACF = new ApproveCompanyFile();
            // Doubled backslashes in the stored company name are collapsed to single ones before
            // display, so a name holding C:\\Data as characters shows as C:\Data.
            ACF.QBCompanyName = QCompanyName.Replace(@"\\", @"\");
            ACF.QBCompanyPath = Util.QCompanyFile;
            // Approving the company comes first: cancelling it logs the company file and returns
            // Cancel before any other setting is touched.
            if (DialogResult.Cancel == ACF.ShowDialog())
            {
                IntegrationLog.Log(Util.QBID, "Quickbooks QBI integration, Informs user that An invalid Quickbooks company is selected. Added in 7.05.51. company file is " + QCompanyFile);
                return pfstat.Cancel;
            }
            else
            {
                //Ask what to use for PreWorkOrderStatus
                if (isNew || (QDat.PreWOStatus != Guid.Empty && !WorkorderStatus.Exists(QDat.PreWOStatus)))
                {
                    // The pre-invoice status is asked again on a reset, or when a stored non-empty
                    // status GUID no longer exists; an empty GUID on an existing setup is left as
                    // is.
                    SetWOStatus F = new SetWOStatus();
                    F.DialogTitle = "Select a Workorder Status";
                    F.OptionTitle = "Select a Workorder Status for \"Pre-Invoice Stage\"";
                    F.OptionDescription = "When your users are working in Aya, they will put their Work Orders into various statuses.  The status you select is the one that your users prepare Work Orders and fill in labor, parts, and service data prior to creating an invoice." +
                        " This is the status of new work orders in sequence.";

                    // The current QDat value seeds SelectedStatus, and PreStatus true separates
                    // this call from the post-invoice one below, which sets it to false.
                    F.SelectedStatus = QDat.PreWOStatus;
                    F.PreStatus = true;
                    DialogResult res = F.ShowDialog();

                    // Cancelling any dialog in this chain returns at once, so choices already
                    // written to QDat earlier in this run are not saved by the IsDirty block at
                    // the end.
                    if (res == DialogResult.Cancel)
                    {
                        return pfstat.Cancel;
                    }
                    else
                    {
                        QDat.PreWOStatus = F.SelectedStatus;
                    }
                }
            }

            // Same rule as the pre-invoice status: prompt on reset, or when a stored non-empty
            // GUID no longer matches an existing status.
            if (isNew || (QDat.PostWOStatus != Guid.Empty && !WorkorderStatus.Exists(QDat.PostWOStatus)))
            {
                //Ask what fitting for PostWork Order
                SetWOStatus F = new SetWOStatus();
                F.DialogTitle = "Select a Workorder Status for \"Post-Invoice Stage\"";
                F.OptionTitle = "Select a Workorder Status for \"Post-Invoice Stage\"";
                F.OptionDescription = "When your users are working in Aya, they will put their " +
                                    "Work Orders into various statuses. The status you select is the one that " +
                                    "your users prepare Work Orders and fill in labor, parts, and service data " +
                                    "prior to exporting to Quickbooks.  Please note: Invoiced Work Orders should not be in this status. " +
                                    "If a work order is in this status and it is exported to QuickBooks, the status will change to an Invoiced WO status " +
                                    "and you will no longer be able to return it to this status.";
                F.SelectedStatus = QDat.PostWOStatus;
                F.PreStatus = false;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.PostWOStatus = F.SelectedStatus;
                }
                F.Dispose();
                F = null;
            }

            // Checked against the primary key of the cached item table, which holds the QuickBooks
            // list ID. QBItems must therefore be loaded before this runs on an existing setup; for
            // a new setup the short-circuit skips the lookup.
            bool invalidOutsideCharge = !isNew && !string.IsNullOrEmpty(QDat.OutsideServiceChargeAs) && !QBItems.Rows.Contains(QDat.OutsideServiceChargeAs);
            if (invalidOutsideCharge)
            {
                // The warning only informs; invalidOutsideCharge then forces the item dialog
                // below.
                DialogResult res = MessageBox.Show("The outside service charge item is not present in the Quickbooks company you are accessing.  Please refresh your cache or select a different charge method from the list.");
            }

            // Asked on reset, when no item is stored, or when the stored item is missing from the
            // current company's item cache.
            if (isNew || (QDat.OutsideServiceChargeAs == null || QDat.OutsideServiceChargeAs == "") || invalidOutsideCharge)
            {
                SetQBChargeAs F = new SetQBChargeAs();
                F.DialogTitle = "Select a Quickbooks Charge Method.";
                F.OptionTitle = "Select a Quickbooks Charge Method.";
                F.OptionDescription = "When your users are working in Aya, they will do outside services.  " +
                    "This option allows your company to set what Item is in Quickbooks is " +
                    "used to represent a total outside cost.  [Note: Only Service type items are valid here]";
                // Each charge dialog is handed the same item table instance, the one LoadQBItems
                // refills in place.
                F.QBItems = QBItems;
                F.SelectedQBItem = QDat.OutsideServiceChargeAs;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.OutsideServiceChargeAs = F.SelectedQBItem;
                }
                F.Dispose();
                F = null;
            }

            // Unlike the outside service item, the stored miscellaneous item is not checked
            // against QBItems; only an empty value or a reset brings the prompt back.
            if (isNew || (QDat.MiscExpenseChargeAs == null || QDat.MiscExpenseChargeAs == ""))
            {
                SetQBChargeAs F = new SetQBChargeAs();
                F.DialogTitle = "Select a Quickbooks Charge Method.";
                F.OptionTitle = "Select a Quickbooks Charge Method.";
                F.OptionDescription = "When your users are working in Aya, they will occasionally enter" +
                    " miscellaneous expenses.  Such expenses may either be items that you sell, or they may be" +
                    " expenses that the customer reimburses but you might not not otherwise be charging \"markup\"" +
                    " on.  This option allows your company to set what Item name that Quickbooks will use to" +
                    " represnt these miscellaneous expenses.  Note: Any item charged as this will not have the" +
                    " option to rename it when it appears in your invoice.  The name will appear the same as" +
                    " in this item entry.  [Note: Only services and Non-Inventory type items are valid here]";
                F.QBItems = QBItems;
                F.SelectedQBItem = QDat.MiscExpenseChargeAs;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.MiscExpenseChargeAs = F.SelectedQBItem;
                }
                F.Dispose();
                F = null;
            }

            // The loan item follows the miscellaneous item rule: only a reset or an empty value
            // triggers the prompt.
            if (isNew || (QDat.WorkorderItemLoanChargeAs == null || QDat.WorkorderItemLoanChargeAs == ""))
            {
                SetQBChargeAs F = new SetQBChargeAs();
                F.DialogTitle = "Select a Quickbooks Charge Method.";
                F.OptionTitle = "Select a Quickbooks Charge Method.";
                F.OptionDescription = "When your users are working in Aya, they will occasionally loan " +
                    "work order items to customers.  Sometimes customers are charged for the loaner items.  This " +
                    "option allows your company to set what Item is Quickbooks is used to represent this charge.  " +
                    "  [Note: Only services, inventory and Non-Inventory type items are valid here]";
                F.QBItems = QBItems;
                F.SelectedQBItem = QDat.WorkorderItemLoanChargeAs;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.WorkorderItemLoanChargeAs = F.SelectedQBItem;
                }
                F.Dispose();
                F = null;
            }

            bool askTransactionClass = isNew;
            // For an existing setup, an empty stored class asks again. A class table with a single
            // row silently resets the class to TRANSACTION_CLASS_NO_CLASS_SELECTED. A class
            // missing from the table warns and asks. Example: stored class X with a table holding
            // rows A and B shows the warning and then the dialog.
            if (!isNew)
            {
                if (null != QDat.TransactionClass && "" != QDat.TransactionClass)
                {
                    //Verify it's still valid...
                    if (QBClasses.Rows.Count == 1)
                    {
                        // askTransactionClass stays false on this path, so the class is replaced
                        // without asking.
                        QDat.TransactionClass = TRANSACTION_CLASS_NO_CLASS_SELECTED;
                    }
                    else
                    {
                        // Rows.Contains searches the primary key, so QBClasses needs one; see the
                        // property at the end.
                        if (!(QBClasses.Rows.Contains(QDat.TransactionClass)))
                        {
                            DialogResult res = MessageBox.Show("The class that you selected is not available in the company you are connecting to.  Please select a new class or refresh your cache.");
                            askTransactionClass = true;
                        }
                    }
                }
                else
                {
                    askTransactionClass = true;
                }
            }

            if (askTransactionClass)
            {
                //Ask Transaction Class
                SetQBClass F = new SetQBClass();
                F.DialogTitle = "Select a Transaction Class (Optional)";
                F.OptionTitle = "Select a Transaction Class (Optional)";
                F.OptionDescription = "When your users are working in Aya, they will do work. " +
                                        "Quickbooks provides a way to group transactions by a Class.  This option allows your company" +
                                        "to set what Transaction Class this invoice applies to [Optional, select \"No Class\" for none].  This" +
                                        " works best if all work is done at a single location that your company has divided" +
                                        " into Classes.  Your PelvaDex support provider has assisted you in setting up the" +
                                        " Classes in this company file.";
                // The class dialog gets only the class table, not the current QDat value.
                F.QBClasses = QBClasses;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.TransactionClass = F.SelectedQBClass;
                }
                F.Dispose();
                F = null;
            }

            // When QVersion is below 3, a new setup only gets an information notice and no
            // template prompt; the notice's result does not change the flow.
            if (QVersion < 3 && isNew)
            {
                SetInfoOnly F = new SetInfoOnly();
                F.DialogTitle = "Quickbooks Deprecation Notice.";
                F.OptionTitle = "Quickbooks Deprecation Notice.";
                F.OptionDescription = "As of v9.0, the Quickbooks Integration module has been removed." +
                            " Quickbooks has many problems that make it difficult for us to support." +
                            " This decision was arrived at after many long, difficult hours by our development team.";
                DialogResult res = F.ShowDialog();
            }

            // Templates are handled only when QVersion is 3 or higher, matching
            // PopulateQBListCache, which loads them only then.
            if (QVersion >= 3)
            {
                // askTemplate starts as isNew, so an existing setup with an empty template is not
                // asked again; only a stored template missing from the table triggers the prompt.
                bool askTemplate = isNew;
                if (QDat.QBInvoiceTemplate != null && QDat.QBInvoiceTemplate != "")
                {
                    // A template table with one row clears the stored template instead of asking.
                    if (QBInvoiceTemplates.Rows.Count == 1)
                    {
                        QDat.QBInvoiceTemplate = "";
                    }
                    else if (!(QBInvoiceTemplates.Rows.Contains(QDat.QBInvoiceTemplate)))
                    {
                        DialogResult r = MessageBox.Show("The template that you selected is not present in the company file you are currently accessing.  Please select a new template or refresh your cache.");
                        askTemplate = true;
                    }
                }

                SetQBInvoiceTemplate F;
                // Even when askTemplate is true, a single-row template table skips the dialog, so
                // no template is chosen on that path.
                if (QBInvoiceTemplates.Rows.Count != 1 && askTemplate)
                {
                    F = new SetQBInvoiceTemplate();
                    F.DialogTitle = "Select a Quickbooks Invoice Template (Optional)";
                    F.OptionTitle = "Select a Quickbooks Invoice Template (Optional)";
                    F.OptionDescription = "When your users are working in Aya, they will do work. " +
                    "Quickbooks typically provides a number of Invoice templates that you adapt for special purposes.  " +
                    "This option allows your company to set what Invoice Template the export transactions will use.  " +
                    "Your PelvaDex support provider has already modified or created the template(s) to " +
                    "accomadate the " +
                    "exported data.  You must refresh your cache if you have created a new template without first shutting down GarroNex.";
                    F.QBInvoiceTemplates = QBInvoiceTemplates;
                    F.SelectedQBInvoiceTemplate = QDat.QBInvoiceTemplate;
                    if (F.ShowDialog() == DialogResult.Cancel)
                    {
                        return pfstat.Cancel;
                    }
                    else
                    {
                        QDat.QBInvoiceTemplate = F.SelectedQBInvoiceTemplate;
                    }
                    F.Dispose();
                    F = null;
                }
            }

            //Terms
            bool askTerms = isNew || string.IsNullOrEmpty(QDat.TermsDefault);
            // Terms are asked on reset or when empty. For a stored value, a one-row terms table
            // clears it, and a value missing from the table warns and asks. Example: stored Net 30
            // with a multi-row table lacking it shows the warning and then the terms dialog.
            if (!askTerms)
            {
                if (QBTerms.Rows.Count == 1)
                {
                    // Clearing here does not set askTerms, so no dialog follows.
                    QDat.TermsDefault = "";
                }
                else if (!(QBTerms.Rows.Contains(QDat.TermsDefault)))
                {
                    DialogResult r = MessageBox.Show("The terms template that you selected is not present in the company file you are currently accessing.  Please select a new terms template or refresh your cache.");
                    askTerms = true;
                }
            }

            if (askTerms)
            {
                SetQBTerms F = new SetQBTerms();
                F.DialogTitle = "Select Quickbooks Terms (Optional)";
                F.OptionTitle = "Select Quickbooks Terms (Optional)";
                F.OptionDescription = "When your users are working in Aya, they will do work.  " +
                                        "To accomodate this, Quickbooks sends a terms (ie: C.O.D.; Net 30 days, etc.) " +
                                        "to export transaction [Optional].";
                F.QBTerms = QBTerms;
                F.SelectedQBTerm = QDat.TermsDefault;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.TermsDefault = F.SelectedQBTerm;
                }
                F.Dispose();
                F = null;
            }

            // The printing, memo and auto-close options are shown only on a reset or a new setup;
            // on other runs their stored values are not rechecked.
            if (isNew)
            {
                SetToBePrinted F = new SetToBePrinted();
                F.DialogTitle = "Configure \"To Be Printed\" and \"Backorder\" Transaction options";
                F.OptionTitle = "Configure \"To Be Printed\" and \"Backorder\" Transaction options";
                F.OptionDescription = "Quickbooks uses these checkbox options among others to help you" +
                " manage your outstanding invoices and orders.  Please indicate how you would like" +
                " Quickbooks to treat the invoices that GarroNex generates.  Although these checkbox options" +
                " are pre-selected your PelvaDex support provider has configured them for you." +
                " We strongly recommend that you do not change these without consulting your PelvaDex support";
                // Each of these option dialogs is seeded with the current QDat value and writes
                // the dialog's value back only on OK.
                F.ToBePrinted = QDat.ToBePrinted;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.ToBePrinted = F.ToBePrinted;
                }
                F.Dispose();
                F = null;
            }

            if (isNew)
            {
                SetMemoField F = new SetMemoField();
                F.DialogTitle = "Configure what is sent to the \"Memo\" field in Quickbooks";
                F.OptionTitle = "Configure what is sent to the \"Memo\" field in Quickbooks";
                F.OptionDescription = "This option determines what data GarroNex will send to the Quickbooks \"Memo\"" +
                    " field.  The \"Memo\" field is typically only seen when voiding or deleting transactions.  The option" +
                    " to include an GarroNex Workorder number may be helpful for later diagnosis of voiding or";
                F.FillMemoField = QDat.SetMemoField;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.SetMemoField = F.FillMemoField;
                }
                F.Dispose();
                F = null;
            }

            if (isNew)
            {
                //Auto close
                SetAutoClose F = new SetAutoClose();
                F.DialogTitle = "AutoClose Work Order(s)";
                F.OptionTitle = "AutoClose Work Order(s)";
                F.OptionDescription = "When your users are working in Aya, Work Orders are either open" +
                " or closed.  Past maintenance may be documented by work orders that were closed.  Rather" +
                " than deal with entering closed work orders manually, or individually, you can have GarroNex" +
                " automatically close your work orders when they are billed to Quickbooks.  Furthermore GarroNex" +
                " can automatically email the work order to the user who entered the work order, your accountant" +
                " or you.  to manually do this yourself.";
                F.AutoClose = QDat.AutoClose;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                else
                {
                    QDat.AutoClose = F.AutoClose;
                }
                F.Dispose();
                F = null;
            }

            // QDat's XML is copied into QBI.AIObject, and QBI is replaced by the object Save
            // returns, so later code must read Util.QBI again rather than keep the old reference.
            // IsDirty is cleared only after Save returns, so a throwing Save leaves it set.
            if (QDat.IsDirty)
            {
                //save
                QBI.AIObject = QDat.XMLData;
                QBI = (Integration)QBI.Save();
                QDat.IsDirty = false;
            }
            // OK is reached only when the company approval and every dialog that was shown were
            // confirmed.
            return pfstat.OK;
        }

        //***********************************
        //***********************************

        /// <summary>
        /// Populate all GarroNex lists
        /// </summary>
        public static void PopulateAyaListCache()
        {
            // The Waiting form is shown modelessly and its Step text is updated before each load.
            // The loads run directly on this thread in the order clients, vendors, rates, parts.
            Waiting W = new Waiting();
            W.Show();
            W.Ops = "Populating GarroNex Cache";

            W.Step = "Populating GarroNex client cache";
            PopulateAyaClientList();

            W.Step = "Populating GarroNex vendor cache";
            PopulateAyaVendorList();

            W.Step = "Populating GarroNex rate cache";
            PopulateAyaRateList();

            W.Step = "Populating GarroNex part cache";
            PopulateAyaPartList();
            
            W.Close();

        }

        /// <summary>
        /// Static client list
        /// </summary>
        public static ClientPickList AyaClientList
        {
            get
            {
                // Returns the list stored by the last PopulateAyaClientList call; reading it does
                // not trigger a load.
                return ayaClientList;
            }
        }

        /// <summary>
        /// Populate client list from DataPortal via CSLA
        /// </summary>
        public static void PopulateAyaClientList()
        {
            // Each call replaces the cached list with a freshly fetched one rather than merging
            // into it.
            ayaClientList = ClientPickList.GetList();
        }

        /// <summary>
        /// Static vendor list
        /// </summary>
        public static VendorPickList AyaVendorList
        {
            get
            {
                // Returns whatever PopulateAyaVendorList last stored, without loading on demand.
                return ayaVendorList;
            }
        }

        /// <summary>
        /// Populate vendor list from DataPortal via CSLA
        /// </summary>
        public static void PopulateAyaVendorList()
        {
            ayaVendorList = VendorPickList.GetList();
        }

        /// <summary>
        /// Static rate list
        /// </summary>
        public static RatePickList AyaRateList
        {
            get
            {
                // Returns whatever PopulateAyaRateList last stored, without loading on demand.
                return ayaRateList;
            }
        }

        /// <summary>
        /// Populate rate list from DataPortal via CSLA
        /// </summary>
        public static void PopulateAyaRateList()
        {
            // Only active rates are cached, via GetListAllActiveRates.
            ayaRateList = RatePickList.GetListAllActiveRates();
        }

        /// <summary>
        /// Static part list
        /// </summary>
        public static PartPickList AyaPartList
        {
            get
            {
                // Returns whatever PopulateAyaPartList last stored, without loading on demand.
                return ayaPartList;
            }
        }

        /// <summary>
        /// Refreshes the part cache; PopulateAyaListCache calls it after the rate list.
        /// </summary>
        public static void PopulateAyaPartList()
        {
            // Uses PartPickList.GetAllParts, so this call applies no active-only filter, unlike
            // the rate list.
            ayaPartList = PartPickList.GetAllParts();
        }

        //***********************************
        //***********************************

        /// <summary>
        /// Populate all Quickbooks lists
        /// </summary>
        public static void PopulateQBListCache()
        {
            // Loads run one after another in this order, with templates only when QVersion is at
            // least 3. ValidateSettings reads QBItems, QBClasses, QBInvoiceTemplates and QBTerms,
            // so this should run before it.
            Waiting W = new Waiting();
            W.Show();
            W.Ops = "Populating Quickbooks Cache";

            W.Step = "Populating Quickbooks Class List";
            LoadClasses();

            W.Step = "Populating GarroNex vendor cache";
            LoadVendors();

            W.Step = StringTable.GetString(38070);
            LoadCustomers();

            W.Step = "Populating Quickbooks Item List";
            LoadQBItems();

            if (Util.QVersion >=3)
            {
                W.Step = "Populating Quickbooks Templates";
                LoadTemplates();
            }

            W.Step = StringTable.GetString(38135);
            LoadAccounts();

            W.Step = "Populating Quickbooks Terms List";
            LoadTerms();

            W.Close();

        }

        /// <summary>
        /// Exposes the table LoadQBItems builds. Later loads clear and refill that same instance,
        /// so references handed out earlier see the refreshed rows. Its primary key is the first
        /// column, the QuickBooks list ID.
        /// </summary>
        public static DataTable QBItems
        {
            get
            {
                return itemTable;
            }
        }

        /// <summary>
        /// Maps a QuickBooks item list ID to the linked vendor's root object ID by going item row,
        /// preferred vendor value, cached vendor row, then QBI.Maps. Every miss returns Guid.Empty,
        /// for example an item with no preferred vendor, or one whose vendor was never linked.
        /// </summary>
        public static Guid AyaVendorForQBItem(string QBItemID)
        {
            // Null or empty input returns Guid.Empty without touching the tables.
            if (null == QBItemID || QBItemID == "")
            {
                return Guid.Empty;
            }
            DataRow R = itemTable.Rows.Find(QBItemID);
            // A missing item or an unset vendor column both end here. An unset DataRow value is
            // DBNull, whose ToString is empty, so the empty-string test covers it.
            if(null== R || null == R[StringTable.GetString(38163)] || R[StringTable.GetString(38163)].ToString() == "")
            {
                //Item does not exist in the DataTable list (user has not refreshed cache or something)
                return Guid.Empty;
            }
            //Find the Vendor Id from the AyaVendorCanonicalID
            DataRow VR = vendorTable.Rows.Find(R[StringTable.GetString(38163)].ToString());
            // vendorTable is searched by its primary key using the item's stored vendor value; a
            // vendor absent from the cached vendor list yields Guid.Empty.
            if (null == VR)
            {
                return Guid.Empty;
            }
            // Only vendors already linked to an GarroNex vendor in the integration maps resolve. An
            // unlinked vendor returns Guid.Empty rather than throwing.
            if (!Util.QBI.Maps.Contains(VR[StringTable.GetString(8335)].ToString(),RootObjectTypes.Vendor))
            {
                return Guid.Empty;
            }
            // The map is looked up by the vendor row's value in the column named by StringTable id
            // 8335, the same name used for the item table's key column, together with
            // RootObjectTypes.Vendor.
            return Util.QBI.Maps[VR[StringTable.GetString(8335)].ToString(), RootObjectTypes.Vendor].RootObjectID;
        }

        /// <summary>
        /// Builds the item table's schema once; later calls clear its rows and keep the same
        /// instance. It then reads active items from QuickBooks in one request and adds a row for
        /// each supported item kind.
        /// </summary>
        private static void LoadQBItems()
        {
            if (null == itemTable)
            {
                itemTable = new DataTable(StringTable.GetString(38180));
                DataColumn DC1 = itemTable.Columns.Add(StringTable.GetString(8335), typeof(string));
                itemTable.Columns.Add(StringTable.GetString(8340), typeof(string));
                // The type column holds qbitemtype values, so rows carry the enum rather than a
                // QuickBooks type string.
                DataColumn DC3 = itemTable.Columns.Add(StringTable.GetString(13737), typeof(qbitemtype));
                DataColumn DC4 = itemTable.Columns.Add(StringTable.GetString(38195), typeof(DateTime));
                DataColumn DC5 = itemTable.Columns.Add(StringTable.GetString(17172), typeof(decimal));
                itemTable.Columns.Add(StringTable.GetString(17183), typeof(decimal)); //amount paid for product purchased for resale
                itemTable.Columns.Add(StringTable.GetString(38212), typeof(string)); //item description from Quickbooks
                DataColumn DC6 = itemTable.Columns.Add(StringTable.GetString(38231), typeof(decimal)); //reorder point
                DataColumn DC7 = itemTable.Columns.Add(StringTable.GetString(38163), typeof(string));
                // Making the first column the primary key lets Rows.Find and Rows.Contains work by
                // list ID, and makes Rows.Add throw on a duplicate list ID.
                itemTable.PrimaryKey = new DataColumn[] { itemTable.Columns[0] };
                // The sort applies to DefaultView and views bound to it; the Rows collection keeps
                // insertion order.
                itemTable.DefaultView.Sort = StringTable.GetString(38256);
            }
            else
            {
                // Clear removes rows but keeps the columns, key and sort, so holders of QBItems
                // see the new rows once the load finishes.
                itemTable.Clear();
            }

            // A new session manager is created for each call. The request is built before
            // connecting, so a failure while building it needs no session or connection cleanup.
            QBSessionManager sessionManager = new QBSessionManagerClass();
            bool sessionBegun = false;
            bool connected = false;
            try
            {
                IMsgSetRequest request = getLatestMsgSetRequest(sessionManager);
                request.Attributes.OnError = ENRqOnError.roeStop;
                IItemQuery ItemQ = request.AppendItemQueryRq();
                // Only active items are requested, so an inactive outside service item stored in
                // QDat is absent here and fails the check in ValidateSettings.
                ItemQ.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly);
                // The connection type asks for the local desktop QuickBooks; the application name
                // passed comes from StringTable.
                sessionManager.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
                connected = true;
                // sessionBegun is set only after BeginSession succeeds, so the catch block ends a
                // session only when one exists; connected likewise closes only an open connection.
                sessionManager.BeginSession("", ENOpenMode.omDontCare);
                sessionBegun = true;
                IMsgSetResponse response = sessionManager.DoRequests(request);
                // Only the first response is read, matching the single item query appended above.
                IResponse resp = response.ResponseList.GetAt(0);
                // A status of 500 or above throws, and the catch below logs it, cleans up and
                // rethrows. A status of 0 fills the table. Any other code leaves the table empty
                // and still ends the session normally.
                if (resp.StatusCode >= 500)
                {
                    throw new ApplicationException(resp.StatusMessage + ".  Status Code = " + resp.StatusCode);
                }
                if (resp.StatusCode == 0)
                {
                    // Detail is cast to the OR item list, which mixes item kinds; each entry's
                    // ortype says which member is populated.
                    IORItemRetList r = (IORItemRetList)resp.Detail;

                    if (r.Count != 0)
                    {
                        for (int j = 0; j < r.Count; j++)
                        {
                            IORItemRet rr = r.GetAt(j);
                            switch (rr.ortype)
                            {
                                case ENORItemRet.orirItemServiceRet:
                                    IItemServiceRet Serv = rr.ItemServiceRet;
                                    IORSalesPurchase SOR = Serv.ORSalesPurchase;
                                    // Values follow the column order set above: list ID, full
                                    // name, item type, modified time, price, purchase cost,
                                    // description, reorder point, preferred vendor ID. Service,
                                    // non-inventory and other-charge items have no reorder point
                                    // here, so 0 is stored.
                                    DataRow DR = itemTable.Rows.Add(Serv.ListID.GetValue(),
                                                    Serv.FullName.GetValue(),
                                                    qbitemtype.Service,
                                                    Serv.TimeModified.GetValue(),
                                                    GetUnitPrice(SOR),
                                                    GetPurchaseCost(SOR),
                                                    GetDescription(SOR),
                                                    0,
                                                    GetPreferredVendorId(SOR)
                                                );
                                    break;
                                case ENORItemRet.orirItemInventoryRet:
                                    IItemInventoryRet Inv = rr.ItemInventoryRet;
                                    // Inventory items expose price, cost and description directly
                                    // rather than through ORSalesPurchase, so the single-value
                                    // helpers are used, and ReorderPoint fills the reorder column.
                                    DataRow DR2 = itemTable.Rows.Add(Inv.ListID.GetValue(),
                                                                Inv.FullName.GetValue(),
                                                                qbitemtype.Inventory,
                                                                Inv.TimeModified.GetValue(),
                                                                GetPriceValue(Inv.SalesPrice),
                                                                GetPriceValue(Inv.PurchaseCost),
                                                                GetStringValue(Inv.SalesDesc),
                                                                GetQuantityValue(Inv.ReorderPoint),
                                                                GetRefListId(Inv.PrefVendorRef)
                                                    );
                                    break;
                                case ENORItemRet.orirItemNonInventoryRet:
                                    IItemNonInventoryRet NI = rr.ItemNonInventoryRet;
                                    DataRow DR3 = itemTable.Rows.Add(NI.ListID.GetValue(),
                                                                NI.FullName.GetValue(),
                                                                qbitemtype.NonInventory,
                                                                NI.TimeModified.GetValue(),
                                                                GetUnitPrice(NI.ORSalesPurchase),
                                                                GetPurchaseCost(NI.ORSalesPurchase),
                                                                GetDescription(NI.ORSalesPurchase),
                                                                0,
                                                                GetPreferredVendorId(NI.ORSalesPurchase)
                                                    );
                                    break;
                                case ENORItemRet.orirItemOtherChargeRet:
                                    IItemOtherChargeRet Oth = rr.ItemOtherChargeRet;
                                    DataRow DR4 = itemTable.Rows.Add(Oth.ListID.GetValue(),
                                                                Oth.FullName.GetValue(),
                                                                qbitemtype.OtherCharge,
                                                                Oth.TimeModified.GetValue(),
                                                                GetUnitPrice(Oth.ORSalesPurchase),
                                                                GetPurchaseCost(Oth.ORSalesPurchase),
                                                                GetDescription(Oth.ORSalesPurchase),
                                                                0,
                                                                GetPreferredVendorId(Oth.ORSalesPurchase)
                                                    );
                                    break;
                                case ENORItemRet.orirItemInventoryAssemblyRet:
                                    IItemInventoryAssemblyRet InvAs = rr.ItemInventoryAssemblyRet;
                                    // Assemblies put BuildPoint into the reorder column.
                                    DataRow DR5 = itemTable.Rows.Add(InvAs.ListID.GetValue(),
                                                            InvAs.FullName.GetValue(),
                                                            qbitemtype.Assembly,
                                                            InvAs.TimeModified.GetValue(),
                                                            GetPriceValue(InvAs.SalesPrice),
                                                            GetPriceValue(InvAs.PurchaseCost),
                                                            GetStringValue(InvAs.SalesDesc),
                                                            GetQuantityValue(InvAs.BuildPoint),
                                                            GetRefListId(InvAs.PrefVendorRef)
                                                );
                                    break;
                                // Any other item kind is skipped and never appears in QBItems.
                                default:
                                    break;
                            };
                        }
                    }
                }
                // Each flag is cleared right after its close step, so the catch does not repeat
                // that step if a later line throws.
                sessionManager.EndSession();
                sessionBegun = false;
                sessionManager.CloseConnection();
                connected = false;
            }
            catch (System.Exception e)
            {
                // Rows added before the failure stay in itemTable, because the table was cleared
                // at the start but is not rolled back here.
                IntegrationLog.Log(Util.QBID, "QBI Util::QBItemPopulateTable err: " + e.Message);
                if (sessionBegun)
                {
                    sessionManager.EndSession();
                }
                if (connected)
                {
                    sessionManager.CloseConnection();
                }
                // throw; keeps the original stack, so callers such as PopulateQBListCache see the
                // error after the session and connection are closed.
                throw;
            }
        }

        /// <summary>
        /// Returns the reference's list ID, or an empty string when the reference or its ListID is
        /// absent; AyaVendorForQBItem treats empty as no vendor.
        /// </summary>
        private static string GetRefListId(IQBBaseRef reference)
        {
            if (null != reference && null != reference.ListID)
            {
                return reference.ListID.GetValue();
            }
            return "";
        }

        /// <summary>
        /// An absent price becomes 0 instead of throwing; a present one goes through
        /// Convert.ToDecimal.
        /// </summary>
        private static decimal GetPriceValue(IQBPriceType price)
        {
            decimal ret = 0;
            if (null != price)
            {
                ret = System.Convert.ToDecimal(price.GetValue());
            }
            return ret;
        }

        /// <summary>
        /// Same pattern for quantities: a missing value reads as 0, so an inventory item with no
        /// reorder point stores 0.
        /// </summary>
        private static decimal GetQuantityValue(IQBQuanType quantity)
        {
            decimal ret = 0;
            if (null != quantity)
            {
                ret = System.Convert.ToDecimal(quantity.GetValue());
            }
            return ret;
        }

        /// <summary>
        /// Takes the larger of the sales-or-purchase price and the sales-and-purchase sales price,
        /// treating a missing one as 0. Example: only a sales-or-purchase price of 40 gives 40; a
        /// sales price of 55 alongside that 40 gives 55; a null argument gives 0.
        /// </summary>
        private static decimal GetUnitPrice(IORSalesPurchase salesPurchase)
        {
            decimal ret = 0;
            decimal runningCost = 0;
            decimal runningPrice = 0;

            if (salesPurchase != null)
            {
                if (null != salesPurchase.SalesOrPurchase && null != salesPurchase.SalesOrPurchase.ORPrice && null != salesPurchase.SalesOrPurchase.ORPrice.Price)
                {
                    runningCost = System.Convert.ToDecimal(salesPurchase.SalesOrPurchase.ORPrice.Price.GetValue());
                }
                if (null != salesPurchase.SalesAndPurchase && null != salesPurchase.SalesAndPurchase.SalesPrice)
                {
                    runningPrice = System.Convert.ToDecimal(salesPurchase.SalesAndPurchase.SalesPrice.GetValue());
                }
                // On a tie runningPrice is returned, which is the same value.
                if (runningCost > runningPrice)
                {
                    ret = runningCost;
                }
                else
                {
                    ret = runningPrice;
                }

            }

            return ret;
        }

        /// <summary>
        /// Cost is read only from the SalesAndPurchase branch; items set up with only
        /// SalesOrPurchase get 0.
        /// </summary>
        private static decimal GetPurchaseCost(IORSalesPurchase salesPurchase)
        {
            decimal ret = 0;
            if (salesPurchase != null && null != salesPurchase.SalesAndPurchase && null != salesPurchase.SalesAndPurchase.PurchaseCost)
            {
                ret = System.Convert.ToDecimal(salesPurchase.SalesAndPurchase.PurchaseCost.GetValue());
            }

            return ret;
        }

        /// <summary>
        /// When both branches hold text, the SalesAndPurchase sales description wins because it is
        /// assigned last; with neither, the result is an empty string.
        /// </summary>
        private static string GetDescription(IORSalesPurchase salesPurchase)
        {
            string ret = "";
            if (null != salesPurchase && null != salesPurchase.SalesOrPurchase && null != salesPurchase.SalesOrPurchase.Desc)
            {
                ret = salesPurchase.SalesOrPurchase.Desc.GetValue();
            }
            if (null != salesPurchase && null != salesPurchase.SalesAndPurchase && null != salesPurchase.SalesAndPurchase.SalesDesc)
            {
                ret = salesPurchase.SalesAndPurchase.SalesDesc.GetValue();
            }
            return ret;
        }

        /// <summary>
        /// Like GetPurchaseCost, only the SalesAndPurchase branch supplies a preferred vendor, so
        /// other items get an empty ID and AyaVendorForQBItem returns Guid.Empty for them.
        /// </summary>
        private static string GetPreferredVendorId(IORSalesPurchase salesPurchase)
        {
            string ret = "";
            if (null != salesPurchase && null != salesPurchase.SalesAndPurchase && null != salesPurchase.SalesAndPurchase.PrefVendorRef && null != salesPurchase.SalesAndPurchase.PrefVendorRef.ListID)
            {
                ret = salesPurchase.SalesAndPurchase.PrefVendorRef.ListID.GetValue();
            }
            return ret;
        }

        /// <summary>
        /// Returns classTable as stored. ValidateSettings calls Rows.Contains on it, which in
        /// System.Data throws unless the table has a primary key.
        /// </summary>
        public static DataTable QBClasses
        {
            get
            {
                return classTable;
            }
        }
    }
}
