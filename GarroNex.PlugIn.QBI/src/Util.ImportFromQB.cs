/*
 * Moves customer, vendor, rate and part records from a cached copy of QuickBooks data into
 * GarroNex business objects, and pushes client edits back to QuickBooks. Imports find a row by
 * QuickBooks ID in the cached tables (customerTable, vendorTable, itemTable), build and save a new
 * business object, then add an IntegrationMap to the shared Util.QBI linking the saved object's ID
 * to that QuickBooks ID, and save QBI. Refreshes follow an existing map: the object's ID finds its
 * map, the map's ForeignID finds the cached row, and fields are copied across. The push builds a
 * CustomerMod request, opens a QBFC session, sends it and stamps the map's LastSync. Import
 * failures are appended as text to a caller-supplied list, while the push reports its failures in
 * a message box.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.GarroNex.BLL;
using System.Data;
using System.Collections;
using System.Windows.Forms;
using Interop.QBFC7;

namespace GarroNex.PlugIn.QBI
{
    public partial class Util
    {
        #region Customer related functions



        /// <summary>
        /// Refreshes each listed client from QuickBooks and saves it when the business object
        /// reports it is savable. LoadCustomers runs once here and again inside the per-client
        /// overload for every ID. Any exception for one ID, whether from loading, refreshing or
        /// saving, is swallowed so the loop moves on to the next ID.
        /// </summary>
        public static void RefreshGarroNexClientFromQB(List<Guid> objectIDList)
        {
            LoadCustomers();
            foreach (Guid objectID in objectIDList)
            {
                try
                {
                    //Get the current state of the client object
                    GARRATO.GarroNex.BLL.Client BLLa = GARRATO.GarroNex.BLL.Client.GetItemNoMRU(objectID);
                    RefreshGarroNexClientFromQB(BLLa);
                    // A client left unsavable after the copy is skipped without any message.
                    if (BLLa.IsSavable) BLLa.Save();
                }
                catch
                {
                    //Any exception just means it's not there don't do anything
                }
            }
        }
        /// <summary>
        /// Pulls QuickBooks data into one client in memory without saving it, so the caller must
        /// save. Returns with no changes when QBI.Maps has no entry for the client's ID, or when
        /// the mapped QuickBooks ID is not in the cached customer table.
        /// </summary>
        public static void RefreshGarroNexClientFromQB(GARRATO.GarroNex.BLL.Client c)
        {
            LoadCustomers();
            GARRATO.GarroNex.BLL.IntegrationMap im = QBI.Maps[c.ID];
            if (im == null) return;
            //Pull the customer listing from quickbooks cached data set
            DataRow dr = Util.customerTable.Rows.Find(im.ForeignID);
            if (dr == null) return; //it ain't there, user will have to do an import on this thing
            CopyQBCustomerInfoToGarroNexClient(dr, c);
            string strName = dr["Name"].ToString();//This is the full hierarchical name
            // Names over 255 characters keep only their first 255, so a 300-character name loses
            // its last 45. Name is set here because the copy above does not touch it.
            if (strName.Length > 255) strName = strName.Substring(0, 255);
            c.Name = strName;
        }

        /// <summary>
        /// Creates a new client from one cached QuickBooks customer row and links the two with a
        /// new IntegrationMap. Each failure adds a message to alErrors and stops. This method does
        /// not call LoadCustomers, so the customer table must already be loaded.
        /// </summary>
        public static void ImportQBCustomer(string QuickBooksID, ArrayList alErrors)
        {
            DataRow dr = Util.customerTable.Rows.Find(QuickBooksID);
            if (dr == null)
            {
                // The error text is a string-table prefix followed by the ID that was not found.
                alErrors.Add(Resources.StringTable.GetString(39563) + QuickBooksID);
                return;
            }

            string strName = dr["Name"].ToString();//This is the full hierarchical name
            // An over-long name is reported but does not stop the import. The message carries the
            // full name, and the import goes on with the first 255 characters.
            if (strName.Length > 255)
            {
                alErrors.Add(Resources.StringTable.GetString(39626) + dr["Name"].ToString() + Resources.StringTable.GetString(39808) + strName);
                strName = strName.Substring(0, 255);
            }

            try
            {
                // The duplicate check passes the full QuickBooks name, not the shortened strName,
                // with Guid.Empty as the ID argument.
                if (GARRATO.GarroNex.BLL.Client.Exists(Guid.Empty, dr["Name"].ToString()))
                {
                    alErrors.Add(Resources.StringTable.GetString(39847) + dr["Name"].ToString() + Resources.StringTable.GetString(39884));
                    return;
                }
                //Insert it into the GarroNex database
                GARRATO.GarroNex.BLL.Client newClient = GARRATO.GarroNex.BLL.Client.NewItem();
                // Name is set first because CopyQBCustomerInfoToGarroNexClient only sets
                // addresses, contact, phones, email and account number.
                newClient.Name = strName;
                CopyQBCustomerInfoToGarroNexClient(dr, newClient);
                if (!newClient.IsSavable)
                {
                    // The broken rules are listed in the error, and nothing is saved or mapped.
                    alErrors.Add(Resources.StringTable.GetString(39937) + newClient.Name + Resources.StringTable.GetString(40034) + newClient.GetBrokenRulesString());
                    return;
                }
                // Save returns the saved object, which replaces newClient so that the ID used for
                // the map comes from the saved instance.
                newClient = (GARRATO.GarroNex.BLL.Client)newClient.Save();

                //Insert IntegrationMap
                GARRATO.GarroNex.BLL.IntegrationMap im = Util.QBI.Maps.Add(Util.QBI);
                im.Name = strName;
                im.RootObjectID = newClient.ID;
                im.RootObjectType = GARRATO.GarroNex.BLL.RootObjectTypes.Client;
                im.LastSync = System.DateTime.Now;
                im.ForeignID = QuickBooksID;
                Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
            }
            catch (System.Exception er)
            {
                // Customer errors are formatted through CrackException, while the vendor, rate and
                // part imports report the inner exception's message instead.
                alErrors.Add(Resources.StringTable.GetString(40111) + strName + Resources.StringTable.GetString(40222) + CrackException(er));
            }

        }

        /// <summary>
        /// Copies both addresses and the contact details from a cached customer row onto a client
        /// without saving. The address columns must hold Util.Address values, or the cast throws.
        /// Contact is always overwritten, even with empty text. Phones, email and account number
        /// are copied only when the row's value is non-empty, so blank QuickBooks fields leave the
        /// client's existing values in place.
        /// </summary>
        public static void CopyQBCustomerInfoToGarroNexClient(DataRow dr, GARRATO.GarroNex.BLL.Client c)
        {
            Util.Address ad = (Util.Address)dr["MailToAddress"];

            c.MailToAddress.DeliveryAddress = ad.DeliveryAddress;
            c.MailToAddress.City = ad.City;
            c.MailToAddress.StateProv = ad.StateProv;
            c.MailToAddress.Country = ad.Country;
            c.MailToAddress.Postal = ad.Postal;

            ad = (Util.Address)dr["GoToAddress"];

            c.GoToAddress.DeliveryAddress = ad.DeliveryAddress;
            c.GoToAddress.City = ad.City;
            c.GoToAddress.StateProv = ad.StateProv;
            c.GoToAddress.Country = ad.Country;
            c.GoToAddress.Postal = ad.Postal;
            c.PopulateBothAddresses();

            c.Contact = dr["Contact"].ToString();

            // ToString on a DBNull value gives an empty string, so a null column is skipped the
            // same way as blank text.
            if (dr["Phone1"].ToString() != "")
                c.Phone1 = dr["Phone1"].ToString();

            if (dr["Phone2"].ToString() != "")
                c.Phone2 = dr["Phone2"].ToString();

            if (dr["Phone3"].ToString() != "")
                c.Phone3 = dr["Phone3"].ToString();

            if (dr["Email"].ToString() != "")
                c.Email = dr["Email"].ToString();

            if (dr["AccountNumber"].ToString() != "")
                c.AccountNumber = dr["AccountNumber"].ToString();

        }

        #endregion



        #region Vendor related functions


        /// <summary>
        /// Import a QB vendor as an Aya one
        /// </summary>
        public static void ImportQBVendor(string QuickBooksID, VendorTypes AsVendorType, System.Collections.ArrayList alErrors)
        {
            // Follows the same steps as ImportQBCustomer but for vendors. The vendor type comes
            // from the caller, and address and contact fields are copied inline, with no
            // PopulateBothAddresses call.
            DataRow dr = Util.vendorTable.Rows.Find(QuickBooksID);
            if (dr == null)
            {
                alErrors.Add(Resources.StringTable.GetString(40285) + QuickBooksID);
                return;
            }
            string strName = dr["Name"].ToString();//This is the full hierarchical name
            if (strName.Length > 255)
            {
                alErrors.Add(Resources.StringTable.GetString(40344) + dr["Name"].ToString() + Resources.StringTable.GetString(39808) + strName);
                strName = strName.Substring(0, 255);
            }

            try
            {
                // As with customers, the duplicate test uses the untruncated name.
                if (GARRATO.GarroNex.BLL.Vendor.Exists(Guid.Empty, dr["Name"].ToString()))
                {
                    alErrors.Add(Resources.StringTable.GetString(40518) + dr["Name"].ToString() + Resources.StringTable.GetString(39884));
                    return;
                }
                //Insert it into the GarroNex database
                GARRATO.GarroNex.BLL.Vendor newVendor = GARRATO.GarroNex.BLL.Vendor.NewItem();
                newVendor.VendorType = AsVendorType;
                newVendor.Name = strName;
                Util.Address ad = (Util.Address)dr["MailToAddress"];

                newVendor.MailToAddress.DeliveryAddress = ad.DeliveryAddress;
                newVendor.MailToAddress.City = ad.City;
                newVendor.MailToAddress.StateProv = ad.StateProv;
                newVendor.MailToAddress.Country = ad.Country;
                newVendor.MailToAddress.Postal = ad.Postal;

                ad = (Util.Address)dr["GoToAddress"];

                newVendor.GoToAddress.DeliveryAddress = ad.DeliveryAddress;
                newVendor.GoToAddress.City = ad.City;
                newVendor.GoToAddress.StateProv = ad.StateProv;
                newVendor.GoToAddress.Country = ad.Country;
                newVendor.GoToAddress.Postal = ad.Postal;

                newVendor.Contact = dr["Contact"].ToString();

                // Empty or DBNull values are skipped, leaving the new vendor's defaults in place.
                if (dr["Phone1"].ToString() != "")
                    newVendor.Phone1 = dr["Phone1"].ToString();

                if (dr["Phone2"].ToString() != "")
                    newVendor.Phone2 = dr["Phone2"].ToString();

                if (dr["Phone3"].ToString() != "")
                    newVendor.Phone3 = dr["Phone3"].ToString();

                if (dr["Email"].ToString() != "")
                    newVendor.Email = dr["Email"].ToString();

                if (dr["AccountNumber"].ToString() != "")
                    newVendor.AccountNumber = dr["AccountNumber"].ToString();

                // When validation fails, nothing is saved and no map is added.
                if (!newVendor.IsSavable)
                {
                    alErrors.Add(Resources.StringTable.GetString(40551) + newVendor.Name + Resources.StringTable.GetString(40034) + newVendor.GetBrokenRulesString());
                    return;
                }
                // The saved instance replaces newVendor so that its ID goes into the map.
                newVendor = (GARRATO.GarroNex.BLL.Vendor)newVendor.Save();

                //Insert IntegrationMap
                GARRATO.GarroNex.BLL.IntegrationMap im = QBI.Maps.Add(Util.QBI);
                im.Name = strName;
                im.RootObjectID = newVendor.ID;
                im.RootObjectType = RootObjectTypes.Vendor;
                im.LastSync = System.DateTime.Now;
                im.ForeignID = QuickBooksID;
                QBI = (GARRATO.GarroNex.BLL.Integration)QBI.Save();
            }
            catch (System.Exception er)
            {

                // Only one level is unwrapped: the inner exception's message is reported when
                // there is one, otherwise the outer one's.
                if (er.InnerException != null) er = er.InnerException;
                alErrors.Add(Resources.StringTable.GetString(40644) + strName + Resources.StringTable.GetString(40222) + er.Message);
            }

        }




        #endregion


        #region Rate related functions



        /// <summary>
        /// Import a QB item as an GarroNex rate
        /// </summary>  
        public static void ImportQBRate(string QuickBooksID, RateTypes AsRateType, Guid MostLikelyRateUnitChargeDescriptionID, System.Collections.ArrayList alErrors)
        {
            //Pull this out of the cached data set
            DataRow dr = Util.itemTable.Rows.Find(QuickBooksID);
            if (dr == null)
            {
                alErrors.Add(Resources.StringTable.GetString(40751) + QuickBooksID);
                return;
            }
            string strName = dr["Name"].ToString();//This is the full hierarchical name
            if (strName.Length > 255)
            {
                alErrors.Add(Resources.StringTable.GetString(40806) + dr["Name"].ToString() + Resources.StringTable.GetString(39808) + strName);
                strName = strName.Substring(0, 255);
            }

            try
            {
                // The duplicate test uses the full QuickBooks name, not the shortened one.
                if (GARRATO.GarroNex.BLL.Rate.Exists(Guid.Empty, dr["Name"].ToString()))
                {
                    alErrors.Add(Resources.StringTable.GetString(40972) + dr["Name"].ToString() + Resources.StringTable.GetString(39884));
                    return;
                }

                //Insert it into the GarroNex database
                GARRATO.GarroNex.BLL.Rates BLLRates = GARRATO.GarroNex.BLL.Rates.GetItems(false);
                GARRATO.GarroNex.BLL.Rate newItem = BLLRates.Add();
                newItem.RateType = AsRateType;
                newItem.Name = strName;
                // SalesPrice and PurchaseCost are unboxed straight to decimal. A DBNull or any
                // other type throws InvalidCastException, which the catch below turns into an
                // error entry.
                newItem.Charge = (decimal)dr["SalesPrice"];
                newItem.ContractRate = false;
                newItem.Cost = (decimal)dr["PurchaseCost"];
                newItem.Description = Truncate(255, dr["SalesDesc"].ToString());
                // The charge unit comes from the caller's argument, not from the row.
                newItem.RateUnitChargeDescriptionID = MostLikelyRateUnitChargeDescriptionID;

                if (!newItem.IsSavable)
                {
                    // The error names newItem.Name, which holds the shortened strName.
                    alErrors.Add(Resources.StringTable.GetString(41001) + newItem.Name + Resources.StringTable.GetString(40034) + newItem.GetBrokenRulesString());
                    return;
                }

                BLLRates = (GARRATO.GarroNex.BLL.Rates)BLLRates.Save();

                //Insert IntegrationMap
                GARRATO.GarroNex.BLL.IntegrationMap im = Util.QBI.Maps.Add(Util.QBI);
                im.Name = strName;
                im.RootObjectID = newItem.ID;
                im.RootObjectType = GARRATO.GarroNex.BLL.RootObjectTypes.Rate;
                im.LastSync = System.DateTime.Now;
                im.ForeignID = QuickBooksID;
                QBI = (GARRATO.GarroNex.BLL.Integration)QBI.Save();
            }
            catch (System.Exception er)
            {
                if (er.InnerException != null) er = er.InnerException;
                alErrors.Add(Resources.StringTable.GetString(41090) + strName + Resources.StringTable.GetString(40222) + er.Message);
            }

        }



        #endregion


        #region Part related functions


        /// <summary>
        /// Refreshes each listed part from the cached QuickBooks item table and saves it when
        /// savable. Any exception for one ID is swallowed and the loop continues. Parts are loaded
        /// with GetItem here, where the client loop uses GetItemNoMRU.
        /// </summary>
        public static void RefreshGarroNexPartFromQB(List<Guid> objectIDList)
        {
            LoadQBItems();
            foreach (Guid objectID in objectIDList)
            {
                try
                {
                    //Get the current state of the part object
                    GARRATO.GarroNex.BLL.Part BLLa = GARRATO.GarroNex.BLL.Part.GetItem(objectID);
                    RefreshGarroNexPartFromQB(BLLa);
                    if (BLLa.IsSavable) BLLa.Save();
                }
                catch
                {
                    //Any exception just means it's not there don't do anything
                }
            }
        }
        /// <summary>
        /// Pulls one mapped item's name, description, wholesaler and prices into a part in memory,
        /// and returns unchanged when there is no map or no cached row. The QuickBooks name, cut to
        /// 255 characters, becomes PartNumber, and SalesDesc becomes the part's Name.
        /// </summary>
        public static void RefreshGarroNexPartFromQB(GARRATO.GarroNex.BLL.Part c)
        {
            LoadQBItems();
            GARRATO.GarroNex.BLL.IntegrationMap im = QBI.Maps[c.ID];
            if (im == null) return;
            //Pull the item listing from quickbooks cached data set
            DataRow dr = Util.itemTable.Rows.Find(im.ForeignID);
            if (dr == null) return; //it ain't there, user will have to do an import on this thing

            string strName = dr["Name"].ToString();//This is the full hierarchical name
            if (strName.Length > 255) strName = strName.Substring(0, 255);
            c.PartNumber = strName;
            c.Name = Truncate(255, dr["SalesDesc"].ToString());
            // The wholesaler is looked up by the QuickBooks item ID, not by any field of the row.
            c.WholesalerID = AyaVendorForQBItem(im.ForeignID);
            // Unboxing to decimal throws on a DBNull price. The list overload's catch then skips
            // this part without saving it.
            c.Retail = (decimal)dr["SalesPrice"];
            c.Cost = (decimal)dr["PurchaseCost"];
        }

        /// <summary>
        /// Import a QB Item as a part
        /// </summary>
        public static void ImportQBPart(string QuickBooksID, System.Collections.ArrayList alErrors)
        {
            //Pull this out of the cached data set
            DataRow dr = Util.itemTable.Rows.Find(QuickBooksID);
            if (dr == null)
            {
                alErrors.Add(Resources.StringTable.GetString(41193) + QuickBooksID);
                return;
            }
            string strName = dr["Name"].ToString();//This is the full hierarchical name
            if (strName.Length > 255)
            {
                alErrors.Add(Resources.StringTable.GetString(41248) + dr["Name"].ToString() + Resources.StringTable.GetString(39808) + strName);
                strName = strName.Substring(0, 255);
            }

            try
            {
                // Part.Exists receives the full QuickBooks name, the same text that becomes
                // PartNumber below once shortened.
                if (GARRATO.GarroNex.BLL.Part.Exists(Guid.Empty, dr["Name"].ToString()))
                {
                    alErrors.Add(Resources.StringTable.GetString(41438) + dr["Name"].ToString() + Resources.StringTable.GetString(39884));
                    return;
                }

                //Insert it into the GarroNex database
                GARRATO.GarroNex.BLL.Part newPart = GARRATO.GarroNex.BLL.Part.NewItem();
                newPart.PartNumber = strName;
                newPart.Name = Truncate(255, dr["SalesDesc"].ToString());
                // WholesalerID is resolved from the QuickBooks ID by AyaVendorForQBItem, the same
                // lookup the refresh uses.
                newPart.WholesalerID = AyaVendorForQBItem(QuickBooksID);
                newPart.Retail = (decimal)dr["SalesPrice"];
                newPart.Cost = (decimal)dr["PurchaseCost"];

                if (!newPart.IsSavable)
                {
                    // The error shows newPart.Name, which is the SalesDesc text, not the
                    // QuickBooks name.
                    alErrors.Add(Resources.StringTable.GetString(41491) + newPart.Name + Resources.StringTable.GetString(40034) + newPart.GetBrokenRulesString());
                    return;
                }

                // The saved instance replaces newPart so that its ID goes into the map.
                newPart = (GARRATO.GarroNex.BLL.Part)newPart.Save();

                //Insert IntegrationMap
                GARRATO.GarroNex.BLL.IntegrationMap im = Util.QBI.Maps.Add(Util.QBI);
                im.Name = strName;
                im.RootObjectID = newPart.ID;
                im.RootObjectType = GARRATO.GarroNex.BLL.RootObjectTypes.Part;
                im.LastSync = System.DateTime.Now;
                im.ForeignID = QuickBooksID;
                QBI = (GARRATO.GarroNex.BLL.Integration)QBI.Save();
            }
            catch (System.Exception er)
            {
                // One level of inner exception is unwrapped for the message.
                if (er.InnerException != null) er = er.InnerException;
                alErrors.Add(Resources.StringTable.GetString(41580) + strName + Resources.StringTable.GetString(40222) + er.Message);
            }

        }



        #endregion


        #region GarroNex Client -> QB Customer


        /// <summary>
        /// Pushes each listed client to QuickBooks, and each one opens and closes its own
        /// connection inside the per-client overload. Unlike the pull loops, this one does not call
        /// LoadCustomers, so customerTable must already hold the mapped rows or the client is
        /// skipped. Exceptions while loading a client are swallowed here, while the per-client
        /// overload reports its own failures in a message box.
        /// </summary>
        public static void RefreshQBClientFromGarroNex(List<Guid> objectIDList)
        {
            foreach (Guid objectID in objectIDList)
            {
                try
                {
                    //Get the current state of the client object
                    GARRATO.GarroNex.BLL.Client BLLa = GARRATO.GarroNex.BLL.Client.GetItemNoMRU(objectID);
                    RefreshQBClientFromGarroNex(BLLa);
                }
                catch
                {
                    //Any exception just means it's not there don't do anything
                }
            }
        }
        /// <summary>
        /// Sends one client's name, contact, phones, email, addresses, account number and default
        /// terms to its mapped QuickBooks customer as a CustomerMod request. Nothing is sent when
        /// there is no map, no cached row, or an empty edit sequence for the mapped ID. QuickBooks
        /// applies a modify only when EditSequence matches its current value, which is why the
        /// sequence is read first. On success the map's name and LastSync are updated and QBI is
        /// saved. On failure the session and connection are closed as needed and the error is
        /// shown.
        /// </summary>
        public static void RefreshQBClientFromGarroNex(GARRATO.GarroNex.BLL.Client c)
        {
            //Get the integration map
            GARRATO.GarroNex.BLL.IntegrationMap im = Util.QBI.Maps[c.ID];
            if (im == null) return;
            //Pull the customer listing from quickbooks cached data set
            DataRow dr = Util.customerTable.Rows.Find(im.ForeignID);
            if (dr == null) return;
            //Use the sync token from QB to see if this has changed in the past...
            string strToken = GetCustomerEditSequence(im.ForeignID);
            if (string.IsNullOrEmpty(strToken))
            {
                // With no edit sequence the user is told, and the method returns before any
                // connection is opened.
                DialogResult rs2 = MessageBox.Show(Resources.StringTable.GetString(41683));
                return;
            }

            //all updates may not exceed this length
            string strName = c.Name;
            // Names longer than 41 characters keep their first 41, so a 50-character name loses 9.
            // The same text goes to the cached row, the request and the map.
            if (strName.Length > 41) strName = strName.Substring(0, 41);

            // The session manager is created outside the try so that the catch can close whatever
            // was opened.
            QBSessionManager qbint = new QBSessionManagerClass();
            bool bSessionBegun = false;
            bool bConnected = false;

            try
            {
                IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(qbint);
                // roeStop makes QuickBooks stop at the first failed request in the set, and here
                // the set holds just this one modify request.
                requestMsgSet.Attributes.OnError = ENRqOnError.roeStop;
                ICustomerMod modQuery = requestMsgSet.AppendCustomerModRq();
                modQuery.ListID.SetValue(im.ForeignID);
                modQuery.EditSequence.SetValue(strToken);
                //Update the cache
                dr["Name"] = strName;
                // The cached row is rewritten before the connection opens. Only the name keeps a
                // value, and the other fields become empty text or new Address objects, with the
                // current time in a column named from the string table.
                dr["MailToAddress"] = new Address();
                dr["GoToAddress"] = new Address();
                dr["Phone1"] = "";
                dr["Phone2"] = "";
                dr["Phone3"] = "";
                dr["Email"] = "";
                dr["Contact"] = "";
                dr[Resources.StringTable.GetString(38195)] = System.DateTime.Now;
                dr["AccountNumber"] = "";


                modQuery.Name.SetValue(strName);
                modQuery.Contact.SetValue(Truncate(41, c.Contact));
                // A null Phone1 is sent as empty text. Phone2 is sent as the fax number and Phone3
                // as the alternate phone.
                if (c.Phone1 != null)
                    modQuery.Phone.SetValue(Truncate(21, c.Phone1));
                else
                    modQuery.Phone.SetValue("");
                modQuery.Fax.SetValue(Truncate(21, c.Phone2));
                modQuery.AltPhone.SetValue(Truncate(21, c.Phone3));
                modQuery.Email.SetValue(Truncate(99, c.Email));

                //Bill/delivery address
                bool bHaveBilling = false;
                // Addr1 of each address always carries the client name, so the delivery lines
                // start at Addr2.
                modQuery.BillAddress.Addr1.SetValue(Truncate(41, c.Name));
                if (c.MailToAddress.DeliveryAddress != "")
                {
                    bHaveBilling = true;
                    // After one string-table value is replaced by another, the delivery text is
                    // split on newline characters. Its lines fill Addr2, Addr3 and, only when
                    // QVersion exceeds 1.1, Addr4, and any further lines are dropped. For example,
                    // three lines fill Addr2 to Addr4 above 1.1 but only Addr2 and Addr3 at 1.1 or
                    // lower. TrimEnd strips trailing whitespace from each line.
                    string[] strs = c.MailToAddress.DeliveryAddress.Replace(Resources.StringTable.GetString(10537), Resources.StringTable.GetString(41887)).Split('\n');
                    if (strs.GetLength(0) > 0) modQuery.BillAddress.Addr2.SetValue(Truncate(41, strs[0].TrimEnd()));
                    if (strs.GetLength(0) > 1) modQuery.BillAddress.Addr3.SetValue(Truncate(41, strs[1].TrimEnd()));
                    if (QVersion > 1.1)
                    {
                        if (strs.GetLength(0) > 2) modQuery.BillAddress.Addr4.SetValue(Truncate(41, strs[2].TrimEnd()));
                    }
                }
                // City, country, postal code and state are sent even when there are no delivery
                // lines, each passed through Truncate with its own length argument.
                modQuery.BillAddress.City.SetValue(Truncate(31, c.MailToAddress.City));
                modQuery.BillAddress.Country.SetValue(Truncate(31, c.MailToAddress.Country));
                modQuery.BillAddress.PostalCode.SetValue(Truncate(13, c.MailToAddress.Postal));
                modQuery.BillAddress.State.SetValue(Truncate(21, c.MailToAddress.StateProv));


                bool bHaveDelivery = false;
                modQuery.ShipAddress.Addr1.SetValue(Truncate(41, c.Name));
                // The lines are handled the same way as for the billing address.
                if (c.GoToAddress.DeliveryAddress != "")
                {
                    bHaveDelivery = true;
                    string strtmp = c.GoToAddress.DeliveryAddress.Replace(Resources.StringTable.GetString(10537), Resources.StringTable.GetString(41887));
                    string[] strs = strtmp.Split('\n');
                    if (strs.GetLength(0) > 0) modQuery.ShipAddress.Addr2.SetValue(Truncate(41, strs[0].TrimEnd()));
                    if (strs.GetLength(0) > 1) modQuery.ShipAddress.Addr3.SetValue(Truncate(41, strs[1].TrimEnd()));
                    if (QVersion > 1.1)
                    {
                        if (strs.GetLength(0) > 2) modQuery.ShipAddress.Addr4.SetValue(Truncate(41, strs[2].TrimEnd()));
                    }
                }
                modQuery.ShipAddress.City.SetValue(Truncate(31, c.GoToAddress.City));
                modQuery.ShipAddress.Country.SetValue(Truncate(31, c.GoToAddress.Country));
                modQuery.ShipAddress.PostalCode.SetValue(Truncate(13, c.GoToAddress.Postal));
                modQuery.ShipAddress.State.SetValue(Truncate(21, c.GoToAddress.StateProv));

                //Set the bill to a ship to if they don't have bill to but they have ship to
                if (bHaveDelivery && !bHaveBilling)
                {
                    // When only one side has delivery lines, it is copied over the other. When
                    // both or neither have lines, each keeps what was set above.
                    CopyAddress(modQuery.ShipAddress, modQuery.BillAddress);
                }
                else
                {
                    if (bHaveBilling && !bHaveDelivery)
                    {
                        CopyAddress(modQuery.BillAddress, modQuery.ShipAddress);
                    }
                }


                modQuery.AccountNumber.SetValue(Truncate(99, c.AccountNumber));
                // Terms come from QDat.TermsDefault on every update, not from the client.
                modQuery.TermsRef.ListID.SetValue(QDat.TermsDefault);

                //OpenConnection2 is required in interop version 6.0, it replaces OpenConnection
                //OpenConnection2's second parameter is the application name. it can not be blank
                qbint.OpenConnection2("", Resources.StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
                // This flag is set right after the connection opens, so the catch closes the
                // connection even if BeginSession throws.
                bConnected = true;
                qbint.BeginSession("", ENOpenMode.omDontCare);
                // Set right after BeginSession, so the catch ends the session only when one was
                // begun; bConnected likewise closes only an open connection.
                bSessionBegun = true;

                //Send the request and get the response from QuickBooks
                IMsgSetResponse responseMsgSet = qbint.DoRequests(requestMsgSet);

                // Only one request was sent, so only the first response is examined.
                IResponse response = responseMsgSet.ResponseList.GetAt(0);
                //check the status code of the response, 0 indicates no errors
                if (response.StatusCode != 0)
                {
                    // A non-zero status becomes an exception so that the catch below reports it
                    // with the QuickBooks status message and code.
                    throw new System.ApplicationException(response.StatusMessage + Resources.StringTable.GetString(38281) + response.StatusCode);
                }

                //Get the customer return data from the response
                ICustomerRet modRet = response.Detail as ICustomerRet;

                string strNewToken = modRet.ListID.GetValue();

                // Cleanup runs in reverse order of opening: the session ends before the connection
                // closes. Each flag is cleared so the catch cannot repeat a step.
                requestMsgSet.ClearRequests();
                qbint.EndSession();
                bSessionBegun = false;

                qbint.CloseConnection();
                bConnected = false;

                //Update the list name incase it got changed
                im.Name = strName;
                // The map is updated only after QuickBooks returned a zero status. Saving QBI
                // persists it and replaces the shared integration.
                im.LastSync = System.DateTime.Now;
                QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
            }
            catch (System.Exception er)
            {
                if (bSessionBegun)
                {
                    qbint.EndSession();
                }
                if (bConnected)
                {
                    qbint.CloseConnection();
                }
                // One level of inner exception is unwrapped for the message.
                if (er.InnerException != null) er = er.InnerException;
                DialogResult rs = MessageBox.Show(Resources.StringTable.GetString(41890) + strName + Resources.StringTable.GetString(40222) + er.Message);
            }

        }

        #endregion

        /// <summary>
        /// Runs ImportAyaClient for each ID with one shared error list, then shows all collected
        /// errors together. An exception thrown out of one ID is swallowed and adds nothing to the
        /// list.
        /// </summary>
        public static void ImportAyaClient(List<Guid> objectIDList)
        {
            System.Collections.ArrayList alErrors = new ArrayList();
            foreach (Guid objectID in objectIDList)
            {
                try
                {
                    ImportAyaClient(objectID, alErrors);
                }
                catch
                {
                    //Any exception just means it's not there don't do anything
                }
            }


            if (alErrors.Count > 0)
            {
                //Tell the user that there were problems
                System.Text.StringBuilder sb = new StringBuilder();
                // The message is a string-table header followed by each error and a string-table
                // separator.
                sb.Append(Resources.StringTable.GetString(20091));
                foreach (string s in alErrors)
                {
                    sb.Append(s);
                    sb.Append(Resources.StringTable.GetString(1428));
                }
                CopyableMessageBox cmb = new CopyableMessageBox(sb.ToString());
                DialogResult ds = cmb.ShowDialog();
                // A form shown with ShowDialog is not disposed when it closes, so it is disposed
                // here.
                cmb.Dispose();
            }

        }
    }
}
