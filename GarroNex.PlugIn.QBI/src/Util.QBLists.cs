/*
 * Loads QuickBooks list data (classes, invoice templates, customers, vendors, terms and accounts)
 * into shared static DataTables that the public properties return, and looks up one customer's
 * edit sequence. Each loader follows the same path: on first use it creates its table with a Value
 * primary key and a sorted default view, and on later calls it clears it. It then builds a request
 * set through getLatestMsgSetRequest, opens a connection, begins a session, sends one query and
 * copies rows from the first response before ending the session and closing the connection. The
 * query is appended before the connection opens, and EndSession always comes before
 * CloseConnection. On any exception a loader logs it, undoes only the steps that succeeded, and
 * rethrows.
 */
namespace GarroNex.PlugIn.QBI
{
	using System;
	using System.Windows.Forms;
	using System.Data;
	using Interop.QBFC7;
	using GARRATO.GarroNex.BLL;
	

	public partial class Util
	{
		#region QBClasses

		private static void LoadClasses()
		{
			// The table is created once and cleared afterwards, so it stays the same instance and
			// a reference already handed out sees the refreshed rows.
			if (classTable == null)
			{
				classTable = new DataTable("TransactionClasses");
				DataColumn valueCol = classTable.Columns.Add("Value", typeof(string));
				DataColumn textCol = classTable.Columns.Add("Text", typeof(string));
				// Value is the primary key, so a second row with the same Value makes Rows.Add
				// throw, which reaches the outer catch and aborts the load.
				classTable.PrimaryKey = new DataColumn[] {classTable.Columns[0]};
				// Readers of DefaultView get classes in alphabetical order, whatever order
				// QuickBooks returns them in.
				classTable.DefaultView.Sort = "Text ASC";
			}
			else
			{
				classTable.Clear();
			}

			// The placeholder has empty Text, so it sorts ahead of every named class in the
			// default view; it is added before the query runs, so it remains even when the query
			// fails.
			DataRow addRow = classTable.Rows.Add(new object[]{TRANSACTION_CLASS_NO_CLASS_SELECTED, ""});
			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				// The request set is built before any connection exists, so a
				// NotSupportedException from getLatestMsgSetRequest reaches the catch with both
				// flags still false and nothing to close.
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				// roeContinue tells QuickBooks to keep processing the remaining requests in the
				// set after one of them fails.
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;
				IClassQuery classQueryRq = requestMsgSet.AppendClassQueryRq();
				classQueryRq.ORListQuery.ListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly);

				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				// Each flag is set right after its call returns, so the catch block ends or closes
				// only what was actually opened.
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				// Only one query was appended, so its response is at index 0.
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				// Any nonzero status leaves the table holding just the placeholder row; this
				// loader raises no exception for codes above 499, unlike the customer and vendor
				// code.
				if (response.StatusCode == 0)
				{
					IClassRetList ClassRetList = response.Detail as IClassRetList;
					if (ClassRetList.Count != 0)
					{
						// Walks indexes 0 to Count - 1; entries lacking a FullName or ListID are
						// skipped rather than added with a null.
						for (int index = 0; index <= ClassRetList.Count - 1; index++)
						{
							IClassRet ClassRet = ClassRetList.GetAt(index);
							if (ClassRet != null)
							{
								if (ClassRet.FullName != null)
								{
									if (ClassRet.ListID != null)
									{
										classTable.Rows.Add(new object[]{ClassRet.ListID.GetValue(), ClassRet.FullName.GetValue()});
									}
								}
							}
						}
					}
				}

				// The session must end before the connection closes, and the flags are cleared
				// once each step is done.
				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with LoadQBClasses " + ex.Message);

				// Teardown runs in reverse order of setup, ending the session only if BeginSession
				// returned.
				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}

