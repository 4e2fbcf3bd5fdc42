using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Read only list of dispatch zones (id, name, active) for pick lists; written from its callers in the desktop program.
/// </summary>
[Serializable()]
public class DispatchZonePickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct DispatchZonePickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }
    }
    #endregion

    protected DispatchZonePickList(){}

    public DispatchZonePickListInfo this[int Item]
    {
        get { return ((DispatchZonePickListInfo)(List[Item])); }
    }

    #region Factory Methods
    /// <summary>
    /// Get a list of all dispatch zones (zones carry no region, so Regional lists them all)
    /// </summary>
    public static DispatchZonePickList GetList(bool Regional)
    {
        return (DispatchZonePickList)(DataPortal.Fetch(new Criteria()));
    }
    #endregion

    #region Data Access
    [Serializable()]
    private class Criteria
    {
        public Criteria(){}
    }

	protected override void DataPortal_Fetch(object Criteria)
    {
        SafeDataReader dr = null;
        try
        {
            dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AACTIVE FROM aDispatchZone ORDER BY ANAME");
            while (dr.Read())
            {
                DispatchZonePickListInfo tmp = new DispatchZonePickListInfo();
                tmp.mID = dr.GetGuid("aID");
                tmp.mName = dr.GetString("aName");
                tmp.mActive = dr.GetBoolean("AACTIVE");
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
