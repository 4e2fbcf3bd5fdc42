/*
 * Builds a read-only list of workorder service rows from one SQL query run through the CSLA data
 * portal. Each row becomes a WorkorderServiceListInfo struct. The static factory methods pack an
 * XML criteria string, an optional list of workorder IDs and a row limit into a private Criteria
 * object. DataPortal.Fetch passes that object to DataPortal_Fetch, which fills in the SQL
 * placeholders, adds either an ID filter or the XML grid criteria plus a region filter, and reads
 * every row into the inner list. The struct's attributes pair each public property with query
 * column names and a display type, and one relative-time formatter set up at construction serves
 * every row.
 */
using System;
using CSLA;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Text;

namespace GARRATO.GarroNex.BLL {
    [Serializable()]
    public class WorkorderServiceList: CSLA.ReadOnlyCollectionBase {
		/// <summary>
		/// Picked from the current user's language when the list is constructed, so every relative
		/// service date in this list uses that language's wording.
		/// </summary>
		private RelativeTimeFormatter rtfm;

		/// <summary>
		/// The factory methods reach this constructor either through the data portal or directly
		/// for an empty list; the formatter is fixed here, before any rows are read.
		/// </summary>
		protected WorkorderServiceList(){
			rtfm=RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
		}
		
		/// <summary>
		/// Positional access to the stored structs; an index outside the list fails in the
		/// underlying List rather than returning a default row.
		/// </summary>
		public WorkorderServiceListInfo this[int Item] {
			get {
				return (WorkorderServiceListInfo)List[Item];
			}
		}
		/// <summary>
		/// Scans every row and returns the display text of the first one whose workorder Guid
		/// matches, which is the service number as a string, for example "1042". With no match it
		/// returns "Missing: " plus the Guid instead of null.
		/// </summary>
		public string this[Guid ItemID] {
			get { 
				foreach(WorkorderServiceListInfo item in List)
				if(item.mWorkorder.Value == ItemID) return item.mWorkorder.Display;

				return "Missing: " + ItemID.ToString();
			}
		}
		
		/// <summary>
		/// Uses the struct's Equals overload, which compares only the workorder Guid, so any row
		/// for the same workorder counts as contained even if its other fields differ.
		/// </summary>
		public bool Contains(WorkorderServiceListInfo obj) {
			foreach(WorkorderServiceListInfo item in List)
				if(item.Equals(obj))
					return true;
			return false;
		}
        
        //REPORT TO USE FOR LIST PRINT
        public static string ReportKey { get { return "WorkorderServiceList"; } } // used for print preview	
        /// <summary>
        /// The detailed report key shares IDField with the plain list, so both reports identify
        /// rows by the same workorder property.
        /// </summary>
        public static string DetailedReportKey { get { return "WorkorderServiceDetailed"; } } // used for print preview	

        /// <summary>
        /// Static metadata describing the list's object type, record type and key column, read by
        /// code outside this class.
        /// </summary>
        public static RootObjectTypes BaseObjectType{ get{ return RootObjectTypes.WorkorderService; } } // picks report format
		public static System.Type ListRecordType{ get{ return typeof(WorkorderServiceListInfo); } }
        public string LocaleKey{ get{ return "WorkorderService.Label.List"; } }
        /// <summary>
        /// Names the property LT_O_Workorder, whose cell value is the workorder Guid read as
        /// aWorkorderID in the fetch.
        /// </summary>
        public static string IDField{ get { return "LT_O_Workorder"; } }
        public static string IDFieldDetailed { get { return IDField; } }
        [Serializable()]
        public struct WorkorderServiceListInfo {
            /// <summary>
            /// The first column gives the shown text and the second gives the ID; here the text is
            /// a service number, so CompareAs StringToInt32 lets it compare as a number rather than
            /// as a string.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Workorder, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }

            /// <summary>
            /// The display text is blank when the quote number comes back as zero, which is how the
            /// fetch treats workorders not made from a quote.
            /// </summary>
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aFromQuoteID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromQuoteID { get { return mFromQuoteID; } }

            /// <summary>
            /// Like the quote column, a zero preventive maintenance number is shown blank.
            /// </summary>
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aFromPMID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_Workorder_Label_FromPMID { get { return mFromPMID; } }

            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }

