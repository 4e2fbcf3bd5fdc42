/*
 * Moves records between local business objects and QuickBooks Online. Imports look a QuickBooks ID
 * up in the cached vendorTable, itemTable or customerTable, save a new local Vendor, Rate or Part,
 * then add an IntegrationMap entry to QBOIntegration, which is saved and reassigned each time.
 * Refreshes follow an existing map entry: parts are overwritten from cached item rows, and clients
 * are pushed to QuickBooks through a DataService update that needs the customer's sync token.
 * Client export builds a Customer with CopyClientToCustomer, adds it through the service and
 * appends a matching customerTable row. Most failures become translated strings in a caller's
 * ArrayList.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GarroNex.PlugIn;
using Intuit.Ipp.DataService;
using Intuit.Ipp.Core;
using Intuit.Ipp.Data;

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {
        #region Import and refresh from QB
        /// <summary>
        /// Creates one local Vendor of the given type from the cached vendorTable row keyed by
        /// QuickBooksID and links it with a new map entry. Each failure, from a missing row to a
        /// save exception, is appended to alErrors and the method returns without throwing.
        /// </summary>
        public static void ImportQBVendor(string QuickBooksID, VendorTypes AsVendorType, System.Collections.ArrayList alErrors)
        {

            // Rows.Find searches the table's primary key, so the QuickBooks ID must be that key
            // column; a null result means the vendor is not in the cache.
            System.Data.DataRow vr = vendorTable.Rows.Find(QuickBooksID);
            if (vr == null)
            {
                alErrors.Add(Util.strlTranslate.Translate(43667) + QuickBooksID);
                return;
            }
            string ctname = vr[1].ToString();
            // Column 1 holds the name. A name longer than 255 characters is cut to its first 255,
            // a warning entry is added, and the import still goes on with the shortened name.
            if (ctname.Length > 255)
            {
                alErrors.Add(Util.strlTranslate.Translate(43726) + vr[1].ToString() + Util.strlTranslate.Translate(43190) + ctname);
                ctname = ctname.Substring(0, 255);
            }
            try
            {
                // Check a duplicate name
                if (GARRATO.GarroNex.BLL.Vendor.Exists(Guid.Empty, vr[1].ToString()))
                {
                    // The duplicate check passes Guid.Empty and the full row name, not the
                    // shortened one; a match adds an entry and nothing is created.
                    alErrors.Add(Util.strlTranslate.Translate(43900) + vr[1].ToString() + Util.strlTranslate.Translate(43266));
                    return;
                }

                //create the local object
                GARRATO.GarroNex.BLL.Vendor nc = GARRATO.GarroNex.BLL.Vendor.NewItem();
                nc.VendorType = AsVendorType;
                nc.Name = ctname;
                // The address cells hold Address objects rather than text, so they are cast and
                // their five fields copied one by one; the shipping address below is handled the
                // same way.
                Address cAddress = (Address)(vr[QDCN_BillAddressA]);
                nc.MailToAddress.DeliveryAddress = cAddress.DeliveryAddress;
                nc.MailToAddress.City = cAddress.City;
                nc.MailToAddress.StateProv = cAddress.StateProv;
                nc.MailToAddress.Country = cAddress.Country;
                nc.MailToAddress.Postal = cAddress.Postal;

                cAddress = (Address)(vr[QDCN_ShipAddressA]);
                nc.GoToAddress.DeliveryAddress = cAddress.DeliveryAddress;
                nc.GoToAddress.City = cAddress.City;
                nc.GoToAddress.StateProv = cAddress.StateProv;
                nc.GoToAddress.Country = cAddress.Country;
                nc.GoToAddress.Postal = cAddress.Postal;
                nc.Contact = vr["Contact"].ToString();
                // Phone, second phone, fax, email and account number are only assigned when the
                // cell text is not empty, so a blank cell leaves the new vendor's default in
                // place; the fax goes into Phone3.
                if (vr[QDCN_Phone].ToString() != "")
                    nc.Phone1 = vr[QDCN_Phone].ToString();
                if (vr[QDCN_Phone2].ToString() != "")
                    nc.Phone2 = vr[QDCN_Phone2].ToString();
                if (vr[QDCN_Fax].ToString() != "")
                    nc.Phone3 = vr[QDCN_Fax].ToString();
                if (vr[QDCN_EMail].ToString() != "")
                    nc.Email = vr[QDCN_EMail].ToString();
                if (vr["AccountNumber"].ToString() != "")
                    nc.AccountNumber = vr["AccountNumber"].ToString();
                // IsSavable is false when business rules are broken; the broken rules text is
                // reported and nothing is saved or mapped.
                if (!nc.IsSavable)
                {
                    alErrors.Add(Util.strlTranslate.Translate(43933) + nc.Name + Util.strlTranslate.Translate(43416) + nc.GetBrokenRulesString());
                    return;
                }
                // The vendor is saved before the map entry is written because the map needs the ID
                // of the stored object that Save returns.
                nc = (GARRATO.GarroNex.BLL.Vendor)nc.Save();
                // Update the Intergration records
                IntegrationMap m = QBOIntegration.Maps.Add(QBOIntegration);
                m.Name = ctname;	// Store the name of the object (cdo)
                // The map entry ties the saved vendor's ID to the QuickBooks ID and stamps the
                // current local time as the last sync.
                m.RootObjectID = nc.ID;
                m.RootObjectType = RootObjectTypes.Vendor;
                m.LastSync = System.DateTime.Now;
                m.ForeignID = QuickBooksID;
                // Save returns a new Integration instance, so the static field is replaced with it
                // and later imports add their entries to the saved copy.
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception err)
            {
                // Any exception in the try, such as a failed address cast or a save error, ends up
                // as one entry holding the name and the text from CrackException.
                alErrors.Add(Util.strlTranslate.Translate(44026) + ctname + Util.strlTranslate.Translate(43604) + Util.CrackException(err));
            }
        }

        /// <summary>
        /// Follows the vendor import flow for a Rate taken from itemTable: name from column 1,
        /// charge and cost from the sales price and purchase cost cells, description held to 255
        /// characters. The rate is added to a freshly loaded Rates collection and the whole
        /// collection is saved.
        /// </summary>
        public static void ImportQBRate(string QuickBooksID, RateTypes AsRateType, Guid MostLikelyRateUnitChargeDescriptionID, System.Collections.ArrayList alErrors)
        {
            System.Data.DataRow vr = itemTable.Rows.Find(QuickBooksID);
            if (vr == null)
            {
                alErrors.Add(Util.strlTranslate.Translate(44133) + QuickBooksID);
                return;
            }
            string ctname = vr[1].ToString();

            if (ctname.Length > 255)
            {
                alErrors.Add(Util.strlTranslate.Translate(44188) + vr[1].ToString() + Util.strlTranslate.Translate(43190) + ctname);
                ctname = ctname.Substring(0, 255);
            }
            try
            {
                // Check a duplicate name
                if (Rate.Exists(Guid.Empty, vr[1].ToString()))
                {
                    alErrors.Add(Util.strlTranslate.Translate(44354) + vr[1].ToString() + Util.strlTranslate.Translate(43266));
                    return;
                }
                // Create the local object
                Rates nlobj = Rates.GetItems(false);
                Rate no = nlobj.Add();
                no.RateType = AsRateType;
                no.Name = ctname;
                // The unboxing casts need the cells to hold decimal values; a DBNull or another
                // numeric type throws InvalidCastException, which the catch turns into an error
                // entry.
                no.Charge = (decimal)(vr[QDPCN_SalesPrice]);
                no.ContractRate = false;
                no.Cost = (decimal)(vr[QDPCN_PurchaseCost]);
                no.Description = UtilLimitLength(255, vr[QDPCN_Description].ToString());
                // Every imported rate gets the caller's unit charge description ID and
                // ContractRate false, whatever the item row holds.
                no.RateUnitChargeDescriptionID = MostLikelyRateUnitChargeDescriptionID;	// Likely a one time
                if (!no.IsSavable)
                {
                    alErrors.Add(Util.strlTranslate.Translate(44383) + no.Name + Util.strlTranslate.Translate(43416) + no.GetBrokenRulesString());
                    return;
                }
                // The collection, not the single rate, is saved; the map then takes its ID from
                // the Rate object returned by Add.
                nlobj = (Rates)nlobj.Save();
                // Update the Intergration records
                IntegrationMap m = QBOIntegration.Maps.Add(QBOIntegration);
                m.Name = ctname;	// Store the name of the object (cdo)
                m.RootObjectID = no.ID;
                m.RootObjectType = RootObjectTypes.Rate;
                m.LastSync = System.DateTime.Now;
                m.ForeignID = QuickBooksID;
                QBOIntegration = (Integration)QBOIntegration.Save();

            }
            catch (Exception err)
            {
                alErrors.Add(Util.strlTranslate.Translate(44472) + ctname + Util.strlTranslate.Translate(43604) + Util.CrackException(err));
            }
        }
        /// <summary>
        /// Reloads the item cache once, then refreshes and saves each listed part in turn. A part
        /// that fails to load, refresh or save is skipped silently and the loop moves on; a part
        /// with broken rules is left unsaved.
        /// </summary>
        public static void RefreshGarroNexPartFromQB(List<Guid> objectIDList)
        {
            LoadQBItems();
            foreach (Guid po in objectIDList)
            {
                try
                {
                    Part pe = Part.GetItem(po);
                    RefreshGarroNexPartFromQB(pe);
                    if (pe.IsSavable)
                        pe.Save();
                }
                catch { }
            }
        }
        /// <summary>
        /// Overwrites one part's fields from its mapped item row without saving it. It returns with
        /// the part unchanged when there is no map entry or the mapped ID is not in itemTable.
        /// </summary>
        public static void RefreshGarroNexPartFromQB(Part pe)
        {
            LoadQBItems();

            // Maps is indexed by the local object ID; null means the part was never linked.
            IntegrationMap m = QBOIntegration.Maps[pe.ID];
            if (m == null)
                return;

            System.Data.DataRow vr = itemTable.Rows.Find(m.ForeignID);
            if (vr == null)
                return;
            string ctname = vr[1].ToString();

            if (ctname.Length > 255)
                ctname = ctname.Substring(0, 255);
            // The item name becomes the part number and the item description becomes the part
            // name, each held to 255 characters; a 300 character name keeps its first 255.
            pe.PartNumber = ctname;
            pe.Name = UtilLimitLength(255, vr[QDPCN_Description].ToString());
            // Unlike ImportQBPart, which uses the default import vendor, the wholesaler here comes
            // from AyaVendorForQBItem for the mapped item.
            pe.WholesalerID = Util.AyaVendorForQBItem(m.ForeignID);
            pe.Retail = (decimal)(vr[QDPCN_SalesPrice]);
            pe.Cost = (decimal)(vr[QDPCN_PurchaseCost]);
        }

        /// <summary>
        /// Creates one local Part from an itemTable row and maps it, with the same lookup, length,
        /// duplicate, rule and exception handling as the vendor and rate imports.
        /// </summary>
        public static void ImportQBPart(string QuickBooksID, System.Collections.ArrayList alErrors)
        {
            System.Data.DataRow vr = itemTable.Rows.Find(QuickBooksID);
            if (vr == null)
            {
                alErrors.Add(strlTranslate.Translate(44575) + QuickBooksID);
                return;
            }
            string ctname = vr[1].ToString();
            if (ctname.Length > 255)
            {
                alErrors.Add(strlTranslate.Translate(44630) + vr[1].ToString() + Util.strlTranslate.Translate(43190) + ctname);
                ctname = ctname.Substring(0, 255);
            }
            try
            {
                // Check a duplicate name
                if (Part.Exists(Guid.Empty, vr[1].ToString()))
                {
                    alErrors.Add(strlTranslate.Translate(44820) + vr[1].ToString() + Util.strlTranslate.Translate(43266));
                    return;
                }
                // Create the local object
                Part rlobj = Part.NewItem();
                rlobj.PartNumber = ctname;
                rlobj.Name = UtilLimitLength(255, vr[QDPCN_Description].ToString());
                // New parts always get the configured default import vendor as wholesaler.
                rlobj.WholesalerID = Util._ImportPartToGarroNexDefaultVendorId;
                rlobj.Retail = (decimal)(vr[QDPCN_SalesPrice]);
                rlobj.Cost = (decimal)(vr[QDPCN_PurchaseCost]);
                if (!rlobj.IsSavable)
                {
                    alErrors.Add(Util.strlTranslate.Translate(44873) + rlobj.Name + Util.strlTranslate.Translate(43416) + rlobj.GetBrokenRulesString());
                    return;
                }
                rlobj = (Part)rlobj.Save();
                // Update the Intergration records
                IntegrationMap m = QBOIntegration.Maps.Add(QBOIntegration);
                m.Name = ctname;	// Store the name of the object (cdo)
                m.RootObjectID = rlobj.ID;
                m.RootObjectType = RootObjectTypes.Part;
                m.LastSync = System.DateTime.Now;
                m.ForeignID = QuickBooksID;
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception err)
            {
                alErrors.Add(strlTranslate.Translate(44962) + ctname + Util.strlTranslate.Translate(43604) + Util.CrackException(err));
            }

        }
        #endregion

        #region Export to QB

        /// <summary>
        /// Pushes each listed client to QuickBooks in turn; an exception for one client is ignored
        /// and the next one is tried.
        /// </summary>
        public static void RefreshQBClientFromGarroNex(List<Guid> objectIDList)
        {

            foreach (Guid po in objectIDList)
            {
                try
                {
                    Client cc = Client.GetItemNoMRU(po);
                    RefreshQBClientFromGarroNex(cc);
                }
                catch { }
            }
        }
        /// <summary>
        /// Updates the QuickBooks customer linked to one client. It returns silently when there is
        /// no map entry or the mapped ID is not in the cached customerTable; other failures are
        /// shown to the user in a message box rather than collected.
        /// </summary>
        public static void RefreshQBClientFromGarroNex(Client c)
        {

            IntegrationMap m = QBOIntegration.Maps[c.ID];
            if (m == null)
                return;

            System.Data.DataRow vr = customerTable.Rows.Find(m.ForeignID);
            if (vr == null)
                return;

            try
            {

                //Get the sync token
                string syncToken = GetCustomerSyncToken(m.ForeignID);
                // QuickBooks Online rejects an update without the current SyncToken, so a missing
                // token stops here with a message and nothing is sent.
                if (string.IsNullOrEmpty(syncToken))
                {
                    MessageBox.Show(Util.strlTranslate.Translate(45065));
                    return;
                }

                //create new
                Customer bill = new Customer();

                //copy data into it
                CopyClientToCustomer(c, bill);
                // Id and SyncToken are set after CopyClientToCustomer so they identify the
                // existing customer; since the copy marks the object sparse, only the fields it
                // set are changed.
                bill.Id = m.ForeignID;
                bill.SyncToken = syncToken;

                // The default terms replace whatever terms the customer had in QuickBooks.
                bill.SalesTermRef = new ReferenceType() { Value = QDat.TermsDefault };

                //service context
                RefreshTokens();
                DataService service = new DataService(serviceContext);

                //do the update
                var result = service.Update<Customer>(bill);

                //Update integration map
                m.Name = result.DisplayName;
                // The map keeps the display name QuickBooks returned, which can differ from the
                // client name after cleanup, along with the new sync time.
                m.LastSync = System.DateTime.Now;
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception err)
            {
                DialogResult dr = MessageBox.Show(strlTranslate.Translate(45275) + c.Name + Util.strlTranslate.Translate(43604) + Util.CrackException(err));
            }

        }

        /// <summary>
        /// Fills a QuickBooks Customer from a local client, passing values through UtilLimitLength
        /// with 100 for name and email, 21 for phones, 2000 for the whole delivery text, 500 per
        /// address line, 31 for postal code and 255 for city, country and state. Sparse is set so
        /// an update only touches the fields set here.
        /// </summary>
        private static void CopyClientToCustomer(Client A, Customer B)
        {
            B.sparse = true;
            B.sparseSpecified = true;

            string nm = UtilLimitLength(100, A.Name);
            //remove these as they aren't allowed in quickbooks in the name
            nm = nm.Replace(':', '-');
            nm = nm.Replace('\t', ' ');
            nm = nm.Replace('\n', ' ');

            B.DisplayName = nm;
            B.ContactName = A.Contact;
            B.PrimaryPhone = new TelephoneNumber();
            // A null Phone1 is sent as an empty string; Phone2 goes to Fax and Phone3 to
            // AlternatePhone.
            if (A.Phone1 != null)
                B.PrimaryPhone.FreeFormNumber = UtilLimitLength(21, A.Phone1);
            else
                B.PrimaryPhone.FreeFormNumber = string.Empty;

            B.Fax = new TelephoneNumber();
            B.Fax.FreeFormNumber = UtilLimitLength(21, A.Phone2);

            B.AlternatePhone = new TelephoneNumber();
            B.AlternatePhone.FreeFormNumber = UtilLimitLength(21, A.Phone3);

            B.PrimaryEmailAddr = new EmailAddress();
            B.PrimaryEmailAddr.Address = UtilLimitLength(100, A.Email);

            //Addresses
            bool billAddressExists = false;
            B.BillAddr = new PhysicalAddress();
            // The two flags record whether each address has delivery text and decide the copying
            // at the end.
            if (A.MailToAddress.DeliveryAddress != "")
            {
                billAddressExists = true;
                // Each crlf is replaced with _linebreak_ and the text split on '\n'; only the
                // first five pieces fill Line1 to Line5 and the rest are dropped. With no crlf in
                // it, "12 Main St\nSuite 4" gives Line1 "12 Main St" and Line2 "Suite 4".
                string[] al = UtilLimitLength(2000, A.MailToAddress.DeliveryAddress).Replace(GarroNex.Util.Strings.crlf, GarroNex.Util.Strings._linebreak_).Split('\n');
                // Split always returns at least one element, so Line1 is always set once there is
                // delivery text.
                var split = al.GetLength(0);
                if (split > 0)
                    B.BillAddr.Line1 = UtilLimitLength(500, al[0].TrimEnd());
                if (split > 1)
                    B.BillAddr.Line2 = UtilLimitLength(500, al[1].TrimEnd());
                if (split > 2)
                    B.BillAddr.Line3 = UtilLimitLength(500, al[2].TrimEnd());
                if (split > 3)
                    B.BillAddr.Line4 = UtilLimitLength(500, al[3].TrimEnd());
                if (split > 4)
                    B.BillAddr.Line5 = UtilLimitLength(500, al[4].TrimEnd());
            }
            // City, country, postal code and state are copied even when the delivery text is
            // empty.
            B.BillAddr.City = UtilLimitLength(255, A.MailToAddress.City);
            B.BillAddr.Country = UtilLimitLength(255, A.MailToAddress.Country);
            B.BillAddr.PostalCode = UtilLimitLength(31, A.MailToAddress.Postal);
            B.BillAddr.CountrySubDivisionCode = UtilLimitLength(255, A.MailToAddress.StateProv);

            bool shipAddressExists = false;
            B.ShipAddr = new PhysicalAddress();
            if (A.GoToAddress.DeliveryAddress != "")
            {
                shipAddressExists = true;
                string[] al = UtilLimitLength(2000, A.GoToAddress.DeliveryAddress).Replace(GarroNex.Util.Strings.crlf, GarroNex.Util.Strings._linebreak_).Split('\n');
                var split = al.GetLength(0);
                if (split > 0)
                    B.ShipAddr.Line1 = UtilLimitLength(500, al[0].TrimEnd());
                if (split > 1)
                    B.ShipAddr.Line2 = UtilLimitLength(500, al[1].TrimEnd());
                if (split > 2)
                    B.ShipAddr.Line3 = UtilLimitLength(500, al[2].TrimEnd());
                if (split > 3)
                    B.ShipAddr.Line4 = UtilLimitLength(500, al[3].TrimEnd());
                if (split > 4)
                    B.ShipAddr.Line5 = UtilLimitLength(500, al[4].TrimEnd());
            }
            B.ShipAddr.City = UtilLimitLength(255, A.GoToAddress.City);
            B.ShipAddr.Country = UtilLimitLength(255, A.GoToAddress.Country);
            B.ShipAddr.PostalCode = UtilLimitLength(31, A.GoToAddress.Postal);
            B.ShipAddr.CountrySubDivisionCode = UtilLimitLength(255, A.GoToAddress.StateProv);

            //If both, then just leave and don't do anything more
            if (!(shipAddressExists && billAddressExists))
            {
                //If only SHIP both fill in SHIP
                if (shipAddressExists && !billAddressExists)
                {
                    // Only the shipping address has delivery text, so the whole shipping address,
                    // city and postal code included, overwrites the billing address.
                    CopyPhysicalAddress(B.ShipAddr, B.BillAddr);
                }
                //else if only BILL has a value, set ship to bill
                else
                {
                    if (billAddressExists && !shipAddressExists)
                    {
                        // Only the billing address has delivery text, so it overwrites the
                        // shipping address; when neither has delivery text, both keep their own
                        // city, country and postal values.
                        CopyPhysicalAddress(B.BillAddr, B.ShipAddr);
                    }
                }
            }
            B.AcctNum = A.AccountNumber;

        }

        /// <summary>
        /// Exports the listed clients as new QuickBooks customers and shows all collected errors at
        /// the end in one copyable dialog headed by a translated line.
        /// </summary>
        public static void ImportAyaClient(List<Guid> objectIDList)
        {
            /*
             * Ask user if they want customers on import to always be taxed or never taxed
             */
            if(QUSA){
                // When QUSA is set, the tax code dialog must be closed with OK; any other result
                // cancels the whole batch before any client is sent.
                SetQBImportCustomerTaxCode sqbict = new SetQBImportCustomerTaxCode();
                DialogResult goforit = sqbict.ShowDialog();
                if (goforit != System.Windows.Forms.DialogResult.OK)
                {
                    sqbict.Dispose();
                    return;
                }
                sqbict.Dispose();
            }
            System.Collections.ArrayList alErrors = new System.Collections.ArrayList();
            foreach (Guid po in objectIDList)
            {
                try
                {
                    // The per-client overload records its own errors; this empty catch covers what
                    // it throws outside its try, such as the client load.
                    ImportAyaClient(po, alErrors);
                }
                catch { }
            }
            if (alErrors.Count != 0)
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(Util.strlTranslate.Translate(21245));
                // Each error is followed by crlf so every entry sits on its own line.
                foreach (string serr in alErrors)
                {
                    sb.Append(serr);
                    sb.Append(GarroNex.Util.Strings.crlf);
                }
                CopyableMessageBox o = new CopyableMessageBox(sb.ToString());
                DialogResult dr = o.ShowDialog();
                o.Dispose();

            }
        }
        /// <summary>
        /// Adds one client to QuickBooks and records the link. The cache row, the service add and
        /// the map entry are built in that order inside one try, and the row is appended only after
        /// the add returns the new Id.
        /// </summary>
        public static void ImportAyaClient(Guid ClientID, System.Collections.ArrayList alErrors)
        {

            // A client that does not exist is reported with its ID and skipped.
            if (!Client.Exists(ClientID, ""))
            {
                alErrors.Add(Util.strlTranslate.Translate(45403) + ClientID.ToString() + Util.strlTranslate.Translate(12001));
                return;
            }
            Client nc = Client.GetItem(ClientID);
            try
            {
                Customer Bill = new Customer();

                //copy data into it
                CopyClientToCustomer(nc, Bill);
                //did name get cleaned up?
                if (Bill.DisplayName != nc.Name)
                {
                    // The cleaned display name differs when the name was longer than 100
                    // characters or held a colon, tab or newline; the difference is reported but
                    // the export goes on with the cleaned name.
                    alErrors.Add(Util.strlTranslate.Translate(45537) + nc.Name + Util.strlTranslate.Translate(45723) + Bill.DisplayName);
                }

                // The new cache row carries only the display name and email; the addresses are
                // empty Address objects, the other text cells empty and both date cells
                // DateTime.MinValue.
                System.Data.DataRow newrow = customerTable.NewRow();
                newrow[1] = Bill.DisplayName;
                newrow[QDCN_BillAddressA] = new Address();
                newrow[QDCN_ShipAddressA] = new Address();
                newrow["Contact"] = "";
                newrow[QDCN_Phone] = "";
                newrow[QDCN_Phone2] = "";
                newrow[QDCN_Fax] = "";
                newrow[QDCN_EMail] = nc.Email;
                newrow["AccountNumber"] = "";
                newrow[QDCN_DE] = DateTime.MinValue;
                newrow[QDCN_DL] = DateTime.MinValue;

                Bill.SalesTermRef = new ReferenceType() { Value = QDat.TermsDefault };

                if (QUSA)
                {
                    // With a default tax code other than TAX_CODE_ID_NO_TAX the customer gets that
                    // code and is taxable; otherwise it is marked not taxable. TaxableSpecified
                    // must be true or the serializer leaves Taxable out.
                    if (QDat.CustomerTaxCodeDefault != Util.TAX_CODE_ID_NO_TAX)
                    {
                        Bill.DefaultTaxCodeRef = new ReferenceType() { Value = QDat.CustomerTaxCodeDefault };
                        Bill.Taxable = true;
                        Bill.TaxableSpecified=true;
                    }
                    else
                    {
                        Bill.Taxable = false;
                        Bill.TaxableSpecified=true;
                    }
                }

                //refresh tokens
                RefreshTokens();

                //service context
                DataService service = new DataService(serviceContext);
                //do the add
                var ent = service.Add<Customer>(Bill);

                // The Id returned by QuickBooks becomes the row's ListID so later Rows.Find calls
                // on customerTable can locate it; if Add throws, no row or map entry is created.
                newrow[QDCN_ListID] = ent.Id;
                customerTable.Rows.Add(newrow);

                //And the integration map
                IntegrationMap m = QBOIntegration.Maps.Add(QBOIntegration);
                m.Name = ent.DisplayName;	// Store the name of the customer
                m.RootObjectID = nc.ID;
                m.RootObjectType = RootObjectTypes.Client;
                m.LastSync = System.DateTime.Now;
                m.ForeignID = ent.Id;   // Store the id
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception err)
            {
                alErrors.Add(Util.strlTranslate.Translate(45770) + nc.Name + Util.strlTranslate.Translate(43604) + Util.CrackException(err));
            }

        }

        #endregion

        #region Vendor









        #endregion Vendor

        #region internals

        #region CustomerCopy

        /// <summary>
        /// Overwrites every listed field of B with the value from A, empty ones included, so B ends
        /// up a field-by-field copy of A rather than a merge.
        /// </summary>
        private static void CopyPhysicalAddress(PhysicalAddress A, PhysicalAddress B)
        {
            B.City = A.City;
            B.Country = A.Country;
            B.CountryCode = A.CountryCode;
            B.CountrySubDivisionCode = A.CountrySubDivisionCode;
            B.Lat = A.Lat;
            B.Line1 = A.Line1;
            B.Line2 = A.Line2;
            B.Line3 = A.Line3;
            B.Line4 = A.Line4;
            B.Line5 = A.Line5;
            B.Long = A.Long;
            B.Note = A.Note;
            B.PostalCode = A.PostalCode;
            B.PostalCodeSuffix = A.PostalCodeSuffix;
            B.Tag = A.Tag;
        }

        /// <summary>
        /// Builds a QuickBooks vendor from a local vendor like CopyClientToCustomer does for
        /// clients, but with no length limits, only the billing address, and no copying between
        /// billing and shipping addresses.
        /// </summary>
        private static void CopyVendorToQBVendor(GARRATO.GarroNex.BLL.Vendor A, Intuit.Ipp.Data.Vendor B)
        {
            //expects the type to already be set
            B.sparse = true;
            B.sparseSpecified = true;

            //remove these as they aren't allowed in quickbooks in the name
            string nm = A.Name;
            // Same replacements as for customers: a colon becomes a hyphen, and tab and newline
            // become spaces.
            nm = nm.Replace(':', '-');
            nm = nm.Replace('\t', ' ');
            nm = nm.Replace('\n', ' ');

            B.DisplayName = nm;
            B.ContactName = A.Contact;

            B.PrimaryPhone = new TelephoneNumber();
            if (A.Phone1 != null)
                B.PrimaryPhone.FreeFormNumber = A.Phone1;
            else
                B.PrimaryPhone.FreeFormNumber = string.Empty;

            B.Fax = new TelephoneNumber();
            B.Fax.FreeFormNumber = A.Phone2;

            B.AlternatePhone = new TelephoneNumber();
            B.AlternatePhone.FreeFormNumber = A.Phone3;

            B.PrimaryEmailAddr = new EmailAddress();
            B.PrimaryEmailAddr.Address = A.Email;

            //Addresses
            B.BillAddr = new PhysicalAddress();
            if (A.MailToAddress.DeliveryAddress != "")
            {
                // Same splitting as the customer addresses: at most five pieces are used and any
                // further ones are dropped.
                string[] al = A.MailToAddress.DeliveryAddress.Replace(GarroNex.Util.Strings.crlf, GarroNex.Util.Strings._linebreak_).Split('\n');
                var split = al.GetLength(0);
                if (split > 0)
                    B.BillAddr.Line1 = al[0].TrimEnd();
                if (split > 1)
                    B.BillAddr.Line2 = al[1].TrimEnd();
                if (split > 2)
                    B.BillAddr.Line3 = al[2].TrimEnd();
                if (split > 3)
                    B.BillAddr.Line4 = al[3].TrimEnd();
                if (split > 4)
                    B.BillAddr.Line5 = al[4].TrimEnd();
            }
            B.BillAddr.City = A.MailToAddress.City;
            B.BillAddr.Country = A.MailToAddress.Country;
            B.BillAddr.PostalCode = A.MailToAddress.Postal;
            B.BillAddr.CountrySubDivisionCode = A.MailToAddress.StateProv;

            B.AcctNum = A.AccountNumber;
        }

        #endregion CustomerCopy


        #endregion Internals
    }
}