				// throw; rethrows the original exception with its stack trace, so the caller still
				// sees the failure after it has been logged.
				throw;
			}
		}

		/// <summary>
		/// Returns the shared table that LoadTemplates creates and refills; it is the same instance
		/// across reloads.
		/// </summary>
		public static DataTable QBInvoiceTemplates
		{
			get
			{
				return templateTable;
			}
		}

		/// <summary>
		/// Works like LoadClasses, but keeps only templates whose type is set and equals ttInvoice,
		/// keyed by ListID with Name as the text.
		/// </summary>
		private static void LoadTemplates()
		{
			if (templateTable == null)
			{
				templateTable = new DataTable("QBInvoiceTemplates");
				DataColumn valueCol = templateTable.Columns.Add("Value", typeof(string));
				DataColumn textCol = templateTable.Columns.Add("Text", typeof(string));
				templateTable.PrimaryKey = new DataColumn[] {templateTable.Columns[0]};
				templateTable.DefaultView.Sort = "Text ASC";
			}
			else
			{
				templateTable.Clear();
			}

			// A blank row with an empty key and empty text, which sorts first in the default view.
			templateTable.Rows.Add(new object[]{"", ""});

			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;
				// The query has no filter, so every template comes back and the selection by type
				// happens below.
				ITemplateQuery quickBooksTemplateRq = requestMsgSet.AppendTemplateQueryRq();
				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				if (response.StatusCode == 0)
				{
					ITemplateRetList TemplateRetList = response.Detail as ITemplateRetList;
					if (TemplateRetList.Count != 0)
					{
						for (int index = 0; index <= TemplateRetList.Count - 1; index++)
						{
							// A COMException on a single entry is swallowed so that the loop goes
							// on to the next template; any other exception type still reaches the
							// outer catch.
							try
							{
								ITemplateRet qbTemplateRet = TemplateRetList.GetAt(index);
								bool isActive = qbTemplateRet.IsActive.GetValue();
								object txntype = qbTemplateRet.TemplateType;
								if (qbTemplateRet != null)
								{
									if (qbTemplateRet.Name != null)
									{
										if (qbTemplateRet.ListID != null)
										{
											// IsSet is checked before GetValue, and only invoice
											// templates are added; every other template type is
											// dropped.
											if (qbTemplateRet.TemplateType.IsSet())
											{
												if (qbTemplateRet.TemplateType.GetValue() == ENTemplateType.ttInvoice)
												{
													templateTable.Rows.Add(new object[]{qbTemplateRet.ListID.GetValue(), qbTemplateRet.Name.GetValue()});
												}
											}
										}
									}
								}
							}
							catch (System.Runtime.InteropServices.COMException comex)
							{
								string errstr = comex.ToString();
							}
						}
					}
				}

				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with QBInvoiceTemplates " + ex.Message);
				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
		}

		/// <summary>
		/// Queries one customer by ListID and returns its EditSequence. It returns an empty string
		/// when the status is nonzero but below 500, or when no customer comes back.
		/// </summary>
		private static string GetCustomerEditSequence(string customerListId)
		{
			string editSequence = "";
			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;

				ICustomerQuery customerQueryRq = requestMsgSet.AppendCustomerQueryRq();
				// Only the EditSequence element is requested, and the customer is selected by the
				// given ListID.
				customerQueryRq.IncludeRetElementList.Add("EditSequence");
				customerQueryRq.ORCustomerListQuery.ListIDList.Add(customerListId);

				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				// Codes above 499 become an ApplicationException carrying the message and code,
				// which the catch below logs and rethrows; codes from 1 to 499 fall through and
				// leave the result empty.
				if (response.StatusCode > 499)
				{
					throw new ApplicationException(response.StatusMessage + "\r\n\r\n" + "Error code:" + response.StatusCode);
				}
				if (response.StatusCode == 0)
				{
					ICustomerRetList CustomerRetList = response.Detail as ICustomerRetList;
					if (CustomerRetList.Count != 0)
					{
						// Only the first returned customer is read, since the query names a single
						// ListID.
						ICustomerRet CustomerRet = CustomerRetList.GetAt(0);
						if (CustomerRet != null)
						{
							editSequence = CustomerRet.EditSequence.GetValue();
						}
					}
				}

				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with GetCustomerEditSequence " + ex.Message);
				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
			return editSequence;
		}

		/// <summary>
		/// Returns the shared table that LoadCustomers creates and refills; it is the same instance
		/// across reloads.
		/// </summary>
		public static DataTable QBClients
		{
			get
			{
				return customerTable;
			}
		}

		/// <summary>
		/// Fills customerTable with one row per returned customer, keyed by ListID. Unlike the
		/// two-column lists, it adds no placeholder row.
		/// </summary>
		private static void LoadCustomers()
		{
			if (customerTable == null)
			{
				customerTable = new DataTable("QBClients");
				DataColumn valueCol = customerTable.Columns.Add("Value", typeof(string));
				DataColumn textCol = customerTable.Columns.Add("Name", typeof(string));
				// The address columns hold Address objects rather than strings, so each row
				// carries the address already split into city, state, country, postal code and
				// delivery lines.
				DataColumn BillAddressCol = customerTable.Columns.Add("MailToAddress", typeof(Address));
				DataColumn ShipAddressCol = customerTable.Columns.Add("GoToAddress", typeof(Address));
				DataColumn PhoneCol = customerTable.Columns.Add("Phone1", typeof(string));
				DataColumn FaxCol = customerTable.Columns.Add("Phone2", typeof(string));
				DataColumn AltPhoneCol = customerTable.Columns.Add("Phone3", typeof(string));
				DataColumn EmailCol = customerTable.Columns.Add("Email", typeof(string));
				DataColumn ContactCol = customerTable.Columns.Add("Contact", typeof(string));
				DataColumn TimeCreatedCol = customerTable.Columns.Add("TimeCreated", typeof(DateTime));
				DataColumn TimeModifiedCol = customerTable.Columns.Add("TimeModified", typeof(DateTime));
				DataColumn AccountNumberCol = customerTable.Columns.Add("AccountNumber", typeof(string));
				customerTable.PrimaryKey = new DataColumn[] {customerTable.Columns[0]};
				// The default view sorts by the Name column, which receives each customer's
				// FullName.
				customerTable.DefaultView.Sort = "Name ASC";
			}
			else
			{
				customerTable.Clear();
			}
		
			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;

				ICustomerQuery customerQueryRq = requestMsgSet.AppendCustomerQueryRq();
				customerQueryRq.ORCustomerListQuery.CustomerListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly);
				// These limits are set together with the active-only filter, so only active
				// customers whose names fall between ! and ~ are returned.
				customerQueryRq.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameRangeFilter.FromName.SetValue("!");
				customerQueryRq.ORCustomerListQuery.CustomerListFilter.ORNameFilter.NameRangeFilter.ToName.SetValue("~");

				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				// The same status handling as GetCustomerEditSequence: codes above 499 throw,
				// codes 1 to 499 leave the table empty.
				if (response.StatusCode > 499)
				{
					throw new ApplicationException(response.StatusMessage + "\r\n\r\n" + "Error code:" + response.StatusCode);
				}
				if (response.StatusCode == 0)
				{
					ICustomerRetList CustomerRetList = response.Detail as ICustomerRetList;
					if (CustomerRetList.Count != 0)
					{
						for (int index = 0; index <= CustomerRetList.Count - 1; index++)
						{
							ICustomerRet CustomerRet = CustomerRetList.GetAt(index);
							if (CustomerRet != null)
							{
								// The values follow the order of the twelve columns defined above,
								// with Fax going to Phone2 and AltPhone to Phone3. Optional
								// strings pass through GetStringValue, so missing ones are stored
								// as empty strings rather than null.
								customerTable.Rows.Add(new object[]{CustomerRet.ListID.GetValue(), CustomerRet.FullName.GetValue(), ConvertAddress(CustomerRet.BillAddress), ConvertAddress(CustomerRet.ShipAddress), GetStringValue(CustomerRet.Phone), GetStringValue(CustomerRet.Fax), GetStringValue(CustomerRet.AltPhone), GetStringValue(CustomerRet.Email), GetStringValue(CustomerRet.Contact), CustomerRet.TimeCreated.GetValue(), CustomerRet.TimeModified.GetValue(), GetStringValue(CustomerRet.AccountNumber)});
							}
						}
					}
				}

				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with LoadQBClients " + ex.Message);
				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
		}

		//Makes my life easier in returning only address objects
		private static Address ConvertAddress(IAddress QBAddressObject)
		{
			// Every field starts as an empty string so that callers never see nulls; a null
			// QuickBooks address returns this all-empty Address.
			Address address;
			address = new Address();
			address.City = string.Empty;
			address.Country = string.Empty;
			address.DeliveryAddress = string.Empty;
			address.Postal = string.Empty;
			address.StateProv = string.Empty;

			if (QBAddressObject == null)
			{
				return address;
			}

			// DeliveryAddress starts from Addr1 and then has one AyaBizUtils.SS result appended
			// for each further address line.
			address.DeliveryAddress = GetStringValue(QBAddressObject.Addr1);
			address.DeliveryAddress = address.DeliveryAddress + AyaBizUtils.SS("\r\n", GetStringValue(QBAddressObject.Addr2), "");
			address.DeliveryAddress = address.DeliveryAddress + AyaBizUtils.SS("\r\n", GetStringValue(QBAddressObject.Addr3), "");
			// Addr4 is read only when QVersion is above 1.1, so at exactly 1.1 it is skipped and
			// at 2.0 it is included.
			if (QVersion > 1.1)
			{
				address.DeliveryAddress = address.DeliveryAddress + AyaBizUtils.SS("\r\n", GetStringValue(QBAddressObject.Addr4), "");
			}

			address.City = GetStringValue(QBAddressObject.City);
			address.StateProv = GetStringValue(QBAddressObject.State);
			address.Country = GetStringValue(QBAddressObject.Country);
			address.Postal = GetStringValue(QBAddressObject.PostalCode);
			return address;
		}

		//Little helper func
		private static string GetStringValue(IQBStringType QBString)
		{
			// Maps a missing QuickBooks string to an empty string, so table cells and Address
			// fields never receive null from here.
			if (QBString == null)
			{
				return "";
			}
			return QBString.GetValue();
		}

		/// <summary>
		/// Returns the shared table that LoadVendors creates and refills; it is the same instance
		/// across reloads.
		/// </summary>
		public static DataTable QBVendors
		{
			get
			{
				return vendorTable;
			}
		}
		/// <summary>
		/// Uses the same twelve-column layout as QBClients, filled from active vendors, with no
		/// placeholder row.
		/// </summary>
		private static void LoadVendors()
		{
			if (vendorTable == null)
			{
				vendorTable = new DataTable("QBVendors");
				DataColumn valueCol = vendorTable.Columns.Add("Value", typeof(string));
				DataColumn textCol = vendorTable.Columns.Add("Name", typeof(string));
				DataColumn BillAddressCol = vendorTable.Columns.Add("MailToAddress", typeof(Address));
				DataColumn ShipAddressCol = vendorTable.Columns.Add("GoToAddress", typeof(Address));
				DataColumn PhoneCol = vendorTable.Columns.Add("Phone1", typeof(string));
				DataColumn FaxCol = vendorTable.Columns.Add("Phone2", typeof(string));
				DataColumn AltPhoneCol = vendorTable.Columns.Add("Phone3", typeof(string));
				DataColumn EmailCol = vendorTable.Columns.Add("Email", typeof(string));
				DataColumn ContactCol = vendorTable.Columns.Add("Contact", typeof(string));
				DataColumn TimeCreatedCol = vendorTable.Columns.Add("TimeCreated", typeof(DateTime));
				DataColumn TimeModifiedCol = vendorTable.Columns.Add("TimeModified", typeof(DateTime));
				DataColumn AccountNumberCol = vendorTable.Columns.Add("AccountNumber", typeof(string));
				vendorTable.PrimaryKey = new DataColumn[] {vendorTable.Columns[0]};
				vendorTable.DefaultView.Sort = "Name ASC";
			}
			else
			{
				vendorTable.Clear();
			}

			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;
				IVendorQuery vendorQueryRq = requestMsgSet.AppendVendorQueryRq();
				vendorQueryRq.ORVendorListQuery.VendorListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly);

				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				// Codes above 499 throw an ApplicationException with the message and code; codes 1
				// to 499 leave the table empty without an error.
				if (response.StatusCode > 499)
				{
					throw new ApplicationException(response.StatusMessage + "\r\n\r\n" + "Error code:" + response.StatusCode);
				}
				if (response.StatusCode == 0)
				{
					IVendorRetList VendorRetList = response.Detail as IVendorRetList;
					if (VendorRetList.Count != 0)
					{
						for (int index = 0; index <= VendorRetList.Count - 1; index++)
						{

							IVendorRet VendorRet = VendorRetList.GetAt(index);
							if (VendorRet != null)
							{
								// Each vendor has one VendorAddress, so its converted copy fills
								// both MailToAddress and GoToAddress, and the Name column takes
								// the vendor's Name.
								vendorTable.Rows.Add(new object[]{VendorRet.ListID.GetValue(), VendorRet.Name.GetValue(), ConvertAddress(VendorRet.VendorAddress), ConvertAddress(VendorRet.VendorAddress), GetStringValue(VendorRet.Phone), GetStringValue(VendorRet.Fax), GetStringValue(VendorRet.AltPhone), GetStringValue(VendorRet.Email), GetStringValue(VendorRet.Contact), VendorRet.TimeCreated.GetValue(), VendorRet.TimeModified.GetValue(), GetStringValue(VendorRet.AccountNumber)});
							}
						}
					}
				}

				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with LoadQBVendors " + ex.Message);

				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
		}

		#endregion

		/// <summary>
		/// Chooses the highest message version that QVersion reaches, capped at 5.0, and creates
		/// the request set for QCountry. For example, QVersion 4.5 gives 4.0, 2.0 gives 2.0, 1.5
		/// gives 1.1, and any value below 1.1 throws NotSupportedException before a request set is
		/// created. Every loader calls it before opening its connection.
		/// </summary>
		public static IMsgSetRequest getLatestMsgSetRequest(QBSessionManager sessionManager)
		{
			short major = 0;
			short minor = 0;

			if (QVersion >= 5)
			{
				major = 5;
				minor = 0;
			}
			else
			{
				if (QVersion >= 4)
				{
					major = 4;
					minor = 0;
				}
				else
				{
					if (QVersion >= 3)
					{
						major = 3;
						minor = 0;
					}
					else
					{
						if (QVersion >= 2)
						{
							major = 2;
							minor = 0;
						}
						else
						{
							// This is the only branch that uses minor version 1; every other
							// branch uses minor 0.
							if (QVersion >= 1.1)
							{
								major = 1;
								minor = 1;
							}
							else
							{
								major = 1;
								minor = 0;
								throw new NotSupportedException("QuickBooks SDK 1.0 is not supported.  It has been over 10 years.");
							}
						}
					}
				}
			}
			return sessionManager.CreateMsgSetRequest(QCountry, major, minor);
		}


		#region QBTerms
		
		/// <summary>
		/// Terms live in mapCacheTable; this returns that shared table as LoadTerms last filled it.
		/// </summary>
		public static DataTable QBTerms
		{
			get
			{
				return mapCacheTable;
			}
		}
		/// <summary>
		/// No placeholder row and no active-status filter are used, so every returned term becomes
		/// a Value and Text row.
		/// </summary>
		private static void LoadTerms()
		{
			if (mapCacheTable == null)
			{
				mapCacheTable = new DataTable("QBTerms");
				DataColumn valueCol = mapCacheTable.Columns.Add("Value", typeof(string));
				DataColumn textCol = mapCacheTable.Columns.Add("Text", typeof(string));
				mapCacheTable.PrimaryKey = new DataColumn[] {mapCacheTable.Columns[0]};
				mapCacheTable.DefaultView.Sort = "Text ASC";
			}
			else
			{
				mapCacheTable.Clear();
			}

			QBSessionManager sessionManager = new QBSessionManagerClass();
			bool sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;
				ITermsQuery quickBooksTermsRq = requestMsgSet.AppendTermsQueryRq();
				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);
				if (response.StatusCode == 0)
				{
					// Each entry holds either standard terms or date-driven terms inside one OR
					// element.
					IORTermsRetList TermsRetList = response.Detail as IORTermsRetList;
					if (TermsRetList.Count != 0)
					{
						for (int index = 0; index <= TermsRetList.Count - 1; index++)
						{
							IORTermsRet qbTermsRet = TermsRetList.GetAt(index);
							if ((qbTermsRet != null))
							{
								// Standard terms are used when present with a ListID set;
								// otherwise the entry is read as date-driven terms. Both kinds
								// share the same two columns, so the table does not record which
								// kind a row came from.
								if (qbTermsRet.StandardTermsRet != null && qbTermsRet.StandardTermsRet.ListID.IsSet())
								{
									mapCacheTable.Rows.Add(new object[]{qbTermsRet.StandardTermsRet.ListID.GetValue(), qbTermsRet.StandardTermsRet.Name.GetValue()});
								}
								else
								{
									DataRow get = mapCacheTable.Rows.Add(new object[]{qbTermsRet.DateDrivenTermsRet.ListID.GetValue(), qbTermsRet.DateDrivenTermsRet.Name.GetValue()});
								}
							}
						}
					}
				}

				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch (Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with QBTerms " + ex.Message);
				if (sessionBegun)
				{
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
		}
		#endregion

		#region QBAccounts
		
		/// <summary>
		/// Returns the shared table that LoadAccounts creates and refills; it is the same instance
		/// across reloads.
		/// </summary>
		public static DataTable QBAccounts
		{
			get
			{
				return accountTable;
			}
		}
		private static void LoadAccounts()
		{
		    QBSessionManager sessionManager;
		    bool sessionBegun;
            
			if (accountTable == null)
			{
				accountTable = new DataTable("QBAccounts");
				accountTable.Columns.Add("Value", typeof(string));
				accountTable.Columns.Add("Text", typeof(string));
				// ACCOUNTTYPE keeps the type in its own column, so rows can be filtered by type
				// without parsing Text.
				DataColumn extraCol = accountTable.Columns.Add("ACCOUNTTYPE", typeof(string));
				accountTable.PrimaryKey = new DataColumn[] {accountTable.Columns[0]};
				accountTable.DefaultView.Sort = "Text ASC";
			}
			else
			{
				accountTable.Clear();
			}

			sessionManager = new QBSessionManagerClass();
			sessionBegun = false;
			bool connected = false;
			try
			{
				IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
				requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;
				IAccountQuery quickBooksAccountRq = requestMsgSet.AppendAccountQueryRq();
				// Only active accounts are requested.
				quickBooksAccountRq.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(ENActiveStatus.asActiveOnly);
				sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
				connected = true;
				sessionManager.BeginSession("", ENOpenMode.omDontCare);
				sessionBegun = true;

				IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
				IResponse response = responseMsgSet.ResponseList.GetAt(0);

				if(response.StatusCode == 0)
				{
					IAccountRetList AccountList = response.Detail as IAccountRetList;
                    
					if(AccountList.Count != 0)
					{
						for (int index = 0; index <= AccountList.Count - 1; index++)
						{							
							IAccountRet QBAccount = AccountList.GetAt(index);
							if(QBAccount != null)
							{
								if(QBAccount.FullName != null)
								{
									if(QBAccount.ListID != null)
									{
										// Text is the account type, then " | ", then the full
										// name, so type T with name N gives "T | N". Sorting the
										// view by Text therefore groups accounts by type first and
										// by name within each type.
										accountTable.Rows.Add(new object[]{QBAccount.ListID.GetValue(), QBAccount.AccountType.GetAsString() + " | " + QBAccount.FullName.GetValue(), QBAccount.AccountType.GetAsString()});
									}
								}
							}
						}
					}
				}
				sessionManager.EndSession();
				sessionBegun = false;
				sessionManager.CloseConnection();
				connected = false;
			}
			catch(Exception ex)
			{
				IntegrationLog.Log(QBID, "Problem with LoadQBAccounts " + ex.Message);
				if(sessionBegun)
				{
					sessionManager.EndSession();
				}
				if(connected)
				{
					sessionManager.CloseConnection();
				}
				throw;
			}
		}

		#endregion

	}
}
