/*
 * Loads a read-only list of service bank entries that apply to one object, newest first and
 * optionally capped in count, for display in a grid. GetList wraps the object id and cap in a
 * Criteria and sends it through the CSLA DataPortal, which calls DataPortal_Fetch. That method
 * counts all matching rows, runs the main query, and turns each row into a ServiceBankListRIInfo
 * with local-time date strings, a formatted creator name and a source cell. The two indexers and
 * Contains then search the loaded items linearly, matching on the entry id.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class ServiceBankListRI: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    /// <summary>
    /// One grid row. Its fields are filled by DataPortal_Fetch and exposed through read-only
    /// properties.
    /// </summary>
    [Serializable]
    public struct ServiceBankListRIInfo
    {
        internal Guid mID;
        internal GridNameValueCellItem mSource;
        internal string mCreated;
        internal string mCreator;
        internal string mDescription;
        internal string mEffectiveDate;
        internal decimal mIncidents;
        internal decimal mIncidentsBalance;
        internal decimal mCurrency;
        internal decimal mCurrencyBalance;
        internal decimal mHours;
        internal decimal mHoursBalance;
        /// <summary>
        /// Holds the full match count for the object, ignoring the MaxRecords cap. It is set only
        /// on the first loaded item and left at zero on every other item.
        /// </summary>
        internal decimal mTotal;

        public decimal Total { get { return mTotal; } }

        public Guid LT_ServiceBank_Label_ID { get { return mID; } }

        /// <summary>
        /// Names the two database columns behind the source cell: the source object type and the
        /// source object id.
        /// </summary>
        [SqlColumnName("ASERVICEBANK.ASOURCEROOTOBJECTTYPE", "ASERVICEBANK.ASOURCEROOTOBJECTID")]
        public GridNameValueCellItem LT_ServiceBank_Label_SourceRootObjectType { get { return mSource; } }

        public string LT_ServiceBank_Label_Created { get { return mCreated; } }

        public string LT_ServiceBank_Label_Creator { get { return mCreator; } }

        public string LT_ServiceBank_Label_Description { get { return mDescription; } }

        public string LT_ServiceBank_Label_EffectiveDate { get { return mEffectiveDate; } }

        public decimal LT_ServiceBank_Label_Incidents { get { return mIncidents; } }

        public decimal LT_ServiceBank_Label_IncidentsBalance { get { return mIncidentsBalance; } }

        public decimal LT_ServiceBank_Label_Currency { get { return mCurrency; } }

        public decimal LT_ServiceBank_Label_CurrencyBalance { get { return mCurrencyBalance; } }

        public decimal LT_ServiceBank_Label_Hours { get { return mHours; } }

        public decimal LT_ServiceBank_Label_HoursBalance { get { return mHoursBalance; } }

        /// <summary>
        /// Identity is the entry id alone, so two items with the same id but different amounts
        /// compare equal. Contains relies on this.
        /// </summary>
        public bool Equals(ServiceBankListRIInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected ServiceBankListRI()
    {}

    #region Properties


    public ServiceBankListRIInfo this[int Item]
    {
        get { return ((ServiceBankListRIInfo)(List[Item])); }
    }

    /// <summary>
    /// Returns the description for an id. Unlike the pick lists here, an absent id does not throw;
    /// it gives "Missing: " followed by the id.
    /// </summary>
    public string this[Guid ItemID]
    {
        get
        {
            foreach (ServiceBankListRIInfo child in List)
            {
                if (child.mID == ItemID)
                {
                    return child.mDescription;
                }
            }
            return "Missing: " + ItemID.ToString();
        }
    }

    public bool Contains(ServiceBankListRIInfo obj)
    {
        foreach (ServiceBankListRIInfo child in List)
        {
            if (child.Equals(obj))
            {
                return true;
            }
        }
        return false;
    }


    #endregion

    #region Factory Methods
    /// <summary>
    /// Get a list of ServiceBanks
    /// Pass the workorder item or unit or customer id to retreive only service bank records that apply to that object
    /// </summary>
    public static ServiceBankListRI GetList(Guid ObjectID, int MaxRecords)
    {
        return (ServiceBankListRI)(DataPortal.Fetch(new Criteria(ObjectID, MaxRecords)));
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
        public Guid ObjectID;
        public int MaxRecords;
        public Criteria(Guid _ObjectID, int _MaxRecords)
        {
            this.ObjectID = _ObjectID;
            this.MaxRecords = _MaxRecords;
        }
    }
    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;

        //Fetch the total result count from the db
        decimal totalCount = DBUtil.ScalarToDecimal(DBUtil.GetScalarFromSQLString("SELECT COUNT(AID) FROM ASERVICEBANK WHERE aAppliesToRootObjectID=@ID", crit.ObjectID));
        SafeDataReader dr = null;
        // The ~MAXRECS~ placeholder is replaced below. MaxRecords 25 gives SELECT TOP 25, while 0
        // or a negative value removes the placeholder and returns every row. Rows are ordered by
        // creation date descending, so the cap keeps the most recent entries. The joins are outer,
        // so an entry whose creator or region row is missing is still returned.
        string sql = "SELECT ~MAXRECS~ aServiceBank.aCREATED , aServiceBank.ADESCRIPTION, aServiceBank.ASOURCEROOTOBJECTTYPE, aServiceBank.ASOURCEROOTOBJECTID, aServiceBank.AEFFECTIVEDATE, aServiceBank.AINCIDENTS, aServiceBank.AINCIDENTSBALANCE, aServiceBank.ACURRENCY, aServiceBank.ACURRENCYBALANCE, aServiceBank.AHOURS, aServiceBank.AHOURSBALANCE, aServiceBank.AID, aUser.aFirstName, aUser.aLastName, aUser.aInitials, aRegion.aName AS aRegionName, aUser.aEmployeeNumber FROM aServiceBank LEFT OUTER JOIN aUser ON (aServiceBank.aCreator = aUser.aID) LEFT OUTER JOIN aRegion ON (aUser.aRegionID = aRegion.aID) WHERE (aAppliesToRootObjectID = @ID) ORDER BY aServiceBank.aCREATED desc;";
        if (crit.MaxRecords > 0)
            sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
        else
            sql = sql.Replace("~MAXRECS~", "");

        try
        {
            dr = DBUtil.GetReaderFromSQLString(sql,
                crit.ObjectID);
            //Workorder service number lookup dictionary - used to look up numbers in a batch, value is the formatted workorder number
            System.Collections.Generic.Dictionary<Guid, string> dicWos = new System.Collections.Generic.Dictionary<Guid, string>();
            string strDeleted = LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Deleted");
            string workorderPrefix = LocalizedTextTable.GetLocalizedTextDirect("O.Workorder");
            string servicebankPrefix = LocalizedTextTable.GetLocalizedTextDirect("O.ServiceBank");
            // Only the first item read gets the total count. For example, with 40 matching rows
            // and MaxRecords 10, ten items load; the first has Total 40 and the rest keep 0.
            bool SetTotal=true;
            while (dr.Read())
            {
                ServiceBankListRIInfo tmp = new ServiceBankListRIInfo();



                RootObjectTypes roottype = (RootObjectTypes)dr.GetInt16("aSourceRootObjectType");
                Guid srcid = dr.GetGuid("ASOURCEROOTOBJECTID");
                string srcpre = "";
                // Travel and labor sources are shown by the number of their workorder. If no
                // workorder is found for the source, the cell shows the localized deleted text and
                // its id is cleared to Guid.Empty.
                if (roottype == RootObjectTypes.WorkorderItemTravel || roottype == RootObjectTypes.WorkorderItemLabor)
                {
                    Guid woid=WorkorderIDFetcher.GetWorkorderByRelative(roottype,srcid);
                    if (woid == Guid.Empty)
                    {
                        srcpre = strDeleted;
                        srcid=Guid.Empty;
                    }
                    else
                    {
                        // Caches each workorder's number, so rows from the same workorder look up
                        // its description only once per load.
                        if (!dicWos.ContainsKey(woid))
                            dicWos.Add(woid, WorkorderDescriptionFetcher.GetItem(woid).WorkorderNumber);
                        srcpre = workorderPrefix + " - " + dicWos[woid];
                    }
                }
                // Source types other than travel, labor and service bank leave mSource unset.
                if (roottype == RootObjectTypes.WorkorderItemTravel || roottype == RootObjectTypes.WorkorderItemLabor)
                    tmp.mSource = new GridNameValueCellItem(srcid, srcpre, roottype);
                else
                    if (roottype == RootObjectTypes.ServiceBank)
                        tmp.mSource = new GridNameValueCellItem(srcid, servicebankPrefix, RootObjectTypes.ServiceBank);


                // Dates are converted to local time and stored as display strings rather than as
                // date values.
                tmp.mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED")).ToString();
                // Builds the creator name from the joined user and region columns, using the
                // display format from the global settings.
                tmp.mCreator = User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("aRegionName"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat);

                tmp.mCurrency = dr.GetDecimal("aCurrency");
                tmp.mCurrencyBalance = dr.GetDecimal("aCurrencyBalance");
                tmp.mEffectiveDate = DBUtil.ToLocal(dr.GetSmartDate("aEffectiveDate")).ToString();
                tmp.mHours = dr.GetDecimal("aHours");
                tmp.mHoursBalance = dr.GetDecimal("aHoursBalance");
                tmp.mID = dr.GetGuid("aID");
                tmp.mIncidents = dr.GetDecimal("aIncidents");
                tmp.mIncidentsBalance = dr.GetDecimal("aIncidentsBalance");
                tmp.mDescription = dr.GetString("aDescription");
                
                if (SetTotal)
                {
                    tmp.mTotal = totalCount;
                    SetTotal = false;
                }
                   
                
                // InnerList adds the item directly, bypassing the collection's insert hooks.
                InnerList.Add(tmp);
            }


        }
        finally
        {
            // Closing in finally releases the reader even when a lookup inside the loop throws.
            if (dr != null)
                dr.Close();
        }
    }
    #endregion
}
}