            [SqlColumnName("aHeadOffice.aName", "aClient.aHeadOfficeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
            public GridNameValueCellItem LT_O_HeadOffice { get { return mHeadOffice; } }

            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

            /// <summary>
            /// ColorField names the hidden ARGB property below, so the status cell can be coloured
            /// from that integer.
            /// </summary>
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderService.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }

            /// <summary>
            /// Filled from the status table's AARGB column; hidden because it only feeds the status
            /// cell's colour.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            /// <summary>
            /// Holds text the formatter built against one time taken at the start of the fetch, so
            /// it does not update while the list is held.
            /// </summary>
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_WorkorderService_Label_ServiceDateRelative { get {return mServiceDateRelative;}}
            /// <summary>
            /// Returns the SmartDate's DBValue, so an empty service date comes back as a database
            /// null rather than a DateTime.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderService_Label_ServiceDate { get { return mServiceDate.DBValue; } }



            [Display(DisplayType.Text)]
            public string LT_WorkorderService_Label_InvoiceNumber { get { return mInvoiceNumber; } }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Closed { get { return mClosed; } }

            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

            /// <summary>
            /// Not shown in the Lite view; uses the same DBValue pattern, so an empty date is a
            /// database null.
            /// </summary>
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_WorkorderService_Label_CloseByDate { get { return mCloseByDate.DBValue; } }

			//client contract
            [SqlColumnName("aContract.aName", "aClient.aContractID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Contract { get { return mContract; } }

            /// <summary>
            /// Read straight from the client row and passed through DBUtil.ToLocal like the other
            /// dates.
            /// </summary>
            [SqlColumnName("aClient.aContractExpires")]
            [Display(DisplayType.DateTime, ShowInLite = false)]
            public object LT_Client_Label_ContractExpires { get { return mContractExpires.DBValue; } }

            /// <summary>
            /// Bitmap bytes decoded from the signature code column by AySignature during the fetch.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public byte[] SignatureImage { get { return mSignatureImage; } }

            //signature source client capture date/time
            [Display(DisplayType.Hidden)]
            public SmartDate SignatureClientDate { get { return mSignatureClientDate; } }

            //signtature source host capture date/time
            [Display(DisplayType.Hidden)]
            public SmartDate SignatureHostDate { get { return mSignatureHostDate; } }


            /// <summary>
            /// The column name matches the ~AGE~ placeholder that DataPortal_Fetch replaces with a
            /// day-count CASE expression.
            /// </summary>
            [SqlColumnName("~AGE~")]
            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderService_Label_Age{ get {return mAge; }}

            [Display(DisplayType.Text)]
            public string LT_Address_Label_Postal { get { return mPhysicalPostalCode; } }

            /// <summary>
            /// Backing fields are internal so DataPortal_Fetch can fill them directly; the public
            /// properties only read them.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            internal GridNameValueCellItem mFromQuoteID;
            internal GridNameValueCellItem mFromPMID;
            internal GridNameValueCellItem mClient;
            internal GridNameValueCellItem mProject;
            internal GridNameValueCellItem mRegion;
            internal GridNameValueCellItem mStatus;
            /// <summary>
            /// Colour value of the status, paired with mStatus.
            /// </summary>
            internal int mStatusARGB;
            internal GridNameValueCellItem mCategory;
            internal string mInternalReferenceNumber;
            internal string mCustomerReferenceNumber;
            internal string mCustomerContactName;
            internal string mSummary;
            internal SmartDate mServiceDate;
            internal string mInvoiceNumber;
            internal bool mOnsite;
            internal bool mServiceCompleted;
            internal bool mClosed;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal SmartDate mCloseByDate;
            /// <summary>
            /// Built from mServiceDate during the fetch, so it must be set after mServiceDate.
            /// </summary>
            internal GridRelativeTimeCellItem mServiceDateRelative;
            internal GridNameValueCellItem mHeadOffice;
            internal int mAge;
            internal string mPhysicalPostalCode;

            internal GridNameValueCellItem mContract;
            internal SmartDate mContractExpires;

            /// <summary>
            /// Fields filled from one reused AySignature per row.
            /// </summary>
            internal byte[] mSignatureImage;
            internal SmartDate mSignatureClientDate;
            internal SmartDate mSignatureHostDate;
            /// <summary>
            /// Equality rests solely on the workorder Guid, which Contains relies on.
            /// </summary>
            public bool Equals(WorkorderServiceListInfo obj){
				return (mWorkorder.Value.Equals(obj.mWorkorder.Value));	
			}

        }
		
		/// <summary>
		/// Fetches with an explicit ID list. When IDList is not null, Filter is used only for sort
		/// order and the region filter is not added.
		/// </summary>
		internal static WorkorderServiceList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {

            // DataPortal.Fetch creates an instance and calls DataPortal_Fetch with this Criteria.
            return (WorkorderServiceList)DataPortal.Fetch(new Criteria(Filter, IDList,MaxRecords));
        }
        /// <summary>
        /// A MaxRecords of -1 removes the ~MAXRECS~ placeholder, so every matching row is returned.
        /// </summary>
        public static WorkorderServiceList GetList(string xmlCriteria)
        {

            // A null ID list sends the fetch down the XML criteria path with the region filter.
            return (WorkorderServiceList)DataPortal.Fetch(new Criteria(xmlCriteria, null,-1));
        }
        public static WorkorderServiceList GetList(string xmlCriteria, int MaxRecords)
        {

            // A positive MaxRecords becomes a TOP clause, for example 50 gives SELECT TOP 50.
            return (WorkorderServiceList)DataPortal.Fetch(new Criteria(xmlCriteria, null, MaxRecords));
        }
        //TABPAGE LIST FUNCTIONS
		public static WorkorderServiceList GetListForSingleItem(Guid WorkorderID){
			// Wraps one workorder Guid in a list so the ID-list path handles the single-item case.
			List<Guid> IDList=new List<Guid>();
			IDList.Add(WorkorderID);

			return GetListFromIDList(IDList);
		}
		//same as above, but for a list of workorders
		public static WorkorderServiceList GetListFromIDList(List<Guid> WorkorderIDList){
			//short circut and return empty collection if no valid filter values
			if(WorkorderIDList.Count==0) return new WorkorderServiceList();
			// Reached only with at least one ID: with none, the IN clause built in
			// DataPortal_Fetch would have nothing inside it. An empty XML string gives no extra
			// criteria, and -1 gives no row limit.
			return (WorkorderServiceList)DataPortal.Fetch(new Criteria("", WorkorderIDList,-1));
        }

        public static WorkorderServiceList GetEmptyList()
        {
            // Returns a list with no rows and runs no query.
            return new WorkorderServiceList();
        }
        /// <summary>
        /// Marked serializable so the data portal can pass it to DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Non-null selects the ID filter path; null selects the XML criteria path.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// Zero or less means no TOP clause.
            /// </summary>
            public int MaxRecords;

            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Builds the SQL text, picks a filter path from the criteria, then reads each row into a
        /// struct and adds it to the inner list.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
			// Age in days. A closed workorder counts from creation to last modification, and an
			// open one counts from creation to now. Example: created on the 1st and still open on
			// the 11th gives 10; if it was closed by an edit on the 5th, it gives 4.
			string ageCalc=" CASE AWORKORDER.ACLOSED "+
			" WHEN 1 THEN DATEDIFF(DAY,AWORKORDER.ACREATED, AWORKORDER.AMODIFIED)   "+
			" WHEN 0 THEN DATEDIFF(DAY, AWORKORDER.ACREATED, CURRENT_TIMESTAMP)  "+
			" END ";
			
			// Joins each workorder service row to its workorder and client and their lookups. Only
			// rows with workorder type 1 and a client address of type 2 pass the WHERE clause, and
			// a workorder with no service row is left out by the inner join. Extra conditions are
			// appended after the WHERE text.
			string sql="SELECT ~MAXRECS~ "+
			" aWorkorder.aID AS aWorkorderID, "+
			" aWorkorderService.aServiceNumber AS aWorkorderNumber, "+   
			" aContract.aName AS aContractName, "+   
			"ACLIENT.aContractExpires, "+   
			" ACLIENT.aContractID, "+   
			" aClient.aName AS aClientName, "+   
			" aClient.aID AS aClientID, "+   
			" aClient.aHeadOfficeID,  "+  
			" aHeadOffice.aName as aHeadOfficeName,  "+ 
			" aWorkorder.aInternalReferenceNumber, "+   
			" aWorkorder.aCustomerReferenceNumber, "+   
			" aProject.aName AS aProjectName, "+   
			" aProject.aID AS aProjectID, "+   
			" aRegion.aName AS aRegionName, "+   
			" aRegion.aID AS aRegionID, "+   
			" aWorkorderStatus.aName AS aWorkorderStatusName, "+   
			" aWorkorderStatus.aID AS aWorkorderStatusID, "+
			" aWorkorderStatus.AARGB, "+  
			" aWorkorderService.aServiceDate, "+   
			" aWorkorderService.aInvoiceNumber, "+  
			" AWORKORDERSERVICE.ASIGNATURE, "+ 
			" AWORKORDERSERVICE.ASIGNED, "+  
			" aWorkorder.aOnsite, "+   
			" aWorkorder.aClosed, "+
			" aWorkorder.aServiceCompleted, "+ 
			" aWorkorder.aCustomerContactName, "+   
			" aWorkorder.aSummary, "+   
			" aWorkorderCategory.aName AS aWorkorderCategoryName, "+   
			" aWorkorderCategory.aID AS aWorkorderCategoryID, "+
			" aWorkorder.aFromPMID, "+ 
			" aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, "+ 
			" aWorkorder.aFromQuoteID, "+
			" aWorkorderQuote.aQuoteNumber, "+
			" aWorkorderService.aCloseByDate, "+ 
			" aClient.aDispatchZoneID, "+ 
			" aDispatchZone.aName AS aDispatchZoneName, "+ 
			" aClient.aClientGroupID, "+ 
			" aClientGroup.aName AS aClientGroupName, "+ 
			" AADDRESS.APOSTAL, "+   " ~AGE~ AS AAGE "+
			" FROM  "+
			" ACLIENT "+ 
			" LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) "+ 
			" LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) "+ 
			" INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID) "+ 
			" LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) "+ 
			" LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) "+ 
			" LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID) "+ 
			" LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID) "+ 

" INNER JOIN AWORKORDERSERVICE ON (AWORKORDERSERVICE.AWORKORDERID=AWORKORDER.AID) "+ 


			" LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID) "+ 
			" LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) "+ 
			" LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) "+
			" LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID "+
			" LEFT OUTER JOIN AADDRESS ON ACLIENT.AID = AADDRESS.AROOTOBJECTID "+

			" WHERE (aWorkorder.aWorkorderType = 1) AND AADDRESS.AADDRESSTYPE=2 ";

			Criteria c=(Criteria)Criteria;
			// Replaces the row-limit placeholder before anything else is appended; 25 gives
			// "SELECT TOP 25", and 0 or -1 leaves plain SELECT.
			if(c.MaxRecords>0)
				sql=sql.Replace("~MAXRECS~","TOP " + c.MaxRecords.ToString());
			else
				sql=sql.Replace("~MAXRECS~","");
	
			//AddRegionFilter added whereever a list query is requested by not tab page queries so TYPE page type lists
			//are filtered by his ability to see regions
			GARRATO.Data.DBCommandWrapper cmd;
			
			// ID path: each Guid is written upper-case in braces inside quotes, giving a list like
			// '{GUID1}','{GUID2}'. This path adds no region filter, and only the sort order comes
			// from the XML.
			if(c.IDList!=null)
            {
                //Add target string IDs to criteria and sort
                StringBuilder sb=new StringBuilder();
                sb.Append(" AND (aWorkorder.aID in (");
				foreach(Guid g in c.IDList){
					sb.Append("'"); 
					sb.Append("{");
					sb.Append(g.ToString().ToUpperInvariant());
					sb.Append("}");
					sb.Append("',");
				}
				// Drops the trailing comma after the last quoted ID before the closing brackets.
				sb.Length--;
				sb.Append(")) ");
				
				// The sort order is appended after the IN clause so it comes last in the
				// statement.
				cmd=DBUtil.DB.GetSqlStringCommandWrapper(sql +  sb.ToString() +" "+ AyaBizUtils.GetGridSortOrderColumns(c.CriteriaXML));
			}else{
                //Add xml criteria and sort

                cmd=DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sql +AyaBizUtils.GetGridColumnCriteria(c.CriteriaXML,false) + " "+ AyaBizUtils.GetGridSortOrderColumns(c.CriteriaXML)));
            }

