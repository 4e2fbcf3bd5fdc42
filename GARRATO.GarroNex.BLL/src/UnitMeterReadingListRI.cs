/*
 * Loads one unit's meter readings newest first, with an optional cap on the rows kept, and stores
 * the dates as preformatted strings. GetList sends the unit ID and the cap through DataPortal to
 * DataPortal_Fetch. That method first counts every reading of the unit, then reads rows until the
 * cap is reached or the reader ends. The full count is stored only on the first item's Total, so a
 * caller can see how many readings exist beyond a capped list.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class UnitMeterReadingListRI: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct UnitMeterReadingListInfo
    {
        internal Guid mID;
        internal GridNameValueCellItem mWorkorderItem;
        internal string mDescription;
        /// <summary>
        /// Dates are kept as text, already converted to local time and formatted with ToString
        /// during the fetch.
        /// </summary>
        internal string mMeterDate;
        internal long mMeter;
        internal string mCreated;
        internal string mCreator;
        /// <summary>
        /// Set only on the first item of a fetched list; every later item keeps the default of
        /// zero.
        /// </summary>
        internal decimal mTotal;

        public decimal Total { get { return mTotal; } }

        public Guid LT_UnitMeterReading_Label_ID { get { return mID; } }

        [SqlColumnName("aWorkorderService.aServiceNumber", "aUnitMeterReading.aWorkorderItemID")]
        public GridNameValueCellItem LT_UnitMeterReading_Label_WorkorderItemID { get { return mWorkorderItem; } }

        public string LT_UnitMeterReading_Label_MeterDate { get { return mMeterDate; } }

        public long LT_UnitMeterReading_Label_Meter { get { return mMeter; } }

        public string LT_UnitMeterReading_Label_Description { get { return mDescription; } }

        [SqlColumnName("aUnitMeterReading.aCreated")]
        public string LT_Common_Label_Created { get { return mCreated; } }

        [SqlColumnName("aUser.aInitials")]
        public string LT_Common_Label_Creator { get { return mCreator; } }

        public bool Equals(UnitMeterReadingListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected UnitMeterReadingListRI(){}

    #region Properties


    public UnitMeterReadingListInfo this[int Item]
    {
        get { return ((UnitMeterReadingListInfo)(List[Item])); }
    }

    /// <summary>
    /// Returns the description of the first entry with this ID, or a "Missing: " text with the ID
    /// when none matches.
    /// </summary>
    public string this[Guid ItemID]
    {
        get
        {
            foreach(UnitMeterReadingListInfo child in List)
                if(child.mID == ItemID)
                    return child.mDescription;
            return "Missing: " + ItemID.ToString();
        }
    }
    #endregion
    #region Factory Methods
    /// <summary>
    /// Get a list of meter readings for a unit
    /// </summary>
    public static UnitMeterReadingListRI GetList(Guid UnitID, int MaxRecords)
    {
        // A MaxRecords of zero or less means every reading is loaded.
        return (UnitMeterReadingListRI)(DataPortal.Fetch(new Criteria(UnitID, MaxRecords)));
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
        public Guid UnitID;
        public int MaxRecords;
        public Criteria(Guid _UnitID, int _MaxRecords)
        {
            this.UnitID = _UnitID;
            this.MaxRecords = _MaxRecords;
        }
    }
    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        //Fetch the total result count from the db
        decimal totalCount = DBUtil.ScalarToDecimal(DBUtil.GetScalarFromSQLString("SELECT COUNT(AID) FROM AUNITMETERREADING WHERE AUNITID=@ID", crit.UnitID));
        SafeDataReader dr = null;
        try
        {
            
            dr = DBUtil.GetReaderFromSQLString("SELECT AUNITMETERREADING.ADESCRIPTION, AUNITMETERREADING.AID, AUNITMETERREADING.AMETER, AUNITMETERREADING.AMETERDATE, AUNITMETERREADING.AUNITID, AUNITMETERREADING.AWORKORDERITEMID,AUNITMETERREADING.ACREATED AS ACREATEDDATE, AWORKORDERSERVICE.ASERVICENUMBER, AUSER.AINITIALS AS ACREATORINITIALS " +
                "FROM AUNITMETERREADING LEFT OUTER JOIN AUSER ON AUNITMETERREADING.ACREATOR = AUSER.AID LEFT OUTER JOIN AWORKORDERITEM ON AUNITMETERREADING.AWORKORDERITEMID=AWORKORDERITEM.AID FULL OUTER JOIN AWORKORDERSERVICE ON AWORKORDERITEM.AWORKORDERID=AWORKORDERSERVICE.AWORKORDERID " +
                "WHERE (AUNITMETERREADING.AUNITID = @ID) ORDER BY AMETERDATE DESC",             
                crit.UnitID);
            bool SetTotal = true;

            // The cap is checked before Read, so reading stops once the list is full and no extra
            // row is consumed.
            while ((crit.MaxRecords <= 0 || InnerList.Count < crit.MaxRecords) && dr.Read())
            {
                UnitMeterReadingListInfo tmp = new UnitMeterReadingListInfo();
                // A reading with no workorder item gets an empty cell typed as UnitMeterReading
                // instead of a workorder item link.
                if (dr.GetGuid("AWORKORDERITEMID") != Guid.Empty)
                    tmp.mWorkorderItem = new GridNameValueCellItem(dr.GetGuid("AWORKORDERITEMID"), LocalizedTextTable.GetLocalizedTextDirect("O.Workorder") + " " + dr.GetInt32("ASERVICENUMBER").ToString(), RootObjectTypes.WorkorderItem);
                else
                    tmp.mWorkorderItem = new GridNameValueCellItem(Guid.Empty, "", RootObjectTypes.UnitMeterReading);
                
                tmp.mMeterDate = DBUtil.ToLocal(dr.GetSmartDate("AMETERDATE")).ToString();
                tmp.mMeter=dr.GetInt64("AMETER");
                tmp.mID = dr.GetGuid("AID");
                tmp.mDescription = dr.GetString("ADESCRIPTION");
                tmp.mCreated=DBUtil.ToLocal(dr.GetSmartDate("ACREATEDDATE")).ToString();
                tmp.mCreator=dr.GetString("ACREATORINITIALS");

                // Only the first row added receives the total.
                if (SetTotal)
                {
                    tmp.mTotal = totalCount;
                    SetTotal = false;
                }

                InnerList.Add(tmp);
            }
        }
        finally
        {
            // Closes the reader even when a row conversion throws.
            if (dr != null)
                dr.Close();
        }
    }


    #endregion
}
}
