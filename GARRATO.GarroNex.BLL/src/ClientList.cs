/*
 * Loads clients into a read-only CSLA collection for list and grid display. The static factories
 * wrap a filter, an ID list and a record cap in a Criteria object and pass it to
 * CSLA.DataPortal.Fetch, which calls DataPortal_Fetch. That method builds one of two SQL queries:
 * an IN clause over the given IDs, or a grid filter and sort order built from XML criteria. It
 * reads each result row into a ClientListInfo struct. The struct's read-only properties carry
 * Display and SqlColumnName attributes that describe how each column is shown and which SQL column
 * backs it. Static members such as ReportKey, IDField and ListRecordType describe the list to code
 * that handles lists generically.
 */
using System;
using System.Data;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Collections.Generic;

using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Marked serializable because the collection and its rows can be carried across the CSLA data
	/// portal.
	/// </summary>
	[Serializable()]
	public class ClientList : CSLA.ReadOnlyCollectionBase
	{
		#region ClientListInfo
		/// <summary>
		/// One client row. It is a struct, so the indexer and foreach loops hand out copies, and
		/// nothing outside the fetch can change a stored row.
		/// </summary>
		[Serializable()]
		public struct ClientListInfo
		{
			/// <summary>
			/// The client cell holds both the client's ID (Value) and its name (Display); Equals
			/// and the Guid indexer rely on it alone.
			/// </summary>
			internal GridNameValueCellItem mClient;
			internal GridNameValueCellItem mHeadOffice;
			internal GridNameValueCellItem mClientGroup;
			internal GridNameValueCellItem mDispatchZone;
			internal GridNameValueCellItem mRegion;
			internal string mContact;
			internal string mEmail;
			internal string mPhone1;
			internal string mPhone2;
			internal string mPhone3;
			internal string mPhone4;
			internal string mPhone5;
			internal string mAccountNumber;
			internal string mDeliveryAddress;
			internal string mCity;
			internal string mStateProv;
			internal string mCountry;
			internal string mPostal;
			internal bool mActive;
			internal string mWebAddress;
			/// <summary>
			/// Holds the last workorder's ID and its service number as text, which is blank when
			/// the number read is 0.
			/// </summary>
			internal GridNameValueCellItem mWorkorder;
			internal CSLA.SmartDate mServiceDate;
			internal bool mBillHeadOffice;
			internal bool mUsesBanking;
			internal bool mSendNotifications;
			internal GridNameValueCellItem mContract;
			internal CSLA.SmartDate mContractExpires;
			internal string mLatitude;
			internal string mLongitude;
			internal string mCountryCode;
			/// <summary>
			/// The three balances come from the newest service bank row for the client, by created
			/// date.
			/// </summary>
			internal decimal mHoursBalance;
			internal decimal mIncidentsBalance;
			internal decimal mCurrencyBalance;
			/// <summary>
			/// Each SqlColumnName pairs the column whose text is shown with the column holding the
			/// row's ID, for example the client name with aClient.aID.
			/// </summary>
			[SqlColumnName("aClient.aName", "aClient.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
			public GridNameValueCellItem LT_O_Client
			{
				get { return mClient; }
			}
			[SqlColumnName("aHeadOffice.aName", "aHeadOffice.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice, ShowInLite = false)]
			public GridNameValueCellItem LT_O_HeadOffice
			{
				get { return mHeadOffice; }
			}
			[SqlColumnName("aRegion.aName", "aRegion.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region, ShowInLite = false)]
			public GridNameValueCellItem LT_O_Region
			{
				get { return mRegion; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Contact
			{
				get { return mContact; }
			}
			[Display(DisplayType.URL_Email)]
			public string LT_Client_Label_Email
			{
				get { return mEmail; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Phone1
			{
				get { return mPhone1; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Phone2
			{
				get { return mPhone2; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Phone3
			{
				get { return mPhone3; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Phone4
			{
				get { return mPhone4; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_Phone5
			{
				get { return mPhone5; }
			}
			[Display(DisplayType.Text)]
			public string LT_Client_Label_AccountNumber
			{
				get { return mAccountNumber; }
			}
			[SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup, ShowInLite = false)]
			public GridNameValueCellItem LT_O_ClientGroup
			{
				get { return mClientGroup; }
			}
			[SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone, ShowInLite = false)]
			public GridNameValueCellItem LT_O_DispatchZone
			{
				get { return mDispatchZone; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_DeliveryAddress
			{
				get { return mDeliveryAddress; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_City
			{
				get { return mCity; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_StateProv
			{
				get { return mStateProv; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_Country
			{
				get { return mCountry; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_Postal
			{
				get { return mPostal; }
			}
			[Display(DisplayType.TrueFalse)]
			public bool LT_Client_Label_Active
			{
				get { return mActive; }
			}
			[Display(DisplayType.URL_Web)]
			public string LT_Client_Label_WebAddress
			{
				get { return mWebAddress; }
			}
			/// <summary>
			/// Shows the service number but takes the ID from aClient.aLastWorkorderID. CompareAs
			/// StringToInt32 makes the text "12" compare as the number 12, so it sorts after "9".
			/// </summary>
			[SqlColumnName("aWorkorderService.aServiceNumber", "aClient.aLastWorkorderID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
			public GridNameValueCellItem LT_UI_Label_LastWorkorder
			{
				get { return mWorkorder; }
			}
			[SqlColumnName("aClient.aLastServiceDate")]
			[Display(DisplayType.DateTime)]
			public Object LT_UI_Label_LastServiceDate
			{
				// Returned through SmartDate.DBValue as an object rather than as a SmartDate, so
				// the grid receives a plain database-style value.
				get { return mServiceDate.DBValue; }
			}
			[Display(DisplayType.TrueFalse, ShowInLite = false)]
			public bool LT_Client_Label_UsesBanking
			{
				get { return mUsesBanking; }
			}
			[SqlColumnName("aClient.aSendNotifications")]
			[Display(DisplayType.TrueFalse, ShowInLite = false)]
			public bool LT_Client_Label_Notification
			{
				get { return mSendNotifications; }
			}
			[Display(DisplayType.TrueFalse, ShowInLite = false)]
			public bool LT_Client_Label_BillHeadOffice
			{
				get { return mBillHeadOffice; }
			}
			[SqlColumnName("aContract.aName", "aClient.aContractID")]
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
			public GridNameValueCellItem LT_O_Contract
			{
				get { return mContract; }
			}
			[SqlColumnName("aClient.aContractExpires")]
			[Display(DisplayType.DateTime, ShowInLite = false)]
			public Object LT_Client_Label_ContractExpires
			{
				get { return mContractExpires.DBValue; }
			}
			/// <summary>
			/// Already formatted for display by Address.LatitudeToString, or empty when the stored
			/// value was 0.
			/// </summary>
			[Display(DisplayType.GeoCoordinate)]
			public string LT_Address_Label_Latitude
			{
				get { return mLatitude; }
			}
			[Display(DisplayType.GeoCoordinate)]
			public string LT_Address_Label_Longitude
			{
				get { return mLongitude; }
			}
			[Display(DisplayType.Text)]
			public string LT_Address_Label_CountryCode
			{
				get { return mCountryCode; }
			}
			/// <summary>
			/// Names the HOURSBAL alias rather than a table column; the criteria path of
			/// DataPortal_Fetch swaps that name for the matching subquery before it is placed in
			/// the WHERE clause.
			/// </summary>
			[SqlColumnName("HOURSBAL")]
			[Display(DisplayType.DecimalNumber, ShowInLite = false)]
			public decimal LT_ServiceBank_Label_HoursBalance
			{
				get { return mHoursBalance; }
			}
			[SqlColumnName("INCIDENTSBAL")]
			[Display(DisplayType.DecimalNumber, ShowInLite = false)]
			public decimal LT_ServiceBank_Label_IncidentsBalance
			{
				get { return mIncidentsBalance; }
			}
			[SqlColumnName("CURRENCYBAL")]
			[Display(DisplayType.Currency, ShowInLite = false)]
			public decimal LT_ServiceBank_Label_CurrencyBalance
			{
				get { return mCurrencyBalance; }
			}
			/// <summary>
			/// Compares only the client IDs, so two rows for the same client with different address
			/// or balance data count as equal; Contains relies on this.
			/// </summary>
			public bool Equals(ClientListInfo obj)
			{
				return mClient.Value.Equals(obj.mClient.Value);
			}
		}
		#endregion

		#region Criteria
		/// <summary>
		/// A non-null IDList selects the ID query and ignores CriteriaXML. Otherwise CriteriaXML
		/// drives the filter and sort, and a MaxRecords of 0 or below means no cap.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public List<Guid> IDList;
			public string CriteriaXML;
            public int MaxRecords;
			public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
			{
				CriteriaXML = _CriteriaXML;
				IDList = _IDList;
				MaxRecords = _MaxRecords;
			}
		}
		#endregion

		public ClientListInfo this[int Item]
		{
			get
			{
				return (ClientListInfo)List[Item];
			}
		}
		/// <summary>
		/// Looks up a client's display name by its ID with a linear scan. If no row matches it
		/// returns "Missing: " followed by the Guid rather than null, so callers always get
		/// printable text.
		/// </summary>
		public string this[Guid ItemID]
		{
			get
			{
				foreach (ClientListInfo i in List)
					if (i.mClient.Value == ItemID)
						return i.mClient.Display;
				return "Missing: " + ItemID.ToString();
			}
		}
		/// <summary>
		/// Protected so that instances come only from the factories and the data portal.
		/// </summary>
		protected ClientList() { }
		public bool Contains(ClientListInfo obj)
		{
			foreach (ClientListInfo i in List)
				if (i.Equals(obj))
					return true;
			return false;
		}

		/// <summary>
		/// The only factory that passes a caller's filter, cap and ID list together; a non-null
		/// list makes the filter and cap unused.
		/// </summary>
		internal static ClientList Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
			return (ClientList)CSLA.DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}

		/// <summary>
		/// Passes -1 as the cap, so every matching client is returned.
		/// </summary>
		public static ClientList GetListByCriteria(string xmlCriteria)
		{
			return (ClientList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
		}
		public static ClientList GetListForSingleItem(Guid ClientID)
		{
			return GetListFromIDList(new List<Guid>(new Guid[] { ClientID }));
		}
		public static ClientList GetListFromIDList(List<Guid> IDList)
		{
			// Returns an empty list without going to the database. An empty ID list would
			// otherwise produce an IN clause with nothing inside it.
			if (IDList.Count == 0)
				return new ClientList();
			return (ClientList)CSLA.DataPortal.Fetch(new Criteria("", IDList, -1));
		}

		public static ClientList GetEmptyList()
		{
			return new ClientList();
		}

		/// <summary>
		/// ReportKey, DetailedReportKey, BaseObjectType, LocaleKey and ListRecordType describe the
		/// list to report and grid code; the detailed key comes from ClientListDetailed.
		/// </summary>
		public static string ReportKey
		{
			get { return "ClientList"; }
		}
		public static string DetailedReportKey
		{
			get { return ClientListDetailed.ReportKey; }
		}
		public static RootObjectTypes BaseObjectType
		{
			get { return RootObjectTypes.Client; }
		}
		public string LocaleKey
		{
			get { return "Client.Label.List"; }
		}
		public static Type ListRecordType
		{
			get { return typeof(ClientListInfo); }
		}
		/// <summary>
		/// Names the struct property that holds each row's ID cell. The detailed list uses the same
		/// property.
		/// </summary>
		public static string IDField
		{
			get { return "LT_O_Client"; }
		}
		public static string IDFieldDetailed
		{
			get { return IDField; }
		}

		#region DataPortal methods
		/// <summary>
		/// Builds and runs one query, then appends a row for each record. The reader is closed in
		/// the finally block, inside the using, so it is closed before the connection is disposed.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria _Criteria = (Criteria)Criteria;

			SafeDataReader dr = null;

			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();

				try
				{
					DBCommandWrapper dbCWorkorder = null;

					if (_Criteria.IDList != null)
					{
						// Builds the IN list from upper-cased, braced Guid strings. Two IDs A and
						// B give " AND (aClient.aID in ('{A}','{B}')) ".
						StringBuilder IDListFilter = new StringBuilder();
						IDListFilter.Append(" AND (aClient.aID in (");
						foreach (Guid ItemID in _Criteria.IDList)
						{
							IDListFilter.Append("'");
							IDListFilter.Append("{");
							IDListFilter.Append(ItemID.ToString().ToUpperInvariant());
							IDListFilter.Append("}");
							IDListFilter.Append("',");
						}
						// Removes the comma after the last quoted ID before the closing brackets
						// are added.
						IDListFilter.Length = IDListFilter.Length - 1;
						IDListFilter.Append(")) ");

						// Selects the same columns as the criteria query so one reading loop
						// serves both. This path adds no region clause, no grid filter and no
						// record cap, and always sorts by client name.
						dbCWorkorder = DBUtil.DB.GetSqlStringCommandWrapper(
							"SELECT ACLIENT.aID, ACLIENT.aName, ACLIENT.aModified, " +
							" ACLIENT.AACTIVE, ACLIENT.aUsesBanking, ACLIENT.aSendNotifications, " +
							" ACLIENT.aBillHeadOffice, ACLIENT.aWebAddress, " +
							" ACLIENT.aDispatchZoneID, ACLIENT.aClientGroupID, " +
							" ACLIENT.aLastWorkorderID, " +
							" ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, ACLIENT.APHONE4, ACLIENT.APHONE5, " +
							" ACLIENT.aLastServiceDate, " +
							"(SELECT TOP 1 aSBANK.aHoursBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, " +
							"(SELECT TOP 1 aSBANK.aIncidentsBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, " +
							"(SELECT TOP 1 aSBANK.aCurrencyBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL, " +
							" ACLIENT.AACCOUNTNUMBER, " +
							" aHeadOffice.aName AS aHeadOfficeName, " +
							" aHeadOffice.aID AS aHeadOfficeID, " +
							" aDispatchZone.aName AS aDispatchZoneName, " +
							"ACLIENT.aRegionID, " +
							" aRegion.aName AS aRegionName, " +
							" aClientGroup.aName AS aClientGroupName, " +
							"AADDRESS.aDeliveryAddress, " +
							" AADDRESS.aCity, AADDRESS.aStateProv, " +
							" AADDRESS.aCountry, AADDRESS.aPostal, " +
							" AADDRESS.AADDRESSTYPE, AADDRESS.aLongitude, " +
							" AADDRESS.aLatitude, aWorkorderService.aServiceNumber, " +
							" ACLIENT.aContractID, " +
							" aContract.aName AS aContractName, ACLIENT.aContractExpires, " +
							" AADDRESS.aCountryCode " +
							"FROM aClient ACLIENT " +
							"LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +
							"LEFT OUTER JOIN aHeadOffice ON aHeadOffice.aID = ACLIENT.aHeadOfficeID " +
							"LEFT OUTER JOIN aWorkorderService ON ACLIENT.aLastWorkorderID = aWorkorderService.aWorkorderID " +
							"LEFT OUTER JOIN AADDRESS ON AADDRESS.aRootObjectID = ACLIENT.aID " +
							"LEFT OUTER JOIN aRegion ON ACLIENT.aRegionID = aRegion.aID " +
							"LEFT OUTER JOIN aClientGroup ON ACLIENT.aClientGroupID = aClientGroup.aID " +
							"LEFT OUTER JOIN aDispatchZone ON ACLIENT.aDispatchZoneID = aDispatchZone.aID " +
							"WHERE " +
							" (AADDRESS.AADDRESSTYPE IS NULL OR AADDRESS.AADDRESSTYPE = 2)  " +
							IDListFilter.ToString() +
							" ORDER BY ACLIENT.ANAME ");

					}
					else
					{
						// The balances are column aliases, and a WHERE clause cannot refer to an
						// alias. These copies of the subqueries are swapped in wherever the
						// generated filter names CURRENCYBAL, INCIDENTSBAL or HOURSBAL.
						string CURRENCYBAL = " (SELECT TOP 1 aSBANK.aCurrencyBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) ";
						string INCIDENTSBAL = " (SELECT TOP 1 aSBANK.aIncidentsBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) ";
						string HOURSBAL = " (SELECT TOP 1 aSBANK.aHoursBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) ";

						// The filter text comes from the grid criteria XML through AyaBizUtils and
						// is then rewritten by the three Replace calls. String.Replace is
						// case-sensitive, so only the upper-case alias names are replaced.
						string clsOuter = AyaBizUtils.GetGridColumnCriteria(_Criteria.CriteriaXML, false);
						clsOuter = clsOuter.Replace("CURRENCYBAL", CURRENCYBAL);
						clsOuter = clsOuter.Replace("INCIDENTSBAL", INCIDENTSBAL);
						clsOuter = clsOuter.Replace("HOURSBAL", HOURSBAL);
						// The sort columns come from the same XML. The "aClient." prefix is
						// rewritten to the "ACLIENT." spelling used throughout this query.
						string oby = AyaBizUtils.GetGridSortOrderColumns(_Criteria.CriteriaXML);
						oby = oby.Replace("aClient.", "ACLIENT.");
						// ~MAXRECS~ is a placeholder that is filled in after the rest of the text
						// is joined. The address condition keeps clients that have no address row
						// and drops address rows of any type other than 2.
						string sql =
							"SELECT ~MAXRECS~ ACLIENT.aID, ACLIENT.aName, ACLIENT.aModified, " +
							" ACLIENT.AACTIVE, ACLIENT.aUsesBanking, ACLIENT.aSendNotifications, " +
							" ACLIENT.aBillHeadOffice, ACLIENT.aWebAddress, " +
							" ACLIENT.aDispatchZoneID, ACLIENT.aClientGroupID, " +
							" ACLIENT.aLastWorkorderID, " +
							" ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, ACLIENT.APHONE4, ACLIENT.APHONE5, " +
							" ACLIENT.aLastServiceDate, " +
							"(SELECT TOP 1 aSBANK.aHoursBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, " +
							"(SELECT TOP 1 aSBANK.aIncidentsBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, " +
							"(SELECT TOP 1 aSBANK.aCurrencyBalance " +
							"FROM aServiceBank aSBANK " +
							"WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID " +
							"ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL, " +
							" ACLIENT.AACCOUNTNUMBER, " +
							" aHeadOffice.aName AS aHeadOfficeName, " +
							" aHeadOffice.aID AS aHeadOfficeID, " +
							" aDispatchZone.aName AS aDispatchZoneName, " +
							"ACLIENT.aRegionID, " +
							" aRegion.aName AS aRegionName, " +
							" aClientGroup.aName AS aClientGroupName, " +
							"AADDRESS.aDeliveryAddress, " +
							" AADDRESS.aCity, AADDRESS.aStateProv, " +
							" AADDRESS.aCountry, AADDRESS.aPostal, " +
							" AADDRESS.AADDRESSTYPE, AADDRESS.aLongitude, " +
							" AADDRESS.aLatitude, aWorkorderService.aServiceNumber, " +
							" ACLIENT.aContractID, " +
							" aContract.aName AS aContractName, ACLIENT.aContractExpires, " +
							" AADDRESS.aCountryCode " +
							"FROM aClient LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +
							"LEFT OUTER JOIN aHeadOffice ON aHeadOffice.aID = ACLIENT.aHeadOfficeID " +
							"LEFT OUTER JOIN aWorkorderService ON ACLIENT.aLastWorkorderID = aWorkorderService.aWorkorderID " +
							"LEFT OUTER JOIN AADDRESS ON AADDRESS.aRootObjectID = ACLIENT.aID " +
							"LEFT OUTER JOIN aRegion ON ACLIENT.aRegionID = aRegion.aID " +
							"LEFT OUTER JOIN aClientGroup ON ACLIENT.aClientGroupID = aClientGroup.aID " +
							"LEFT OUTER JOIN aDispatchZone ON ACLIENT.aDispatchZoneID = aDispatchZone.aID " +
							"WHERE " +
							" (AADDRESS.AADDRESSTYPE IS NULL OR AADDRESS.AADDRESSTYPE = 2) " +
							"\r\n ";

						// The region clause goes straight after the fixed WHERE conditions and
						// before the grid filter and the ORDER BY.
						sql += DBUtil.RegionAClientClause;
						sql += clsOuter + " \r\n ";
						sql += oby;
						// A cap of 50 turns the start into "SELECT TOP 50 ACLIENT.aID, ...". A cap
						// of 0 or -1 removes the placeholder and leaves no limit.
						if (_Criteria.MaxRecords > 0)
							sql = sql.Replace("~MAXRECS~", "TOP " + _Criteria.MaxRecords.ToString());
						else
							sql = sql.Replace("~MAXRECS~", "");
						dbCWorkorder = DBUtil.DB.GetSqlStringCommandWrapper(sql);

					}
					// The boolean parameter @TRUE is bound on both paths, whichever branch built
					// the command.
					dbCWorkorder.AddInParameter("@TRUE", System.Data.DbType.Boolean, true);
					dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCWorkorder));

					// Each record becomes a new struct that is added to InnerList, so rows keep
					// the query's sort order.
					while (dr.Read())
					{
						ClientListInfo tmp;

						tmp.mClient = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Client);
						tmp.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
						tmp.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
						tmp.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
						tmp.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
						// A service number of 0, as read when there is no last workorder, is shown
						// as an empty string rather than "0".
						tmp.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aLastWorkorderID"), (dr.GetInt32("aServiceNumber") == 0 ? "" : dr.GetInt32("aServiceNumber").ToString()), RootObjectTypes.Workorder);
						// Both dates pass through DBUtil.ToLocal before they are stored in the
						// row.
						tmp.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aLastServiceDate"));
						tmp.mContact = dr.GetString("ACONTACT");
						tmp.mEmail = dr.GetString("AEMAIL");
						tmp.mPhone1 = dr.GetString("APHONE1");
						tmp.mPhone2 = dr.GetString("APHONE2");
						tmp.mPhone3 = dr.GetString("APHONE3");
						tmp.mPhone4 = dr.GetString("APHONE4");
						tmp.mPhone5 = dr.GetString("APHONE5");
						tmp.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
						tmp.mDeliveryAddress = dr.GetString("aDeliveryAddress");
						tmp.mCity = dr.GetString("aCity");
						tmp.mStateProv = dr.GetString("aStateProv");
						tmp.mCountry = dr.GetString("aCountry");
						tmp.mPostal = dr.GetString("aPostal");
						tmp.mActive = dr.GetBoolean("AACTIVE");
						tmp.mWebAddress = dr.GetString("aWebAddress");
						tmp.mUsesBanking = dr.GetBoolean("aUsesBanking");
						tmp.mSendNotifications = dr.GetBoolean("aSendNotifications");
						tmp.mBillHeadOffice = dr.GetBoolean("aBillHeadOffice");
						tmp.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
						tmp.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
						// A latitude or longitude of exactly 0 is treated as "no coordinate" and
						// shown empty; any other value is formatted by Address.
						decimal lat = dr.GetDecimal("aLatitude");
						tmp.mLatitude = (lat != 0 ? Address.LatitudeToString(lat) : "");
						decimal lon = dr.GetDecimal("aLongitude");
						tmp.mLongitude = (lon != 0 ? Address.LongitudeToString(lon) : "");
						tmp.mCountryCode = dr.GetString("aCountryCode");

						// These read the subquery aliases, which are named in the select list on
						// both paths.
						tmp.mHoursBalance = dr.GetDecimal("HOURSBAL");
						tmp.mIncidentsBalance = dr.GetDecimal("INCIDENTSBAL");
						tmp.mCurrencyBalance = dr.GetDecimal("CURRENCYBAL");

						this.InnerList.Add(tmp);
					}
				}
				finally
				{
					// dr stays null if building or running the command throws, so it is closed
					// only when a reader was actually opened.
					if (dr != null)
						dr.Close();
				}
			}
		}
		#endregion
	}
}
