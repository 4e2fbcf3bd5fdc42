/*
 * Creates QuickBooks customers, vendors and inventory items from GarroNex client, vendor and part
 * records, and updates existing inventory items from their parts. Each single-record method
 * follows the same path: it builds one QBFC request, opens a connection and session, sends the
 * request, checks the status and closes the session again. After a successful add it puts a row
 * holding the returned ListID into the shared customerTable, vendorTable or itemTable cache, adds
 * an integration map entry to QBI and saves QBI. The update method instead refreshes the cached
 * row and the map's LastSync. Failures from single adds go into the caller's alErrors list; the
 * list-based part import shows them together in one dialog, and part updates show each failure in
 * its own dialog.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Interop.QBFC7;
 
 
using System.Windows.Forms;
using CSLA;
using GARRATO.GarroNex.BLL;
using System.Data;
using System.Collections;
using Resources;
 
namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Public variables and routines used by the QBO module.
	/// </summary>
	public partial class Util
	{
		/////////////////////////////////////////////////////////////////////////
		// Client functions
		/////////////////////////////////////////////////////////////////////////
 
		/// <summary>
		/// Import an GarroNex client to QuickBooks customers
		/// </summary>
		/// <param name="ClientID">ID of client to import</param>
		public static void ImportAyaClient(Guid ClientID, ArrayList alErrors)
		{
			if (!Client.Exists(ClientID, ""))
			{
				// An unknown ID is reported through alErrors and the method returns before any
				// QuickBooks work, so the caller's loop can continue with the next ID.
				alErrors.Add(StringTable.GetString(42015) + ClientID.ToString() + StringTable.GetString(42149));
				return;
			}
 
			Client ayaClient = Client.GetItem(ClientID);
 
			string sClientName = ayaClient.Name;
 
			// Names over 41 characters are cut and the change is reported, but the import still
			// goes ahead; a 45-character name becomes its first 41 characters.
			if (sClientName.Length > 41)
			{
				sClientName = sClientName.Substring(0, 41);
 
				alErrors.Add(StringTable.GetString(42152) + ayaClient.Name + StringTable.GetString(42326) + sClientName);
			}
 
			// Each call creates its own session manager, so no connection or session is shared
			// between calls.
			QBSessionManager QBSessionManager = new QBSessionManagerClass();
 
			bool bOpenedSession = false;
			bool bConnected = false;
 
			try
			{
				// The request set comes from getLatestMsgSetRequest for this manager, and roeStop
				// stops processing at the first failed request.
				IMsgSetRequest RequestSet = getLatestMsgSetRequest(QBSessionManager);
 
 
				RequestSet.Attributes.OnError = ENRqOnError.roeStop;
 
				ICustomerAdd AddCustomer = RequestSet.AppendCustomerAddRq();
 
				// The cache row is filled in now but added to customerTable only after QuickBooks
				// returns a ListID, so a failed add leaves no row behind.
				DataRow dr = customerTable.NewRow();
 
				dr[StringTable.GetString(8340)] = sClientName;
				dr[StringTable.GetString(38826)] = new Util.Address();
				dr[StringTable.GetString(38849)] = new Util.Address();
				dr[StringTable.GetString(38876)] = "";
				dr[StringTable.GetString(38887)] = "";
				dr[StringTable.GetString(38894)] = "";
				dr[StringTable.GetString(38911)] = "";
				dr[StringTable.GetString(38922)] = "";
				dr[StringTable.GetString(38937)] = DateTime.MinValue;
				dr[StringTable.GetString(38195)] = DateTime.MinValue;
				dr[StringTable.GetString(38952)] = "";
 
				AddCustomer.Name.SetValue(sClientName);
				// Each value passes through Truncate with a limit for its field: 41 for contact,
				// 21 for the phone numbers and 99 for email.
				AddCustomer.Contact.SetValue(Truncate(41, ayaClient.Contact));
				if (ayaClient.Phone1 != null)
					AddCustomer.Phone.SetValue(Truncate(21, ayaClient.Phone1));
				else
					AddCustomer.Phone.SetValue("");
				AddCustomer.Fax.SetValue(Truncate(21, ayaClient.Phone2));
				AddCustomer.AltPhone.SetValue(Truncate(21, ayaClient.Phone3));
				AddCustomer.Email.SetValue(Truncate(99, ayaClient.Email));
 
				// Do bill to row
				// Need to account for addresses where there is no street.  This would
				// cause an invalid QB IIF file because AddCustomer.BillAddress.Addr1 needs to be filled
				// with data.  Below is the fix that catches that and labels that address with the name of the client.
 
				// The name of the redundant existing address we already handled
				bool bRedundantAddress = false;
 
				// Addr1 always holds the client name, so the delivery address lines start at
				// Addr2; at most three lines are used, and the third only when QVersion is above
				// 1.1.
				AddCustomer.BillAddress.Addr1.SetValue(Truncate(41, ayaClient.Name));
				if (ayaClient.MailToAddress.DeliveryAddress != "")
				{
					bRedundantAddress = true;
 
					// After the StringTable substitution the text is split on '\n'; for example,
					// "12 Main St\nSuite 4\nBldg B" fills Addr2 and Addr3, and fills Addr4 only on
					// versions above 1.1.
					string sAddress = ayaClient.MailToAddress.DeliveryAddress.Replace(StringTable.GetString(10537), StringTable.GetString(41887));
					string[] Lines = sAddress.Split('\n');
 
 
					if (Lines.GetLength(0) > 0)
						AddCustomer.BillAddress.Addr2.SetValue(Truncate(41, Lines[0].TrimEnd()));
					if (Lines.GetLength(0) > 1)
						AddCustomer.BillAddress.Addr3.SetValue(Truncate(41, Lines[1].TrimEnd()));
					if (QVersion > 1.1)
						if (Lines.GetLength(0) > 2)
							AddCustomer.BillAddress.Addr4.SetValue(Truncate(41, Lines[2].TrimEnd()));
				}
 
				AddCustomer.BillAddress.City.SetValue(Truncate(31, ayaClient.MailToAddress.City));
				AddCustomer.BillAddress.Country.SetValue(Truncate(31, ayaClient.MailToAddress.Country));
				AddCustomer.BillAddress.PostalCode.SetValue(Truncate(13, ayaClient.MailToAddress.Postal));
				AddCustomer.BillAddress.State.SetValue(Truncate(21, ayaClient.MailToAddress.StateProv));
 
				// Do ship to row
				bool bRedundantShippingAddress = false;
				// The ship address is built the same way as the bill address, with the client name
				// in Addr1 and the delivery lines from Addr2 on.
				AddCustomer.ShipAddress.Addr1.SetValue(Truncate(41, ayaClient.Name));
				if (ayaClient.GoToAddress.DeliveryAddress != "")
				{
					bRedundantShippingAddress = true;
 
					string sAddress = ayaClient.GoToAddress.DeliveryAddress.Replace(StringTable.GetString(10537), StringTable.GetString(41887));
					string[] Lines = sAddress.Split('\n');
 
					if (Lines.GetLength(0) > 0)
						AddCustomer.ShipAddress.Addr2.SetValue(Truncate(41, Lines[0].TrimEnd()));
					if (Lines.GetLength(0) > 1)
						AddCustomer.ShipAddress.Addr3.SetValue(Truncate(41, Lines[1].TrimEnd()));
					if (QVersion > 1.1)
						if (Lines.GetLength(0) > 2)
							AddCustomer.ShipAddress.Addr4.SetValue(Truncate(41, Lines[2].TrimEnd()));
				}
 
				AddCustomer.ShipAddress.City.SetValue(Truncate(31, ayaClient.GoToAddress.City));
				AddCustomer.ShipAddress.Country.SetValue(Truncate(31, ayaClient.GoToAddress.Country));
				AddCustomer.ShipAddress.PostalCode.SetValue(Truncate(13, ayaClient.GoToAddress.Postal));
				AddCustomer.ShipAddress.State.SetValue(Truncate(21, ayaClient.GoToAddress.StateProv));
 
				// Catch the stupid posibility that a client record was made up
				// with a shipping address, but no billing.  Thus, the billing address name is
				// the same as the client name.  QB chokes on this stupid case, thus this override.
				if (bRedundantShippingAddress && !bRedundantAddress)
					Util.CopyAddress(AddCustomer.ShipAddress, AddCustomer.BillAddress);
				else if (bRedundantAddress && !bRedundantShippingAddress)
					Util.CopyAddress(AddCustomer.BillAddress, AddCustomer.ShipAddress);
 
 
				AddCustomer.AccountNumber.SetValue(Truncate(99, ayaClient.AccountNumber));
 
				// Every new customer gets the default terms ListID held in QDat.
				AddCustomer.TermsRef.ListID.SetValue(QDat.TermsDefault);
 
				// bOpenedSession becomes true only after BeginSession succeeds and bConnected after
				// OpenConnection2, so the catch block ends only an open session and closes only an
				// open connection.
				QBSessionManager.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
				bConnected = true;
				QBSessionManager.BeginSession("", ENOpenMode.omDontCare);
				bOpenedSession = true;
 
				IMsgSetResponse responseSet = QBSessionManager.DoRequests(RequestSet);
				// The set holds a single request, so the response at index 0 is the one for this
				// add.
				IResponse response = responseSet.ResponseList.GetAt(0);
 
				// A non-zero status is turned into an exception so that it takes the same path as
				// a COM failure: the catch block closes the session and connection and records the
				// message.
				if (response.StatusCode != 0)
					throw new ApplicationException(response.StatusMessage + StringTable.GetString(38281) + response.StatusCode);
 
				ICustomerRet customerRet = response.Detail as ICustomerRet;
				// The ListID that QuickBooks assigns is the key that ties the cache row and the
				// integration map to this customer.
				string ListID = customerRet.ListID.GetValue();
 
				RequestSet.ClearRequests();
 
				QBSessionManager.EndSession();
				bOpenedSession = false;
				QBSessionManager.CloseConnection();
				bConnected = false;
 
				// The cache row is stored only after the session has been closed cleanly.
				dr[StringTable.GetString(8335)] = ListID;
				customerTable.Rows.Add(dr);
 
				// Add integration map
				IntegrationMap myInt = QBI.Maps.Add(QBI);
				myInt.Name = sClientName;
				myInt.RootObjectID = ayaClient.ID;
				myInt.RootObjectType = RootObjectTypes.Client;
				myInt.LastSync = DateTime.Now;
				myInt.ForeignID = ListID;
 
				// Save returns the saved object, so QBI is replaced with it and later calls work
				// on the saved copy.
				QBI = (Integration)QBI.Save();
			}
			catch (Exception e)
			{
				if (bOpenedSession == true)
				{
					QBSessionManager.EndSession();
				}
				if (bConnected)
				{
					QBSessionManager.CloseConnection();
				}
 
				// Only one level of inner exception is unwrapped, so the message recorded is the
				// first inner one when present.
				if (e.InnerException != null)
					e = e.InnerException;
 
				// The error is recorded instead of thrown, so a batch of imports goes on after a
				// failed client.
				alErrors.Add(StringTable.GetString(42373) + sClientName + StringTable.GetString(40222) + e.Message);
			}
		}
 
		/// <summary>
		/// Copy an address over to another address record
		/// </summary>
		/// <param name="A">Source Address</param>
		/// <param name="B">Destination Address</param>
		private static void CopyAddress(IAddress A, IAddress B)
		{
			// Only fields that are set in A are copied; a field that is unset in A keeps whatever
			// value B already has.
			if (A.Addr1.IsSet())
				B.Addr1.SetValue(A.Addr1.GetValue());
 
			if (A.Addr2.IsSet()) B.Addr2.SetValue(A.Addr2.GetValue());
 
			if (A.Addr3.IsSet()) B.Addr3.SetValue(A.Addr3.GetValue());
 
			// Addr4 is copied only when QVersion is above 1.1, which matches how Addr4 is filled
			// in the import methods.
			if (QVersion > 1.1)
				if (A.Addr4.IsSet()) B.Addr4.SetValue(A.Addr4.GetValue());
 
			if (A.City.IsSet()) B.City.SetValue(A.City.GetValue());
 
			if (A.Country.IsSet()) B.Country.SetValue(A.Country.GetValue());
 
			if (A.PostalCode.IsSet()) B.PostalCode.SetValue(A.PostalCode.GetValue());
 
			if (A.State.IsSet()) B.State.SetValue(A.State.GetValue());
		}
 
		/////////////////////////////////////////////////////////////////////////
		// Part / inventory stuff
		/////////////////////////////////////////////////////////////////////////
 
		/// <summary>
		/// Import an GarroNex vendor to QuickBooks vendors
		/// </summary>
		public static void ImportAyaVendor(Guid VendorID, ArrayList alErrors)
		{
			// As with clients, an unknown vendor ID is reported and the method returns before any
			// QuickBooks work.
			if (!Vendor.Exists(VendorID, ""))
			{
				alErrors.Add(StringTable.GetString(42474) + VendorID.ToString() + StringTable.GetString(42149));
				return;
			}
 
			Vendor ayaVendor = Vendor.GetItem(VendorID);
 
			string sVendorName = ayaVendor.Name;
 
			// Vendor names are held to the same 41-character limit as client names, and any cut is
			// reported.
			if (sVendorName.Length > 41)
			{
				sVendorName = sVendorName.Substring(0, 41);
 
				alErrors.Add(StringTable.GetString(42608) + ayaVendor.Name + StringTable.GetString(42326) + sVendorName);
			}
 
			QBSessionManager QBSessionManager = new QBSessionManagerClass();
 
			bool bOpenedSession = false;
			bool bConnected = false;
 
			try
			{
				IMsgSetRequest RequestSet = getLatestMsgSetRequest(QBSessionManager);
 
 
				RequestSet.Attributes.OnError = ENRqOnError.roeStop;
 
				IVendorAdd AddVendor = RequestSet.AppendVendorAddRq();
 
				// The vendor cache row is filled with the same columns and defaults as the
				// customer row, and is added only after the add succeeds.
				DataRow dr = vendorTable.NewRow();
 
				dr[StringTable.GetString(8340)] = sVendorName;
				dr[StringTable.GetString(38826)] = new Util.Address();
				dr[StringTable.GetString(38849)] = new Util.Address();
				dr[StringTable.GetString(38876)] = "";
				dr[StringTable.GetString(38887)] = "";
				dr[StringTable.GetString(38894)] = "";
				dr[StringTable.GetString(38911)] = "";
				dr[StringTable.GetString(38922)] = "";
				dr[StringTable.GetString(38937)] = DateTime.MinValue;
				dr[StringTable.GetString(38195)] = DateTime.MinValue;
				dr[StringTable.GetString(38952)] = "";
 
				AddVendor.Name.SetValue(sVendorName);
				AddVendor.Contact.SetValue(Truncate(41, ayaVendor.Contact));
				if (ayaVendor.Phone1 != null)
					AddVendor.Phone.SetValue(Truncate(21, ayaVendor.Phone1));
				else
					AddVendor.Phone.SetValue("");
				AddVendor.Fax.SetValue(Truncate(21, ayaVendor.Phone2));
				AddVendor.AltPhone.SetValue(Truncate(21, ayaVendor.Phone3));
				AddVendor.Email.SetValue(Truncate(99, ayaVendor.Email));
 
				// Do addressing
				if (ayaVendor.MailToAddress.DeliveryAddress != "")
				{
					string sAddress = ayaVendor.MailToAddress.DeliveryAddress.Replace(StringTable.GetString(10537), StringTable.GetString(41887));
					string[] Lines = sAddress.Split('\n');
 
 
					if (Lines.GetLength(0) > 0)
						AddVendor.VendorAddress.Addr1.SetValue(Truncate(41, Lines[0].TrimEnd()));
 
					if (Lines.GetLength(0) > 1)
						AddVendor.VendorAddress.Addr2.SetValue(Truncate(41, Lines[1].TrimEnd()));
 
					if (Lines.GetLength(0) > 2)
						AddVendor.VendorAddress.Addr3.SetValue(Truncate(41, Lines[2].TrimEnd()));
 
					if (QVersion > 1.1)
						if (Lines.GetLength(0) > 3)
							AddVendor.VendorAddress.Addr4.SetValue(Truncate(41, Lines[3].TrimEnd()));
				}
 
				// City, country, postal code and state are always sent, even when there is no
				// delivery address.
				AddVendor.VendorAddress.City.SetValue(Truncate(31, ayaVendor.MailToAddress.City));
				AddVendor.VendorAddress.Country.SetValue(Truncate(31, ayaVendor.MailToAddress.Country));
				AddVendor.VendorAddress.PostalCode.SetValue(Truncate(13, ayaVendor.MailToAddress.Postal));
				AddVendor.VendorAddress.State.SetValue(Truncate(21, ayaVendor.MailToAddress.StateProv));
 
 
				AddVendor.AccountNumber.SetValue(Truncate(99, ayaVendor.AccountNumber));
 
				// The connection and session are opened only once the request is complete, and the
				// two flags track which of them the catch block must undo.
				QBSessionManager.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
				bConnected = true;
				QBSessionManager.BeginSession("", ENOpenMode.omDontCare);
				bOpenedSession = true;
 
				IMsgSetResponse responseSet = QBSessionManager.DoRequests(RequestSet);
				IResponse response = responseSet.ResponseList.GetAt(0);
 
				if (response.StatusCode != 0)
					throw new ApplicationException(response.StatusMessage + StringTable.GetString(38281) + response.StatusCode);
 
				// The returned ListID becomes the vendor's foreign ID in the cache row and in the
				// integration map.
				IVendorRet VendorRet = response.Detail as IVendorRet;
				string ListID = VendorRet.ListID.GetValue();
 
				RequestSet.ClearRequests();
 
				QBSessionManager.EndSession();
				bOpenedSession = false;
				QBSessionManager.CloseConnection();
				bConnected = false;
 
				dr[StringTable.GetString(8335)] = ListID;
				vendorTable.Rows.Add(dr);
 
				// Add integration map
				IntegrationMap myInt = QBI.Maps.Add(QBI);
				myInt.Name = sVendorName;
				myInt.RootObjectID = ayaVendor.ID;
				myInt.RootObjectType = RootObjectTypes.Vendor;
				myInt.LastSync = DateTime.Now;
				myInt.ForeignID = ListID;
 
				// QBI is replaced with the object that Save returns, the same as after a client
				// import.
				QBI = (Integration)QBI.Save();
			}
			catch (Exception e)
			{
				if (bOpenedSession == true)
				{
					QBSessionManager.EndSession();
				}
				if (bConnected)
				{
					QBSessionManager.CloseConnection();
				}
 
				if (e.InnerException != null)
					e = e.InnerException;
 
				// Vendor failures are added to alErrors, so the caller decides how to show them.
				alErrors.Add(StringTable.GetString(42782) + sVendorName + StringTable.GetString(40222) + e.Message);
			}
		}
 
		/// <summary>
		/// Refresh or re-import the parts required
		/// </summary>
		public static void RefreshQBPartFromGarroNex(List<Guid> objectIDList)
		{
			// An exception for one ID is swallowed so that the rest of the list is still
			// refreshed; the single-part overload already shows its own errors in a dialog.
			foreach (Guid id in objectIDList)
			{
				try
				{
					Part pt = Part.GetItem(id);
					RefreshQBPartFromGarroNex(pt);
				}
				catch { }
			}
		}
 
		/// <summary>
		/// Refresh a QB part from its GarroNex part
		/// </summary>
		/// <param name="ayaPart">Part to refresh</param>
		public static void RefreshQBPartFromGarroNex(Part ayaPart)
		{
			// A part with no integration map, or whose ListID is not in itemTable, is skipped with
			// no message.
			IntegrationMap inm = QBI.Maps[ayaPart.ID];
 
			if (inm == null)
				return;
 
			// Find the item
			DataRow dr = itemTable.Rows.Find(inm.ForeignID);
 
			if (dr == null)
				return;
 
			// The part number is cut to 31 characters and the description to 4095, without any
			// report, unlike the import method.
			string n = ayaPart.PartNumber;
 
			if (n.Length > 31)
				n = n.Substring(0, 31);
 
			// The description is the part's display name in the default part display format from
			// the global settings.
			string d = GARRATO.GarroNex.BLL.PartPickList.GetOnePart(ayaPart.ID)[0].DisplayName(AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
 
			if (d.Length > 4095)
				d = d.Substring(0, 4095);
 
			QBSessionManager QBSessionManager = new QBSessionManagerClass();
 
			bool bOpenedSession = false;
			bool bConnected = false;
 
			try
			{
				IMsgSetRequest RequestSet = getLatestMsgSetRequest(QBSessionManager);
 
				RequestSet.Attributes.OnError = ENRqOnError.roeStop;
 
				IItemInventoryMod DataAdd = RequestSet.AppendItemInventoryModRq();
 
				// The item's current edit sequence is read before the modify request is built,
				// because QuickBooks needs it to accept the change to that ListID.
				string eo = GetInventoryItemEditSequence(inm.ForeignID);
 
				// The cached row is updated before the request is sent, and its timestamp column
				// is set to now instead of the minimum date used for new rows.
				dr[StringTable.GetString(8340)] = n;
				dr[StringTable.GetString(13737)] = qbitemtype.Inventory;
				dr[StringTable.GetString(17172)] = ayaPart.Retail;
				dr[StringTable.GetString(17183)] = ayaPart.Cost;
				dr[StringTable.GetString(38212)] = d;
				dr[StringTable.GetString(38195)] = DateTime.Now;
				dr[StringTable.GetString(38163)] = ayaPart.WholesalerID.ToString();
 
				// ListID and EditSequence pick the item to change; only the name, descriptions,
				// price and cost are sent.
				DataAdd.ListID.SetValue(inm.ForeignID);
				DataAdd.EditSequence.SetValue(eo);
 
				DataAdd.Name.SetValue(n);
				DataAdd.SalesDesc.SetValue(d);
				DataAdd.PurchaseDesc.SetValue(d);
				// Retail and cost are converted to double because the QBFC price fields take that
				// type.
				DataAdd.SalesPrice.SetValue((double)ayaPart.Retail);
				DataAdd.PurchaseCost.SetValue((double)ayaPart.Cost);
 
				QBSessionManager.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
				bConnected = true;
				QBSessionManager.BeginSession("", ENOpenMode.omDontCare);
				bOpenedSession = true;
 
				IMsgSetResponse responseSet = QBSessionManager.DoRequests(RequestSet);
				IResponse response = responseSet.ResponseList.GetAt(0);
 
				if (response.StatusCode != 0)
					throw new ApplicationException(response.StatusMessage + StringTable.GetString(38281) + response.StatusCode);
 
				RequestSet.ClearRequests();
 
				QBSessionManager.EndSession();
				bOpenedSession = false;
				QBSessionManager.CloseConnection();
				bConnected = false;
 
				// Update integration map
				inm.LastSync = DateTime.Now;
				QBI = (Integration)QBI.Save();
			}
			catch (Exception e)
			{
				if (bOpenedSession == true)
				{
					QBSessionManager.EndSession();
				}
				if (bConnected)
				{
					QBSessionManager.CloseConnection();
				}
 
				if (e.InnerException != null)
					e = e.InnerException;
 
				// Failures are shown at once in a copyable dialog, one per failed part, rather
				// than being collected.
				CopyableMessageBox m = new CopyableMessageBox(StringTable.GetString(42883) + n + StringTable.GetString(40222) + e.Message);
				DialogResult dialogResult = m.ShowDialog();
			}
		}
 
		/// <summary>
		/// Import GarroNex parts that are passed in the unique ID array
		/// </summary>
		public static void ImportAyaPart(List<Guid> objectIDList)
		{
			// Errors from every part are gathered into one list so that a single dialog can report
			// the whole batch.
			ArrayList alErrors = new ArrayList();
 
			foreach (Guid id in objectIDList)
			{
				try
				{
					// Exceptions that escape a single import are ignored so that the loop moves on
					// to the next part.
					ImportAyaPart(id, alErrors);
				}
				catch { }
			}
 
 
			// The dialog appears only when at least one error was recorded; the messages are
			// joined with a StringTable separator after each one.
			if (alErrors.Count > 0)
			{
				StringBuilder WholeMessage = new StringBuilder();
				WholeMessage.Append(StringTable.GetString(43002));
				foreach (string s in alErrors)
				{
					WholeMessage.Append(s);
					WholeMessage.Append(StringTable.GetString(1428));
				}
 
				CopyableMessageBox mdlg = new CopyableMessageBox(WholeMessage.ToString());
				DialogResult dr = mdlg.ShowDialog();
				// The dialog is disposed as soon as it closes.
				mdlg.Dispose();
			}
		}
 
		/// <summary>
		/// Export an GarroNex part to QuickBooks inventory
		/// </summary>
		/// <param name="PartID">Part ID</param>
		public static void ImportAyaPart(Guid PartID, ArrayList alErrors)
		{
			if (!Part.Exists(PartID, ""))
			{
				alErrors.Add(StringTable.GetString(43136) + PartID.ToString() + StringTable.GetString(42149));
				return;
			}
 
			Part ayaPart = Part.GetItem(PartID);
 
			string n = ayaPart.PartNumber;
 
			// Part numbers over 31 characters are cut and the change is reported; the import still
			// goes ahead with the shortened number.
			if (n.Length > 31)
			{
				n = n.Substring(0, 31);
 
				alErrors.Add(StringTable.GetString(43261) + ayaPart.PartNumber + StringTable.GetString(42326) + n);
			}
 
			string d = GARRATO.GarroNex.BLL.PartPickList.GetOnePart(ayaPart.ID)[0].DisplayName(AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
 
			// Descriptions over 4095 characters are cut to 4095, and the shortened text is added
			// to the error list.
			if (d.Length > 4095)
			{
				d = d.Substring(0, 4095);
 
				alErrors.Add(StringTable.GetString(43435) + d);
			}
 
			QBSessionManager QBSessionManager = new QBSessionManagerClass();
 
			bool bOpenedSession = false;
			bool bConnected = false;
 
			try
			{
				IMsgSetRequest RequestSet = getLatestMsgSetRequest(QBSessionManager);
 
 
				RequestSet.Attributes.OnError = ENRqOnError.roeStop;
 
				IItemInventoryAdd DataAdd = RequestSet.AppendItemInventoryAddRq();
 
				DataRow dr = itemTable.NewRow();
				dr[StringTable.GetString(8340)] = n;
				dr[StringTable.GetString(13737)] = qbitemtype.Inventory;
				dr[StringTable.GetString(17172)] = ayaPart.Retail;
				dr[StringTable.GetString(17183)] = ayaPart.Cost;
				dr[StringTable.GetString(38212)] = d;
				dr[StringTable.GetString(38231)] = 0;
				dr[StringTable.GetString(38195)] = DateTime.MinValue;
				dr[StringTable.GetString(38163)] = ayaPart.WholesalerID.ToString();
 
				DataAdd.Name.SetValue(n);
				// The income, COGS and asset account ListIDs come from QDat, so every imported
				// inventory item uses the same three accounts.
				DataAdd.IncomeAccountRef.ListID.SetValue(QDat.QBInventoryIncomeAccountReference);
				DataAdd.COGSAccountRef.ListID.SetValue(QDat.QBInventoryCOGSAccountRef);
				DataAdd.AssetAccountRef.ListID.SetValue(QDat.QBInventoryAssetAccountRef);
				DataAdd.SalesDesc.SetValue(d);
				DataAdd.PurchaseDesc.SetValue(d);
				DataAdd.SalesPrice.SetValue((double)ayaPart.Retail);
				DataAdd.PurchaseCost.SetValue((double)ayaPart.Cost);
 
				// Quantity on hand and reorder point are sent only when inventory is enabled in
				// the global settings; otherwise QuickBooks gets neither value.
				if (AyaBizUtils.GlobalSettings.UseInventory)
				{
					PartInventoryValuesFetcher inv = PartInventoryValuesFetcher.GetItem(ayaPart.ID);
					// The stock quantity and minimum stock level are converted to double for the
					// QBFC fields.
					DataAdd.QuantityOnHand.SetValue((double)inv.QuantityOnHand);
					DataAdd.ReorderPoint.SetValue((double)inv.MinStockLevel);
				}
 
				QBSessionManager.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
				bConnected = true;
				QBSessionManager.BeginSession("", ENOpenMode.omDontCare);
				bOpenedSession = true;
 
				IMsgSetResponse responseSet = QBSessionManager.DoRequests(RequestSet);
				IResponse response = responseSet.ResponseList.GetAt(0);
 
				if (response.StatusCode != 0)
					throw new ApplicationException(response.StatusMessage + StringTable.GetString(38281) + response.StatusCode);
 
				// The returned ListID becomes the key of the new itemTable row and the foreign ID
				// of the part's integration map.
				IItemInventoryRet InvAddRes = response.Detail as IItemInventoryRet;
				string ListID = InvAddRes.ListID.GetValue();
 
				RequestSet.ClearRequests();
 
				QBSessionManager.EndSession();
				bOpenedSession = false;
				QBSessionManager.CloseConnection();
				bConnected = false;
 
				dr[StringTable.GetString(8335)] = ListID;
				itemTable.Rows.Add(dr);
 
				// Add integration map
				IntegrationMap myInt = QBI.Maps.Add(QBI);
				myInt.Name = n;
				myInt.RootObjectID = ayaPart.ID;
				myInt.RootObjectType = RootObjectTypes.Part;
				myInt.LastSync = DateTime.Now;
				myInt.ForeignID = ListID;
 
				// QBI is replaced with the object that Save returns, so the list-based import
				// keeps working on the saved state.
				QBI = (Integration)QBI.Save();
			}
			catch (Exception e)
			{
				if (bOpenedSession == true)
				{
					QBSessionManager.EndSession();
				}
				if (bConnected)
				{
					QBSessionManager.CloseConnection();
				}
 
				if (e.InnerException != null)
					e = e.InnerException;
 
				// The failure is recorded under the possibly truncated part number, and the
				// list-based import shows it in the combined dialog.
				alErrors.Add(StringTable.GetString(43703) + n + StringTable.GetString(40222) + e.Message);
			}
		}
	}
}
