/*
 * Loads a read-only list of workorder service rows for a grid and exposes lookups over it. GetList
 * packs its arguments into a Criteria object and calls CSLA.DataPortal.Fetch, which runs
 * DataPortal_Fetch on this list. DataPortal_Fetch builds one SQL statement from a template with
 * ~MAXRECS~ and ~AGE~ placeholders, appends the grid's filter and sort text, and reads each row
 * into a WorkorderServiceListRIInfo struct. When a unit is given, rows are also filtered in code
 * against that unit. The relative-time formatter picked in the constructor is shared by every row
 * built during the fetch.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data.Common;
using System.Data;
using System.Collections.Generic;
using System.Reflection;

namespace GARRATO.GarroNex.BLL
{
	 /// <summary>
	 /// Serializable read-only collection of WorkorderServiceListRIInfo structs; instances come
	 /// from the GetList factory, since the constructor is protected.
	 /// </summary>
	 [Serializable()] 
	public class WorkorderServiceListRI : ReadOnlyCollectionBase
	{
		/// <summary>
		/// Formatter for the current user's language, set in the constructor and used by
		/// DataPortal_Fetch to turn each service date into relative text against one shared "now".
		/// </summary>
		RelativeTimeFormatter rtfm;

		///<summary>結果リストから目的のオブジェクトを取得</summary> 
		public WorkorderServiceListRIInfo this[int Item]
		{
			get
			{
				// Casts the stored item back to the struct; an index outside the list throws
				// rather than returning a default.
				return (WorkorderServiceListRIInfo)List[Item];
			}
		}

		/// <summary>
		/// コ-ンストラクタは、ファクトリメソッドからのみ呼ばれるようにします。
		/// </summary>
		protected WorkorderServiceListRI()
		{
			// The language is read once at construction, so every row in this list uses the
			// language that was current when the list was created.
			rtfm = RelativeTimeFormatter.GetItem(BLL.User.CurrentUserLanguage);
			/* force use of factory methods */
		}

		/// <summary>キー値を指定して、文字列を取得する</summary>
		/// <remarks>1:1</remarks>
		public string this[Guid ItemID]
		{
			get
			{
				// Linear scan that compares the workorder id of each row; if several service rows
				// share one workorder, the first one in list order supplies the text.
				foreach (WorkorderServiceListRIInfo Item in List)
				{
                    if (Item.mWorkorder.Value == ItemID)
                    {
                        return Item.mWorkorder.Display;
                    }
                }
                // An unknown id gives readable text instead of null or an exception, e.g.
                // Guid.Empty yields "Missing: 00000000-0000-0000-0000-000000000000".
                return "Missing: " + ItemID.ToString();
			}
		}



		/// <summary>比較する</summary>
		public bool Contains(WorkorderServiceListRIInfo obj)
		{
			// Uses the struct's own Equals, which compares only workorder ids, so any row with the
			// same workorder counts as contained even if other fields differ.
			foreach (WorkorderServiceListRIInfo Item in List)
			{
				if (Item.Equals(obj))
				{
					return true;
				}
			}

			return false;
		}

        //////////////////////
        //Info rec for this type of list
        [Serializable()] 
        public struct WorkorderServiceListRIInfo
        {

            


            /// <summary>
            /// Value holds the workorder aID and Display holds the service number as text; the
            /// CompareAs setting StringToInt32 matches that text being an Int32 turned into a
            /// string in DataPortal_Fetch.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_Workorder
            {
                get { return mWorkorder; }
            }

            /// <summary>
            /// Display is an empty string when the quote number read is 0, so workorders not made
            /// from a quote show a blank button label.
            /// </summary>
            internal GridNameValueCellItem mFromQuoteID;
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromQuoteID
            {
                get { return mFromQuoteID; }
            }

            /// <summary>
            /// Same rule as the quote column: a preventive maintenance number of 0 becomes an empty
            /// display string.
            /// </summary>
            internal GridNameValueCellItem mFromPMID;
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromPMID
            {
                get { return mFromPMID; }
            }

            /// <summary>
            /// Built from the client's id and name, which come through the inner join from the
            /// workorder to its client.
            /// </summary>
            internal GridNameValueCellItem mClient;
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client
            {
                get { return mClient; }
            }

            internal GridNameValueCellItem mHeadOffice;
            [SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
            public GridNameValueCellItem LT_O_HeadOffice
            {
                get { return mHeadOffice; }
            }

            internal GridNameValueCellItem mProject;
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project
            {
                get { return mProject; }
            }

            internal GridNameValueCellItem mRegion;
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return mRegion; }
            }

            /// <summary>
            /// Status button; its Display attribute names LT_WorkorderStatus_Label_ARGB as
            /// ColorField, so that string must match the property name below exactly.
            /// </summary>
            internal GridNameValueCellItem mStatus;
			/// <summary>
			/// Status colour as an ARGB integer read from the AARGB column.
			/// </summary>
			internal int mStatusARGB;
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
			[Display(DisplayType.Button,RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus
            {
                get { return mStatus; }
            }

            /// <summary>
            /// Hidden column that exists only so the status column can read its colour through
            /// ColorField.
            /// </summary>
            [Display(DisplayType.Hidden)]
			public int LT_WorkorderStatus_Label_ARGB
			{
				get { return mStatusARGB; }
			}

            internal GridNameValueCellItem mCategory;
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory
            {
                get { return mCategory; }
            }

            internal string mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber
            {
                get { return mInternalReferenceNumber; }
            }

            internal string mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber
            {
                get { return mCustomerReferenceNumber; }
            }

            internal string mCustomerContactName;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName
            {
                get { return mCustomerContactName; }
            }

            internal string mSummary;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary
            {
                get { return mSummary; }
            }

            /// <summary>
            /// Service date already converted with DBUtil.ToLocal; the relative cell item below is
            /// derived from this local value.
            /// </summary>
            internal SmartDate mServiceDate;
            internal GridRelativeTimeCellItem mServiceDateRelative;

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative
            {
                get { return mServiceDateRelative; }
            }

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderService_Label_ServiceDate
            {
                // Returns object because SmartDate.DBValue in CSLA gives DBNull for an empty date
                // rather than a DateTime.
                get { return mServiceDate.DBValue; }
            }

            internal string mInvoiceNumber;
            [Display(DisplayType.Text)]
            public string LT_WorkorderService_Label_InvoiceNumber
            {
                get { return mInvoiceNumber; }
            }

            internal bool mOnsite;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite
            {
                get { return mOnsite; }
            }

            internal bool mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted
            {
                get { return mServiceCompleted; }
            }

            internal bool mClosed;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Closed
            {
                get { return mClosed; }
            }

            internal GridNameValueCellItem mClientGroup;
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup
            {
                get { return mClientGroup; }
            }

            internal GridNameValueCellItem mDispatchZone;
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone
            {
                get { return mDispatchZone; }
            }

            internal SmartDate mCloseByDate;

            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_WorkorderService_Label_CloseByDate
            {
                // Close-by date, converted to local time in DataPortal_Fetch and hidden from the
                // lite view through ShowInLite = false.
                get { return mCloseByDate.DBValue; }
            }



            /// <summary>
            /// Age in days from the ~AGE~ SQL expression: a closed workorder counts days from
            /// created to modified, an open one from created to now. Example: created 12 days ago,
            /// closed 4 days after creation, gives 4; if still open, gives 12.
            /// </summary>
            internal int mAge;
            [SqlColumnName("~AGE~")]
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderService_Label_Age
            {
                get
                {
                    return mAge;
                }
            }


            internal string mPhysicalPostalCode;
            [Display(DisplayType.Text)]
            public string LT_Address_Label_Postal
            {
                // Postal code from the client's address row of address type 2, the only type the
                // WHERE clause keeps.
                get { return mPhysicalPostalCode; }
            }



            internal GridNameValueCellItem mContract;
            /// <summary>
            /// Contract is joined through the client's aContractID, so the contract shown is the
            /// client's, not one stored on the workorder.
            /// </summary>
            [SqlColumnName("aContract.aName", "aClient.aContractID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Contract
            {
                get { return mContract; }
            }

            internal SmartDate mContractExpires;
            [SqlColumnName("aClient.aContractExpires")]
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_Client_Label_ContractExpires
            {
                get { return mContractExpires.DBValue; }
            }

           


            //SIGNATURE
            //NOTE: Note that these fields are all null if no signature exists
            internal byte[] mSignatureImage;
            /// <summary>
            /// Signature fields are hidden grid columns, filled per row from the AySignature object
            /// decoded from the ASIGNATURE text.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public byte[] SignatureImage
            {
                get { return mSignatureImage; }
            }
            /// <summary>
            /// Client-side capture time taken from the signature data itself, so it is not passed
            /// through DBUtil.ToLocal.
            /// </summary>
            internal SmartDate mSignatureClientDate;
            [Display(DisplayType.Hidden)]
            public SmartDate SignatureClientDate
            {
                get { return mSignatureClientDate; }
            }
            /// <summary>
            /// Host time from the ASIGNED column, converted to local time like the other table
            /// dates.
            /// </summary>
            internal SmartDate mSignatureHostDate;
            [Display(DisplayType.Hidden)]
            public SmartDate SignatureHostDate
            {
                get { return mSignatureHostDate; }
            }



            /// <summary>
            /// Equality by workorder id alone; Contains relies on this, so two service rows of one
            /// workorder compare equal.
            /// </summary>
            public bool Equals(WorkorderServiceListRIInfo obj)
            {
                return (mWorkorder.Value.Equals(obj.mWorkorder.Value));
            }

        }//eoc WorkorderServiceListRIInfo




		/// <summary>
		/// Fixed key identifying this list's report layout.
		/// </summary>
		public static string ReportKey
		{ 
			get
			{
				return "WorkorderServiceListRI"; 
			} 
		}

        /// <summary>
        /// Key for the detailed report variant; it shares the same id column through
        /// IDFieldDetailed.
        /// </summary>
        public static string DetailedReportKey
        {
            get
            {
                return "WorkorderServiceDetailed"; 
            }
        }

		public static RootObjectTypes BaseObjectType
		{
			// The root object type this list's rows represent, distinct from the Workorder type
			// used for the id column's button.
			get { return RootObjectTypes.WorkorderService; }
		}

		//typeOf listRecord
		public static System.Type ListRecordType
		{
			// Exposes the row struct type, whose properties carry the SqlColumnName and Display
			// attributes describing the grid columns.
			get { return typeof(WorkorderServiceListRIInfo); }
		}

		public string LocaleKey
		{ 
			// Unlike the other keys this is an instance property, so it needs a list object to
			// read.
			get { return "WorkorderService.Label.List"; } 
		}




		public static string IDField
		{
			get
			{
				// Must equal the name of the id property, LT_O_Workorder; renaming that property
				// without changing this string breaks the match.
				return "LT_O_Workorder";
			}
		}
		public static string IDFieldDetailed
		{
			get
			{
				// The detailed report uses the same id column as the plain list.
				return IDField;
			}
		}

		public static WorkorderServiceListRI GetList(string xmlCriteria,Guid UnitID, int MaxRecords)
		{
			// UnitID of Guid.Empty means no unit filter, and MaxRecords of 0 or less means no row
			// cap; both are handled in DataPortal_Fetch.
			return (WorkorderServiceListRI)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, UnitID,MaxRecords));
		}

		/// <summary>
		/// Serializable argument bag carried through the DataPortal to DataPortal_Fetch.
		/// </summary>
		[Serializable()] 
		class Criteria
		{
			public Guid UnitID;
			public string CriteriaXML;
			public int MaxRecords;
			public Criteria(string _CriteriaXML, Guid _UnitID, int _MaxRecords)
			{
				CriteriaXML = _CriteriaXML;
				UnitID = _UnitID;
				MaxRecords = _MaxRecords;
			}
		}

		//Data access
        protected override void DataPortal_Fetch(object Criteria)
        {
			// Day-count expression substituted for ~AGE~ after the command text is built; it uses
			// SQL Server DATEDIFF and CURRENT_TIMESTAMP.
			string AGE = " CASE AWORKORDER.ACLOSED  WHEN 1 THEN DATEDIFF(DAY,AWORKORDER.ACREATED, AWORKORDER.AMODIFIED)   WHEN 0 THEN DATEDIFF(DAY, AWORKORDER.ACREATED, CURRENT_TIMESTAMP)  END ";

			// The DataPortal passes the criteria as object, so it is cast back to the Criteria
			// type built by GetList.
			Criteria crit = (Criteria)Criteria;

			//Get a date time in the same TZ as the 
			DateTime NowInTz = DBUtil.CurrentWorkingDateTime;

			// Inner joins keep only clients that have workorders with service records; the WHERE
			// clause keeps workorder type 1 and only rows joined to an address of type 2, giving
			// one row per such address.
			string q =
@"SELECT ~MAXRECS~ 

		aWorkorder.aID AS aWorkorderID,
		aWorkorderService.aServiceNumber AS aWorkorderNumber, 
		aContract.aName AS aContractName,
		ACLIENT.aContractExpires,
		ACLIENT.aContractID,
		aClient.aName AS aClientName,
		aClient.aID AS aClientID,
		aClient.aHeadOfficeID,
		aHeadOffice.aName as aHeadOfficeName,
		aWorkorder.aInternalReferenceNumber, 
		aWorkorder.aCustomerReferenceNumber,
		aProject.aName AS aProjectName,
		aProject.aID AS aProjectID,
		aRegion.aName AS aRegionName,
		aRegion.aID AS aRegionID,
		aWorkorderStatus.aName AS aWorkorderStatusName,
		aWorkorderStatus.aID AS aWorkorderStatusID,
		aWorkorderStatus.AARGB, 
		aWorkorderService.aServiceDate,
		aWorkorderService.aInvoiceNumber, 
		AWORKORDERSERVICE.ASIGNATURE,
		AWORKORDERSERVICE.ASIGNED,
		aWorkorder.aOnsite, 
		aWorkorder.aClosed,
		aWorkorder.aServiceCompleted, 
		aWorkorder.aCustomerContactName,
		aWorkorder.aSummary, 
		aWorkorderCategory.aName AS aWorkorderCategoryName,
		aWorkorderCategory.aID AS aWorkorderCategoryID,
		aWorkorder.aFromPMID, 
		aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, 
		aWorkorder.aFromQuoteID,
		aWorkorderQuote.aQuoteNumber,
		aWorkorderService.aCloseByDate, 
		aClient.aDispatchZoneID, 
		aDispatchZone.aName AS aDispatchZoneName,
		aClient.aClientGroupID, 
		aClientGroup.aName AS aClientGroupName, 
		AADDRESS.APOSTAL, ~AGE~ AS AAGE " +
	
"FROM ACLIENT " +
		"LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
		"LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
		"INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID) " +
		"LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
		"LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
		"LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID) " +
		"LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID) " +
		"INNER JOIN AWORKORDERSERVICE ON (AWORKORDERSERVICE.AWORKORDERID=AWORKORDER.AID) " +
		"LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID) " +
		"LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) " +
		"LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) " +
		"LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +
		"LEFT OUTER JOIN AADDRESS ON ACLIENT.AID = AADDRESS.AROOTOBJECTID " +
		"WHERE (aWorkorder.aWorkorderType = 1) AND AADDRESS.AADDRESSTYPE=2 ";

			//Only return a max of so many recs?
			if (crit.MaxRecords > 0 && crit.UnitID == Guid.Empty)
			{
				// TOP is used only without a unit filter, because that filter runs in code after
				// rows are read. With MaxRecords 50 and a unit given, no TOP is sent and the read
				// loop stops after 50 kept rows instead.
				q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
			}
			else
			{
				// The placeholder must be removed even with no cap, or the literal token would
				// remain in the SQL.
				q = q.Replace("~MAXRECS~", "");
			}

            // Order matters: base query, then grid criteria, then sort columns, and the whole
            // text, with ~AGE~ still in it, goes through DBUtil.AddRegionFilter.
            DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));

			// Replacing here, after the criteria and sort text have been appended, also covers any
			// ~AGE~ token that text contains.
			cm.Command.CommandText = cm.Command.CommandText.Replace("~AGE~", AGE); //need to more precisely specify due to til command verbage appended and this avoids the table / command confusion

            // The using block disposes the reader when the loop ends or breaks early on the cap.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
			{
				// One AySignature object is reused for every row, which is why it is cleared
				// before each row's code is set.
				AySignature assignature = new AySignature();
				while (dr.Read())
				{
					WorkorderServiceListRIInfo rec = new WorkorderServiceListRIInfo();

		
					// The workorder cell is built before the unit check because that check needs
					// the workorder id; rows that fail it are read but never added.
					rec.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aWorkorderNumber").ToString(), RootObjectTypes.Workorder);

					//add recs wherein specified unit IS in unitpicklist for this wo or unit wasn't specified
					if ((crit.UnitID != Guid.Empty && UnitPickList.GetListByWorkorder(rec.mWorkorder.Value).Contains(crit.UnitID)) || crit.UnitID == Guid.Empty)
					{
						// The quote id is always stored; only the label is blanked when the number
						// is 0.
						rec.mFromQuoteID = new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"),
							dr.GetInt32("aQuoteNumber")==0 ? "" : dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.WorkorderQuote);

						rec.mFromPMID = new GridNameValueCellItem(dr.GetGuid("aFromPMID"), 
							dr.GetInt32("aPreventiveMaintenanceNumber") ==0 ? "" : dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.WorkorderPreventiveMaintenance);

						rec.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
						// Contract expiry goes through DBUtil.ToLocal like the other table dates.
						rec.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
						rec.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
						rec.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
						rec.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
						rec.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
						rec.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
						rec.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
						// Stored separately so the hidden ARGB column can supply the status
						// colour.
						rec.mStatusARGB = dr.GetInt32("AARGB");
						rec.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
						rec.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
						rec.mCustomerContactName = dr.GetString("aCustomerContactName");
						rec.mSummary = dr.GetString("aSummary");
						rec.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
						// Every row is formatted against the same NowInTz, read once before the
						// query, so relative texts stay consistent within one fetch.
						rec.mServiceDateRelative = new GridRelativeTimeCellItem(rtfm.Format(NowInTz, rec.mServiceDate));
						rec.mInvoiceNumber = dr.GetString("aInvoiceNumber");
						rec.mOnsite = dr.GetBoolean("aOnsite");
						rec.mClosed = dr.GetBoolean("aClosed");
						rec.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
						rec.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
						rec.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
						rec.mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));

                        //Signature related
                        assignature.Clear();

                        // Setting the code fills the signature object, from which the client date
                        // and image below are read.
                        assignature.SignatureCode = dr.GetString("ASIGNATURE");
                        rec.mSignatureHostDate = DBUtil.ToLocal(dr.GetSmartDate("ASIGNED"));

                        //Signature client date is read from the XML and NOT the table, so we don't do a conversion here ToLocal
                        rec.mSignatureClientDate = new SmartDate(assignature.ClientCapturedDateTime);
                        //Signature image
                        rec.mSignatureImage = assignature.SignatureBitmapAsByteArray;

                        // AAGE is the alias of the substituted ~AGE~ expression in the select
                        // list.
                        rec.mAge = dr.GetInt32("AAGE");
                        // APOSTAL comes from the type 2 address joined on the client id.
                        rec.mPhysicalPostalCode = dr.GetString("APOSTAL");

						// Added only after passing the unit check, so the count below counts kept
						// rows, not rows read.
						base.InnerList.Add(rec);
						// The cap counts kept rows: with MaxRecords 3 and a unit filter, reading
						// stops as soon as the third matching row is added.
						if (crit.MaxRecords > 0 && base.InnerList.Count >= crit.MaxRecords)
							break;
					}//end unitpicklist check

				}//end while
			}//end using

        }//eof datafetch

    }//EOC

}//eons
