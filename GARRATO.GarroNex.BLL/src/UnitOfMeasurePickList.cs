/*
 * Loads every unit of measure, active or not, into a read-only pick list, optionally restricted by
 * region. GetList passes the Regional flag through the DataPortal to DataPortal_Fetch. That method
 * wraps the base query with DBUtil.AddRegionFilter and reads the id, active flag and name for each
 * row. Lookups then scan the loaded items linearly by id.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class UnitOfMeasurePickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct UnitOfMeasurePickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }

        public bool Equals(UnitOfMeasurePickListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected UnitOfMeasurePickList(){}

    #region Properties


    public UnitOfMeasurePickListInfo this[int Item]
    {
        get { return ((UnitOfMeasurePickListInfo)(List[Item])); }
    }

    /// <summary>
    /// Unlike Contains, a missing id throws ArgumentException. Callers unsure of the id can check
    /// Contains(Guid) first.
    /// </summary>
    public UnitOfMeasurePickListInfo this[Guid ItemID]
    {
        get
        {
            foreach(UnitOfMeasurePickListInfo child in List)
                if(child.mID == ItemID)
                    return child;
            throw new ArgumentException("UnitOfMeasurePickList: ID not found:\r\n" + ItemID.ToString());
        }
    }

    public bool Contains(UnitOfMeasurePickListInfo obj)
    {
        foreach(UnitOfMeasurePickListInfo child in List)
            if(child.Equals(obj))
                return true;
        return false;
    }
    /// <summary>
    /// Checks by id only, so the caller needs no full item to compare.
    /// </summary>
    public bool Contains(Guid Id)
    {
        foreach (UnitOfMeasurePickListInfo child in List)
            if (child.mID.Equals(Id))
                return true;
        return false;
    }
    #endregion

    #region Factory Methods
    /// <summary>
    /// Get a list of UnitOfMeasure
    /// </summary>
    public static UnitOfMeasurePickList GetList(bool Regional)
    {
        return (UnitOfMeasurePickList)(DataPortal.Fetch(new Criteria(Regional)));
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
        public bool Regional;

        public Criteria(bool _Regional)
        {
            this.Regional = _Regional;
        }
    }
	protected override void DataPortal_Fetch(object Criteria)
    {
        SafeDataReader dr = null;
        try
        {
            // Whether a region clause is added to the aUnitOfMeasure query depends on the Regional
            // flag and is decided inside AddRegionFilter. There is no ORDER BY, so item order is
            // whatever the database returns.
            dr = DBUtil.GetReaderFromSQLString(
                DBUtil.AddRegionFilter(
                    "SELECT aID, AACTIVE, aName FROM aUnitOfMeasure", "aUnitOfMeasure", "", ((Criteria)Criteria).Regional)
                    );
            while (dr.Read())
            {
                UnitOfMeasurePickListInfo tmp = new UnitOfMeasurePickListInfo();
                tmp.mID = dr.GetGuid("aID");
                tmp.mActive = dr.GetBoolean("AACTIVE");
                tmp.mName = dr.GetString("aName");
                InnerList.Add(tmp);
            }
        }
        finally
        {
            if (dr != null)
                dr.Close();
        }
    }


    #endregion

}
}
