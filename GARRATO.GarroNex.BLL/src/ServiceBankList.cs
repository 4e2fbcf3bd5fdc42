/*
 * Read-only list of the service bank entries that apply to one root object, loaded through the
 * CSLA DataPortal. GetList packs the owner type, owner ID and grid criteria XML into a Criteria
 * object. DataPortal_Fetch then runs one query with the grid filter and sort appended, and turns
 * each row into a ServiceBankListInfo struct. For each row it builds a source cell that names the
 * record that produced the entry. Labor and travel sources are resolved to their workorder number,
 * which is cached per fetch. The indexers and Contains scan the loaded rows linearly.
 */
using System;
 using System.Collections.Generic;
 using System.Text;

 using System.Data;
 using System.Security;

 namespace GARRATO.GarroNex.BLL
 { 
   [Serializable()]
	public class ServiceBankList : CSLA.ReadOnlyCollectionBase
	{
     
     /// <summary>
     /// One row of the list. The fields are internal so DataPortal_Fetch can fill them directly,
     /// and the public read-only properties exist for grid binding.
     /// </summary>
     [Serializable()]
     public struct ServiceBankListInfo
     {
        #region Fields   
        internal Guid mID;
        /// <summary>
        /// ID, display text and root type of the entry's source. Left at its default when the
        /// source type is not labor, travel or service bank.
        /// </summary>
        internal GridNameValueCellItem mSource;
        internal CSLA.SmartDate mCreated;
        internal string mCreator;
        internal string mDescription;
        internal CSLA.SmartDate mEffectiveDate;
        internal decimal mIncidents;
        internal decimal mIncidentsBalance;
        internal decimal mCurrency;
        internal decimal mCurrencyBalance;
        internal decimal mHours;
        internal decimal mHoursBalance;
       	#endregion
        #region local properties for binding
        public Guid LT_ServiceBank_Label_ID
        {
          get{return mID;}
        }
        /// <summary>
        /// Maps this column to both the source type and source ID SQL columns, using the
        /// two-argument SqlColumnNameAttribute constructor.
        /// </summary>
        [SqlColumnName("aServiceBank.aSourceRootObjectType", "aServiceBank.aSourceRootObjectID")]
        public GridNameValueCellItem LT_ServiceBank_Label_SourceRootObjectType
        {
          get{return mSource;}
        }
        public object LT_ServiceBank_Label_Created
        {
          // Returns the SmartDate's DBValue typed as object, so an empty date is exposed as a
          // database null rather than a date.
          get{return mCreated.DBValue;}
        }
        public string LT_ServiceBank_Label_Creator
        {
          get{return mCreator;}
        }
        public string LT_ServiceBank_Label_Description
        {
          get{return mDescription;}
        }
        public object LT_ServiceBank_Label_EffectiveDate
        {
          get{return mEffectiveDate.DBValue;}
        }
        public decimal LT_ServiceBank_Label_Incidents
        {
          get{return mIncidents;}
        }
        public decimal LT_ServiceBank_Label_IncidentsBalance
        {
          get{return mIncidentsBalance;}
        }
        public decimal LT_ServiceBank_Label_Currency
        {
          get{return mCurrency;}
        }
        public decimal LT_ServiceBank_Label_CurrencyBalance
        {
          get{return mCurrencyBalance;}
        }
        public decimal LT_ServiceBank_Label_Hours
        {
          get{return mHours;}
        }
        public decimal LT_ServiceBank_Label_HoursBalance
        {
          get{return mHoursBalance;}
        }
        #endregion
        #region Comparison
     	/// <summary>
     	/// Rows are equal when their IDs match; all other fields are ignored. Contains relies on
     	/// this.
     	/// </summary>
     	public bool Equals(ServiceBankListInfo obj)
     	{
     		return  mID.Equals(obj.mID);
     	}
        #endregion //Comparison
     }//struct
     
     #region Properties
  public static string ReportKey
  {
    get { return "ServiceBank"; }
  } 
     #endregion

     #region Constructor
           /// <summary>
           /// Protected so lists come only from GetList, which fetches through the DataPortal, or
           /// GetEmptyList.
           /// </summary>
           protected ServiceBankList() { }// force use of factory methods
     #endregion
     
     #region Comparison Members
     public ServiceBankListInfo this[int Item] 
     {
      get {return (ServiceBankListInfo)List[Item];}
     }
     /// <summary>
     /// Looks up a row's description by ID. It returns the first match, or the text "Missing: "
     /// followed by the ID when no row matches, rather than null or an exception.
     /// </summary>
     public string this[Guid ItemID]
     {
      get{ 
          foreach(ServiceBankListInfo rtLoop in List)
          {
            if(rtLoop.mID == ItemID)
            {
              return rtLoop.mDescription;
            }
          }
          return "Missing: " + ItemID.ToString();
         
         }
     }
     /// <summary>
     /// Linear scan using the struct's Equals, so a match means same ID.
     /// </summary>
     public bool Contains(ServiceBankListInfo obj)
     {
        foreach(ServiceBankListInfo rtLoop in List)
        {
          if(rtLoop.Equals(obj))
          {
            return true;
          }
        }
        return false;
     }
     #endregion
     #region Factory Methods
     /// <summary>
     /// ObjectType and ObjectID select the owner whose entries are listed; xmlCriteria adds the
     /// grid's column filter and sort order.
     /// </summary>
     public static ServiceBankList GetList(RootObjectTypes ObjectType, Guid ObjectID, string xmlCriteria)
     {
      return (ServiceBankList)CSLA.DataPortal.Fetch(new Criteria(ObjectType, ObjectID, xmlCriteria));
     }
     /// <summary>
     /// Returns a list with no rows and makes no database call.
     /// </summary>
     public static ServiceBankList GetEmptyList(){return new ServiceBankList();}
      #endregion
     #region DataPortal
     [Serializable()]
     private class Criteria
     {
      public RootObjectTypes ObjectType;
      public Guid ObjectID;
      public string CriteriaXML;
      public
      Criteria(RootObjectTypes _ObjectType, Guid _ObjectID, string _CriteriaXML)
      {
         ObjectType = _ObjectType; 
         ObjectID = _ObjectID;
         CriteriaXML = _CriteriaXML;
      }
     }
     /// <summary>
     /// Runs on the DataPortal side. It builds the SQL, reads every row and adds it to InnerList.
     /// The reader is closed in the finally block even if a row fails to load.
     /// </summary>
     protected override void DataPortal_Fetch(object Criteria)
     {
        Criteria crit = (Criteria)Criteria;
        
        CSLA.Data.SafeDataReader dr = null;
        try
        {

      // The left outer join to AUSER keeps entries whose creator has no user row. The filter and
      // sort text from AyaBizUtils is concatenated directly after the owner conditions.
      GARRATO.Data.DBCommandWrapper cmdWrapper =  DBUtil.DB.GetSqlStringCommandWrapper(
     @"SELECT           aServiceBank.aCreated , aServiceBank.aDescription, aServiceBank.aSourceRootObjectType, aServiceBank.aSourceRootObjectID, aServiceBank.aEffectiveDate, aServiceBank.aIncidents, aServiceBank.aIncidentsBalance, aServiceBank.aCurrency, aServiceBank.aCurrencyBalance, aServiceBank.aHours, aServiceBank.aHoursBalance, aUser.aInitials AS aCreatorInitials, aServiceBank.aID 
           FROM              ASERVICEBANK 
           LEFT OUTER JOIN   AUSER ON (ASERVICEBANK.ACREATOR=AUSER.AID) 
           WHERE             (AAPPLIESTOROOTOBJECTTYPE = @RootObjectType )
           AND               (AAPPLIESTOROOTOBJECTID = @RootObjectID) " + 
           

//swap in list criteria and sort order
 AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " +
 AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)
);


// The owner type is sent as a 16-bit integer, matching how aSourceRootObjectType is read back with
// GetInt16.
cmdWrapper.AddInParameter("@RootObjectType", DbType.Int16, (int)crit.ObjectType);
cmdWrapper.AddInParameter("@RootObjectID", DbType.Guid, crit.ObjectID);
     	dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(cmdWrapper));
 
 // Cache of workorder ID to workorder number for this fetch only. If many entries come from the
 // same workorder, its description is fetched once.
 Dictionary<Guid, string> WonIDs = new Dictionary<Guid, string>();

// Localized strings are read once before the loop instead of once per row.
string DeletedItemText = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Deleted");
string TypePrefixWorkorder = LocalizedTextTable.GetLocalizedTextDirect("O.Workorder");
string TypePrefixServiceBank = LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank");
        while (dr.Read())
        {
          // Instance data fetch from list
          ServiceBankListInfo inf = new ServiceBankListInfo();
          
           RootObjectTypes rt = (RootObjectTypes)dr.GetInt16("aSourceRootObjectType");
           Guid SourceID = dr.GetGuid("aSourceRootObjectID");
           string SourceText = "";
           
           // Labor and travel entries point at a workorder item, so the owning workorder is looked
           // up to label the source.
           if(rt == RootObjectTypes.WorkorderItemLabor || rt == RootObjectTypes.WorkorderItemTravel)
            {
              //Retrieve the winning workorderID for that labor/service rate
              Guid WorkorderID = WorkorderIDFetcher.GetWorkorderByRelative(rt, SourceID);
              // An empty workorder ID means the source no longer resolves. The cell shows the
              // deleted text and its ID is cleared to Guid.Empty.
              if(WorkorderID == Guid.Empty)
              {
                //the source was removed and ID is bad, indicate this
                SourceText = DeletedItemText;
                SourceID = Guid.Empty;
              }
              else
              {
                if(!WonIDs.ContainsKey(WorkorderID))
                {
                  //Not in hash already, so fetch it from the DB
                  WonIDs.Add(WorkorderID, WorkorderDescriptionFetcher.GetItem(WorkorderID).WorkorderNumber); 
                }
                // With prefix text P and workorder number N, the label becomes "P - N".
                SourceText = TypePrefixWorkorder + " - " + WonIDs[WorkorderID] ;
              }
              inf.mSource = new GridNameValueCellItem(SourceID, SourceText, rt);
            }
           else if(rt == RootObjectTypes.ServiceBank)
             {
               // Entries sourced from another service bank show only the type prefix, with no
               // number.
               inf.mSource = new GridNameValueCellItem(SourceID, TypePrefixServiceBank, rt);
             }
          
          
        // Both dates are stored converted to local time through DBUtil.ToLocal.
        inf.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
        // Comes from the left-joined user row. SafeDataReader returns an empty string when there
        // is no matching user.
        inf.mCreator = dr.GetString(  "aCreatorInitials");
        inf.mCurrency = dr.GetDecimal(  "aCurrency");
        inf.mCurrencyBalance = dr.GetDecimal(  "aCurrencyBalance");
        inf.mEffectiveDate = DBUtil.ToLocal(dr.GetSmartDate("aEffectiveDate"));
        inf.mHours = dr.GetDecimal(  "aHours");
        inf.mHoursBalance = dr.GetDecimal(  "aHoursBalance");
        inf.mID = dr.GetGuid(  "aID");
        inf.mIncidents = dr.GetDecimal(  "aIncidents");
        inf.mIncidentsBalance = dr.GetDecimal(  "aIncidentsBalance");

        inf.mDescription = dr.GetString(  "aDescription");

         
    
        
           // ServiceBankListInfo is a struct, so a copy of the filled value is stored in the list.
           InnerList.Add(inf);
        } // dr.Read

       
        }
        finally
        {
          if (dr != null)
            dr.Close();
        }
     }
	 #endregion DataPortal
	}


	
} //namespace