            // Substitutes the age expression into the final command text, so it works on either
            // path.
            cmd.Command.CommandText=cmd.Command.CommandText.Replace("~AGE~",ageCalc);
			
			CSLA.Data.SafeDataReader dr=null;
			// Taken once so every row's relative service date is measured against the same moment.
			DateTime now=DBUtil.CurrentWorkingDateTime;
			try{
				// SafeDataReader is used so that null values from the outer-joined tables are read
				// as empty or default values.
				dr=new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                // One signature decoder is reused for all rows and cleared before each one, so a
                // row without a signature does not keep the previous row's values.
                AySignature sig = new AySignature();
				while(dr.Read())
				{
					WorkorderServiceListInfo item=new WorkorderServiceListInfo();
					// The service number becomes the display text, and the workorder Guid becomes
					// the value used by the Guid indexer and Equals.
					item.mWorkorder=new GridNameValueCellItem(dr.GetGuid("aWorkorderID"),dr.GetInt32("aWorkorderNumber").ToString(),RootObjectTypes.Workorder);
					// A zero quote number, as for a workorder not made from a quote, becomes a
					// blank display instead of "0".
					item.mFromQuoteID=new GridNameValueCellItem(dr.GetGuid("aFromQuoteID"),dr.GetInt32("aQuoteNumber")==0?"":dr.GetInt32("aQuoteNumber").ToString(),RootObjectTypes.WorkorderQuote);
					item.mFromPMID=new GridNameValueCellItem(dr.GetGuid("aFromPMID"),dr.GetInt32("aPreventiveMaintenanceNumber")==0?"":dr.GetInt32("aPreventiveMaintenanceNumber").ToString(),RootObjectTypes.WorkorderPreventiveMaintenance);
                    item.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                    // Every date read here goes through DBUtil.ToLocal before it is stored.
                    item.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
                    item.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    item.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aHeadOfficeID"), dr.GetString("aHeadOfficeName"), RootObjectTypes.HeadOffice);
                    item.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"),dr.GetString("aProjectName"),RootObjectTypes.Project);
					item.mRegion=new GridNameValueCellItem(dr.GetGuid("aRegionID"),dr.GetString("aRegionName"),RootObjectTypes.Region);
					item.mStatus=new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"),dr.GetString("aWorkorderStatusName"),RootObjectTypes.WorkorderStatus);
					item.mCategory=new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"),dr.GetString("aWorkorderCategoryName"),RootObjectTypes.WorkorderCategory);
					item.mStatusARGB=dr.GetInt32("AARGB");
					item.mInternalReferenceNumber=dr.GetString("aInternalReferenceNumber");
					item.mCustomerReferenceNumber=dr.GetString("aCustomerReferenceNumber");
					item.mCustomerContactName=dr.GetString("aCustomerContactName");
					item.mSummary=dr.GetString("aSummary");
					item.mServiceDate=DBUtil.ToLocal(dr.GetSmartDate("aServiceDate"));
					// Uses the converted service date and the single captured time, so a service
					// dated three days before now gets the formatter's three-days-ago text.
					item.mServiceDateRelative=new GridRelativeTimeCellItem(rtfm.Format(now,item.mServiceDate));
					item.mInvoiceNumber=dr.GetString("aInvoiceNumber");
					item.mOnsite=dr.GetBoolean("aOnsite");
					item.mClosed=dr.GetBoolean("aClosed");
					item.mServiceCompleted=dr.GetBoolean("aServiceCompleted");
					item.mDispatchZone=new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"),dr.GetString("aDispatchZoneName"),RootObjectTypes.DispatchZone);
					item.mClientGroup=new GridNameValueCellItem(dr.GetGuid("aClientGroupID"),dr.GetString("aClientGroupName"),RootObjectTypes.ClientGroup);
					item.mCloseByDate=DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));
					
					//signature fields
					sig.Clear();
                    // The stored signature code is decoded by AySignature into a client capture
                    // time and a bitmap, while the host capture time comes from the ASIGNED
                    // column.
                    sig.SignatureCode = dr.GetString("ASIGNATURE");
                    item.mSignatureHostDate = DBUtil.ToLocal(dr.GetSmartDate("ASIGNED"));
                    item.mSignatureClientDate=new SmartDate(sig.ClientCapturedDateTime);
                    item.mSignatureImage = sig.SignatureBitmapAsByteArray;

                    // The age computed by the CASE expression, read from its AAGE alias.
                    item.mAge = dr.GetInt32("AAGE");

                    item.mPhysicalPostalCode = dr.GetString("APOSTAL");

                    // Rows are added straight to InnerList, not through the list's public
                    // interface.
                    InnerList.Add(item);
				}	
				
			}
			finally{
				// The reader is closed even when reading or decoding a row throws, so the
				// connection behind it is released.
				if(dr!=null)dr.Close();
			}
        }
    }
}
