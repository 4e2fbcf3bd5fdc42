/*
 * Mirrors QuickBooks Online customers, vendors, accounts, terms, tax codes and company preferences
 * into static in-memory caches, and copies cached customer data onto GarroNex clients. Each loader
 * calls RefreshTokens, builds its DataTable schema on first use or else clears the existing table,
 * then pages through a QueryService query 1000 records at a time; failures are logged to the
 * integration log and rethrown. The refresh routines reload the customer cache and look up a
 * client's mapped QuickBooks ID in it. The import routine reads that cache as already loaded,
 * creates a client and records an integration map.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;

using Intuit.Ipp.Core;
using Intuit.Ipp.Data;
using Intuit.Ipp.Exception;
using Intuit.Ipp.QueryFilter;

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {
        #region Table caches

        //CUSTOMERS
        static void LoadCustomerDataTable()
        {

            // Every loader, and LoadPreferences, calls RefreshTokens before it builds a
            // QueryService on serviceContext.
            RefreshTokens();

            //cache is it's own thing since it can be any # of customers
            //clear if exists
            if (customerTable == null)
            {
                // The schema is built only on the first load. Later loads call Clear, which keeps
                // the same DataTable instance with its columns and primary key, so references
                // handed out earlier see the reloaded rows.
                customerTable = new DataTable("CustomerDataTable");
                customerTable.Columns.Add("ID", typeof(String)); //QB identifier
                DataColumn dc = customerTable.Columns.Add("Name", typeof(String));
                // The address columns hold Address objects built by CreateAddressFromIntuitPA, so
                // readers cast the cell back to Address instead of parsing text.
                DataColumn dcBillAddr = customerTable.Columns.Add("BillingAddress", typeof(Address));
                DataColumn dcShipAddr = customerTable.Columns.Add("ShippingAddress", typeof(Address));
                customerTable.Columns.Add("Phone1", typeof(String));
                DataColumn dcPhone2 = customerTable.Columns.Add("Phone2", typeof(String));
                DataColumn dcFax = customerTable.Columns.Add("Fax", typeof(String));
                customerTable.Columns.Add("Email", typeof(String));
                DataColumn dcContact = customerTable.Columns.Add("Contact", typeof(String));
                customerTable.Columns.Add("Date1", typeof(DateTime));
                DataColumn dcDate2 = customerTable.Columns.Add("Date2", typeof(DateTime));
                DataColumn dcAccountNumber = customerTable.Columns.Add("AccountNumber", typeof(String));
                DataColumn dcTaxExempt = customerTable.Columns.Add("TaxExempt", typeof(bool));
                DataColumn dcTaxProfile = customerTable.Columns.Add("TaxProfile", typeof(String));

                // Keying on the QuickBooks Id lets Rows.Find and Rows.Contains locate a customer
                // directly. Sorting only changes DefaultView, not the order of Rows.
                customerTable.PrimaryKey = new DataColumn[] { customerTable.Columns[0] };
                customerTable.DefaultView.Sort = "Name";
            }
            else
                customerTable.Clear();

            //get the data and store it
            try
            {
                // pos starts at 0 and moves on by 1000 after any page of 999 or more rows, and a
                // smaller page ends the loop. If pages come back as 1000, 1000 and 300 rows, three
                // requests are made, at positions 0, 1000 and 2000.
                bool done = false;
                int pos = 0;

                var service = new QueryService<Customer>(serviceContext);

                while (!done)
                {
                    // The page is materialised with ToList so its Count can decide the loop exit.
                    // The rows of that final page are still added after done is set.
                    IList<Customer> customerResults = service.ExecuteIdsQuery("SELECT * FROM Customer ORDERBY DisplayName STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    int recordCount = customerResults.Count;

                    //exit loop if done
                    if (recordCount < 999)
                        done = true;
                    else
                        pos += 1000;


                    Customer cust;
                    // Rows.Add fills columns by position: PrimaryPhone goes to Phone1, Fax to
                    // Phone2, AlternatePhone to Fax, CreateTime to Date1, LastUpdatedTime to
                    // Date2, and Taxable to TaxExempt.
                    foreach (Customer c in customerResults)
                    {
                        cust = c as Customer;

                        // A non-taxable customer gets TAX_CODE_ID_NO_TAX. A taxable one gets its
                        // own DefaultTaxCodeRef, or else the company default from QBPreferences,
                        // and if neither exists it keeps TAX_CODE_ID_NO_TAX. The QBPreferences
                        // branch reads preferences that LoadPreferences fills.
                        string TaxProfile = TAX_CODE_ID_NO_TAX;
                        if (c.Taxable)
                        {
                            if (c.DefaultTaxCodeRef != null)
                                TaxProfile = c.DefaultTaxCodeRef.Value;
                            else if (QBPreferences.TaxPrefs.AnyIntuitObject != null)
                                TaxProfile = QBPreferences.TaxPrefs.AnyIntuitObject.Value;
                        }


                        // The Contains guard skips an Id that is already in the table, so a
                        // customer returned on two pages cannot make Rows.Add throw a primary-key
                        // ConstraintException.
                        if (!customerTable.Rows.Contains(cust.Id))
                            customerTable.Rows.Add(
                              cust.Id,
                              cust.DisplayName,
                              CreateAddressFromIntuitPA(cust.BillAddr),
                              CreateAddressFromIntuitPA(cust.ShipAddr),
                              GetPhoneNumber(cust.PrimaryPhone),
                              GetPhoneNumber(cust.Fax),
                              GetPhoneNumber(cust.AlternatePhone),
                              GetEmailAddress(cust.PrimaryEmailAddr),
                              cust.ContactName,
                              cust.MetaData.CreateTime,
                              cust.MetaData.LastUpdatedTime,
                              cust.AcctNum,
                              cust.Taxable,  //not tax exempt = taxable
                              TaxProfile);
                    }
                }
            }
            catch (Exception ex)
            {
                //log QB exceptions to integration log file
                IntegrationLog.Log(Util.QBID, "Util::GetCustomerDataTable() exception = " + CrackException(ex));
                // Rethrowing with a bare throw keeps the original stack trace. Rows from pages
                // already read stay in the table.
                throw;
            }
        }

        /// <summary>
        /// A missing phone becomes an empty string. A present one returns FreeFormNumber unchanged,
        /// which is stored as DBNull if it is null, and DBNull reads back through ToString as
        /// empty.
        /// </summary>
        private static string GetPhoneNumber(TelephoneNumber phone)
        {
            if (phone == null)
                return string.Empty;
            return phone.FreeFormNumber;
        }

        /// <summary>
        /// Same null handling as GetPhoneNumber, for the primary email address.
        /// </summary>
        private static string GetEmailAddress(EmailAddress email)
        {
            if (email == null)
                return string.Empty;
            return email.Address;
        }

        /// <summary>
        /// Returns a new Address whose five fields are never null. They start empty, a null
        /// PhysicalAddress returns that blank Address, and each value read from QuickBooks is reset
        /// to empty if null. CopyQBCustomerInfoToGarroNexClient relies on this when it tests each
        /// field with IsNullOrEmpty.
        /// </summary>
        private static Address CreateAddressFromIntuitPA(PhysicalAddress pa)
        {
            Address a = new Address();
            a.City = "";
            a.Country = "";
            a.DeliveryAddress = "";
            a.Postal = "";
            a.StateProv = "";
            if (pa == null)
                return a;

            a.DeliveryAddress = pa.Line1;
            // Line2 through Line5 are each appended to Line1 through AyaBizUtils.SS, with a CRLF
            // passed as its first argument, so the lines become one DeliveryAddress string.
            a.DeliveryAddress = a.DeliveryAddress + AyaBizUtils.SS("\r\n", pa.Line2, "");
            a.DeliveryAddress = a.DeliveryAddress + AyaBizUtils.SS("\r\n", pa.Line3, "");
            a.DeliveryAddress = a.DeliveryAddress + AyaBizUtils.SS("\r\n", pa.Line4, "");
            a.DeliveryAddress = a.DeliveryAddress + AyaBizUtils.SS("\r\n", pa.Line5, "");
            a.City = pa.City;
            // QuickBooks keeps the state or province in CountrySubDivisionCode.
            a.StateProv = pa.CountrySubDivisionCode;
            a.Country = pa.Country;
            a.Postal = pa.PostalCode;

            if (a.DeliveryAddress == null)
                a.DeliveryAddress = string.Empty;
            if (a.City == null)
                a.City = string.Empty;
            if (a.StateProv == null)
                a.StateProv = string.Empty;
            if (a.Country == null)
                a.Country = string.Empty;
            if (a.Postal == null)
                a.Postal = string.Empty;
            return a;
        }

        #region Vendors


        /// <summary>
        /// Because reloads clear this table rather than replace it, a reference taken from this
        /// property stays current after later loads.
        /// </summary>
        public static DataTable QBVendors { get { return vendorTable; } }

        static void LoadVendorDataTable()
        {

            // Builds the same columns as the customer table without TaxExempt and TaxProfile, and
            // uses the same paging, logging and rethrow.
            RefreshTokens();
            if (vendorTable == null)
            {
                vendorTable = new DataTable("VendorDataTable");
                DataColumn dc = vendorTable.Columns.Add("ID", typeof(String));
                DataColumn dc1 = vendorTable.Columns.Add("Name", typeof(String));
                DataColumn dcBillAddr = vendorTable.Columns.Add("BillingAddress", typeof(Address));
                vendorTable.Columns.Add("ShippingAddress", typeof(Address));
                vendorTable.Columns.Add("Phone1", typeof(String));
                DataColumn dcPhone2 = vendorTable.Columns.Add("Phone2", typeof(String));
                vendorTable.Columns.Add("Fax", typeof(String));
                DataColumn dcEmail = vendorTable.Columns.Add("Email", typeof(String));
                vendorTable.Columns.Add("Contact", typeof(String));
                vendorTable.Columns.Add("Date1", typeof(DateTime));
                DataColumn dcDate2 = vendorTable.Columns.Add("Date2", typeof(DateTime));
                vendorTable.Columns.Add("AccountNumber", typeof(String));
                vendorTable.PrimaryKey = new DataColumn[] { vendorTable.Columns[0] };
                vendorTable.DefaultView.Sort = "Name";
            }
            else
                vendorTable.Clear();

            try
            {
                bool done = false;
                int pos = 0;

                var service = new QueryService<Intuit.Ipp.Data.Vendor>(serviceContext);

                while (!done)
                {
                    IList<Intuit.Ipp.Data.Vendor> vendorResults = service.ExecuteIdsQuery("SELECT * FROM Vendor ORDERBY DisplayName STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    int recordCount = vendorResults.Count;

                    //exit loop if done
                    if (recordCount < 999)
                        done = true;
                    else
                        pos += 1000;


                    Intuit.Ipp.Data.Vendor vend;
                    foreach (Intuit.Ipp.Data.Vendor v in vendorResults)
                    {
                        vend = v as Intuit.Ipp.Data.Vendor;

                // There is no Contains guard here, so a vendor Id that has already been added
                // makes Rows.Add throw a ConstraintException, which the catch below logs and
                // rethrows. Phone values land in columns by the same positional order as for
                // customers.
                vendorTable.Rows.Add(
                  vend.Id,
                  vend.DisplayName,
                  CreateAddressFromIntuitPA(vend.BillAddr),
                  CreateAddressFromIntuitPA(vend.ShipAddr),
                  GetPhoneNumber(vend.PrimaryPhone),
                  GetPhoneNumber(vend.Fax),
                  GetPhoneNumber(vend.AlternatePhone),
                  GetEmailAddress(vend.PrimaryEmailAddr),
                  vend.ContactName,
                  vend.MetaData.CreateTime,
                  vend.MetaData.LastUpdatedTime,
                  vend.AcctNum
                  );
                    }
                }
            }
            catch (Exception ex)
            {
                //log QB exceptions to integration log file
                IntegrationLog.Log(Util.QBID, "Util::GetVendorDataTable() exception = " + CrackException(ex));
                throw;
            }
        }
        #endregion
        #region Accounts
        /// <summary>
        /// Exposes the cached account table, which keeps one instance across reloads like the other
        /// caches.
        /// </summary>
        public static DataTable QBAccounts { get { return accountTable; } }
        /// <summary>
        /// Account, term and tax-code loaders share the customer loader's paging rule, with no
        /// ORDERBY in their queries. The displayed order comes only from DefaultView sorting on
        /// Name.
        /// </summary>
        static void LoadAccountsDataTable()
        {

            RefreshTokens();
            if (accountTable == null)
            {
                accountTable = new DataTable("AccountsDataTable");
                // This key column is named QuickBooksID, unlike the ID key in the customer, vendor
                // and terms tables, so lookups by column name must use the right spelling.
                DataColumn dc1 = accountTable.Columns.Add("QuickBooksID", typeof(String));
                DataColumn dc2 = accountTable.Columns.Add("Name", typeof(String));
                DataColumn dc3 = accountTable.Columns.Add("AccountType", typeof(String));
                accountTable.PrimaryKey = new DataColumn[] { accountTable.Columns[0] };
                accountTable.DefaultView.Sort = "Name";
            }
            else
                accountTable.Clear();
            try
            {
                bool done = false;
                int pos = 0;

                var service = new QueryService<Account>(serviceContext);

                while (!done)
                {
                    IList<Account> results = service.ExecuteIdsQuery("SELECT * FROM Account STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    int recordCount = results.Count;

                    //exit loop if done
                    if (recordCount < 999)
                        done = true;
                    else
                        pos += 1000;


                    foreach (Account a in results)
                    {
                        // The display name is prefixed with the account type and a colon: type
                        // Bank with name Checking is stored as "Bank:Checking", while the
                        // AccountType column keeps the type on its own.
                        accountTable.Rows.Add(
                                      a.Id,
                                      a.AccountType + ":" + a.Name,
                                      a.AccountType);
                    }
                }
            }
            catch (Exception ex)
            {
                //log QB exceptions to integration log file
                IntegrationLog.Log(Util.QBID, "Util::GetAccountsDataTable() exception = " + CrackException(ex));
                throw;
            }
        }
        #endregion

        #region Terms
        /// <summary>
        /// Exposes the cached payment terms table, keyed by the QuickBooks term Id.
        /// </summary>
        public static DataTable QBTerms { get { return termsTable; } }
        static void LoadTermsDataTable()
        {

            RefreshTokens();
            if (termsTable == null)
            {
                termsTable = new DataTable("TermsDataTable");
                DataColumn dc1 = termsTable.Columns.Add("ID", typeof(String));
                DataColumn dc2 = termsTable.Columns.Add("Name", typeof(String));
                termsTable.PrimaryKey = new DataColumn[] { termsTable.Columns[0] };
                termsTable.DefaultView.Sort = "Name";
            }
            else
                termsTable.Clear();
            try
            {
                bool done = false;
                int pos = 0;

                var service = new QueryService<Term>(serviceContext);

                while (!done)
                {
                    // Only Id and Name are kept for each term.
                    IList<Term> results = service.ExecuteIdsQuery("SELECT * FROM Term STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    int recordCount = results.Count;

                    //exit loop if done
                    if (recordCount < 999)
                        done = true;
                    else
                        pos += 1000;


                    foreach (Term t in results)
                    {
                        termsTable.Rows.Add(
                                      t.Id,
                                      t.Name);
                    }
                }
            }
            catch (Exception ex)
            {
                //log QB exceptions to integration log file
                IntegrationLog.Log(Util.QBID, "Util::GetTermsDataTable() exception = " + CrackException(ex));
                throw;
            }
        }
        #endregion

        #region TaxCode

        /// <summary>
        /// Exposes the cached tax codes, including the added no-tax row when QUSA is set.
        /// </summary>
        public static DataTable QBTaxCodes { get { return taxCodeTable; } }
        static void LoadTaxCodesDataTable()
        {

            RefreshTokens();
            if (taxCodeTable == null)
            {
                taxCodeTable = new DataTable("TaxCodesDataTable");
                DataColumn dc1 = taxCodeTable.Columns.Add("QuickBooksID", typeof(String));
                DataColumn dc2 = taxCodeTable.Columns.Add("Name", typeof(String));
                taxCodeTable.PrimaryKey = new DataColumn[] { taxCodeTable.Columns[0] };
                taxCodeTable.DefaultView.Sort = "Name";
            }
            else
                taxCodeTable.Clear();

            try
            {
                bool done = false;
                int pos = 0;

                var service = new QueryService<Intuit.Ipp.Data.TaxCode>(serviceContext);

                // When QUSA is set, a fixed row keyed by TAX_CODE_ID_NO_TAX is added before the
                // query. That is the same value the customer loader assigns as TaxProfile to
                // non-taxable customers, so their profile can be found in this table.
                if (QUSA)
                {
                    //Set fixed value for Non-Tax
                    taxCodeTable.Rows.Add(
                          TAX_CODE_ID_NO_TAX,
                          "[No Tax]" //can't translate this since it's not an garronex setting, it's a permanent quickbooks concept
                          );
                  
                }

                while (!done)
                {
                    IList<Intuit.Ipp.Data.TaxCode> results = service.ExecuteIdsQuery("SELECT * FROM TaxCode STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    int recordCount = results.Count;
                    
                    //exit loop if done
                    if (recordCount < 999)
                        done = true;
                    else
                        pos += 1000;


                    // Codes from QuickBooks are added after the fixed row, keyed by their own Id.
                    foreach (Intuit.Ipp.Data.TaxCode t in results)
                    {
                        taxCodeTable.Rows.Add(
                                      t.Id,
                                      t.Name);
                    }
                }
            }
            catch (Exception ex)
            {
                //log QB exceptions to integration log file
                IntegrationLog.Log(Util.QBID, "Util::GetTaxCodesDataTable() exception = " + CrackException(ex));
                throw;
            }
        }
        #endregion



        /// <summary>
        /// Exposes the Preferences object that LoadPreferences stores, read by the customer loader
        /// when it picks a default tax code.
        /// </summary>
        public static Preferences QBPreferences { get { return preferences; } }

        /// <summary>
        /// This reads through preferences, so it throws a NullReferenceException until LoadPreferences has
        /// run.
        /// </summary>
        public static bool QBSupportsInventory { get { return preferences.ProductAndServicesPrefs.QuantityOnHand; } }

        /// <summary>
        /// A company has a single Preferences entity, so the query is not paged and its first
        /// result is stored in the static preferences field.
        /// </summary>
        static void LoadPreferences()
        {
            RefreshTokens();
            try
            {
                var service = new QueryService<Preferences>(serviceContext);
                IList<Preferences> pr = service.ExecuteIdsQuery("SELECT * FROM Preferences").ToList();
                // An empty result makes the indexer throw, which the catch below logs and
                // rethrows, leaving preferences unchanged.
                preferences = pr[0];
            }
            catch (Exception ex)
            {
                IntegrationLog.Log(Util.QBID, "Util::LoadPreferences() exception = " + CrackException(ex));
                throw;
            }
        }
        #endregion

        #region Refresh GarroNex Client Record <-- QuickBooks Customer
        #region Mass update all linked client records

        /// <summary>
        /// Loads the customer cache and then updates each listed client in turn. The single-client
        /// overload calls LoadCustomerDataTable again for every id, so the customer table is
        /// re-queried once per client as well.
        /// </summary>
        public static void RefreshGarroNexClientFromQB(List<Guid> objectIDList)
        {

            LoadCustomerDataTable();

            foreach (Guid g in objectIDList)
            {
                Guid clientID = g;
                // The empty catch below swallows any failure for one client, so the remaining ids
                // are still processed and nothing is logged. A client is saved only when IsSavable
                // reports it valid and changed.
                try
                {
                    Client cli = Client.GetItemNoMRU(clientID);
                    RefreshGarroNexClientFromQB(cli);
                    if (cli.IsSavable)
                        cli.Save();
                }
                catch { }
            }
        }
        #endregion
        #region Update client from quickbooks optionally save

        /// <summary>
        /// Copies the mapped QuickBooks customer's data and name onto the client in memory without
        /// saving it. The caller decides whether to save.
        /// </summary>
        public static void RefreshGarroNexClientFromQB(Client c)
        {
            LoadCustomerDataTable();

            // The integration map is indexed by the GarroNex client ID. A null result means the
            // client was never linked and nothing changes.
            IntegrationMap i = QBOIntegration.Maps[c.ID]; //gets one object from integration mapping collection using index operator
            if (i == null)
                return;//no QB reference to refresh from so exit
            // ForeignID holds the QuickBooks customer Id that keys customerTable. No row means
            // that customer was not returned by the reload, and the client is left untouched.
            DataRow dr = customerTable.Rows.Find(i.ForeignID);
            if (dr == null)
                return; //no info to refresh with so exit;		
            CopyQBCustomerInfoToGarroNexClient(dr, c);

            //If name is longer than allowed make it fit
            string sName = dr["Name"].ToString();
            // The name is cut to 255 characters, and it is assigned after the copy step, which
            // does not set Name itself.
            if (sName.Length > 255)
                sName = sName.Substring(0, 255);
            c.Name = sName;
        }

        #endregion
        #endregion

        #region Import routines
        /// <summary>
        /// This expects the customer cache to be loaded already, because it reads customerTable without
        /// loading it. Problems are added to alErrors and never thrown.
        /// </summary>
        public static void ImportQBCustomer(string QuickBooksID, ArrayList alErrors)
        {
            //to find matching customers, first get the QB customer
            DataRow drQBCustomerToImport = customerTable.Rows.Find(QuickBooksID);
            // A missing row is reported under a "QBcust:" prefix rather than thrown.
            if (drQBCustomerToImport == null)
            {
                alErrors.Add("QBcust:" + QuickBooksID); //should never happen but just in case
                return;
            }
            string sName = drQBCustomerToImport["Name"].ToString();
            // A name over 255 characters is reported and then truncated to 255 for the new client
            // and its map entry.
            if (sName.Length > 255)
            {
                alErrors.Add("CUSTOMER: \"" + drQBCustomerToImport["Name"].ToString() + "\" NAME TOO LONG" + sName);
                sName = sName.Substring(0, 255);
            }
            try
            {
                // The duplicate check uses the full untruncated QuickBooks name, and a match skips
                // the import with an error entry instead of creating a second client.
                if (Client.Exists(Guid.Empty, drQBCustomerToImport["Name"].ToString()))
                {
                    alErrors.Add("(CUSTOMER) DUPLICATE NAME FOUND, SKIPPING RECORD: " + drQBCustomerToImport["Name"].ToString() + " (Deleted or Merge first)");
                    return;
                }

                // The new client gets its name before the copy step, and the copy only fills
                // fields whose QuickBooks value is non-empty.
                Client c = Client.NewItem();
                c.Name = sName;
                CopyQBCustomerInfoToGarroNexClient(drQBCustomerToImport, c);

                // Validation failures are reported with the broken-rules text, and nothing is
                // saved or mapped.
                if (!c.IsSavable)
                {
                    alErrors.Add("CUSTOMER: \"" + c.Name + "\" FAILED: " + c.GetBrokenRulesString());
                    return;
                }

                //Save the item
                c = (Client)c.Save();

                //Create mapping
                IntegrationMap i = QBOIntegration.Maps.Add(QBOIntegration); //add a new object to integration's integration map collection & return that new item
                // The map links the saved client's ID, which is taken from the object returned by
                // Save, to the QuickBooks Id, so later refreshes can find the customer row through
                // ForeignID.
                i.Name = sName;
                i.RootObjectID = c.ID;
                i.RootObjectType = RootObjectTypes.Client;
                i.LastSync = DateTime.Now;
                i.ForeignID = QuickBooksID;

                // Save returns the saved integration, so the static QBOIntegration is reassigned
                // to keep later map additions on the current object.
                QBOIntegration = (Integration)QBOIntegration.Save();
            }
            catch (Exception ex)
            {
                //Log and exit 
                alErrors.Add("CUSTOMER: \"" + sName + "\" FAILED: " + CrackException(ex));
                // Any exception from the existence check, the client save or the integration save
                // becomes an error entry. If the client saved but the integration did not, the
                // client stays without a map.
                return;
            }
        }

        #endregion
        #region Copy customer info
        /// <summary>
        /// Overwrites client fields only where the cached QuickBooks value is non-empty, so blank
        /// QuickBooks data never erases existing GarroNex data. Name, dates and the tax columns are
        /// not copied here.
        /// </summary>
        public static void CopyQBCustomerInfoToGarroNexClient(DataRow dr, Client c)
        {
            // The billing address goes to MailToAddress. Its fields are never null because
            // CreateAddressFromIntuitPA filled every one.
            Address adr = (Address)dr["BillingAddress"];

            //Don't overwrite the current client info with blank data
            //verify the data is not empty before setting any info
            if (!string.IsNullOrEmpty(adr.DeliveryAddress))
                c.MailToAddress.DeliveryAddress = adr.DeliveryAddress;
            if (!string.IsNullOrEmpty(adr.City))
                c.MailToAddress.City = adr.City;
            if (!string.IsNullOrEmpty(adr.StateProv))
                c.MailToAddress.StateProv = adr.StateProv;
            if (!string.IsNullOrEmpty(adr.Country))
                c.MailToAddress.Country = adr.Country;
            if (!string.IsNullOrEmpty(adr.Postal))
                c.MailToAddress.Postal = adr.Postal;

            // The shipping address goes to GoToAddress under the same non-empty rule.
            adr = (Address)dr["ShippingAddress"];

            if (!string.IsNullOrEmpty(adr.DeliveryAddress))
                c.GoToAddress.DeliveryAddress = adr.DeliveryAddress;
            if (!string.IsNullOrEmpty(adr.City))
                c.GoToAddress.City = adr.City;
            if (!string.IsNullOrEmpty(adr.StateProv))
                c.GoToAddress.StateProv = adr.StateProv;
            if (!string.IsNullOrEmpty(adr.Country))
                c.GoToAddress.Country = adr.Country;
            if (!string.IsNullOrEmpty(adr.Postal))
                c.GoToAddress.Postal = adr.Postal;

            // PopulateBothAddresses runs after both addresses are set and before the contact and
            // phone fields.
            c.PopulateBothAddresses();


            // DBNull cells turn into empty strings through ToString, so null QuickBooks values are
            // skipped as well.
            if (!string.IsNullOrEmpty(dr["Contact"].ToString()))
                c.Contact = dr["Contact"].ToString();
            if (!string.IsNullOrEmpty(dr["Phone1"].ToString()))
                c.Phone1 = dr["Phone1"].ToString();
            if (!string.IsNullOrEmpty(dr["Phone2"].ToString()))
                c.Phone2 = dr["Phone2"].ToString();
            // The table's Fax column, which the customer loader fills from AlternatePhone, is
            // copied to Phone3, and the Phone2 column, filled from the QuickBooks fax, goes to
            // Phone2.
            if (!string.IsNullOrEmpty(dr["Fax"].ToString()))
                c.Phone3 = dr["Fax"].ToString();
            if (!string.IsNullOrEmpty(dr["Email"].ToString()))
                c.Email = dr["Email"].ToString();

            // The account number is copied under the same non-empty rule. TaxExempt and TaxProfile
            // stay in the cache only.
            if (!string.IsNullOrEmpty(dr["AccountNumber"].ToString()))
                c.AccountNumber = dr["AccountNumber"].ToString();

        }


        #endregion
    }
}
