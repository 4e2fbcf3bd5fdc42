/*
 * Reads every row of aScheduleableUserGroup, ordered by name, into a read-only list of ID, name
 * and active flag. GetList sends an empty Criteria through the data portal, DataPortal_Fetch fills
 * the list, and the int indexer returns one entry by position.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Read only list of scheduleable user groups (id, name, active) for pick lists; written from its callers in the desktop program.
/// </summary>
[Serializable()]
public class ScheduleableUserGroupPickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct ScheduleableUserGroupPickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }
    }
    #endregion

    protected ScheduleableUserGroupPickList(){}

    public ScheduleableUserGroupPickListInfo this[int Item]
    {
        get { return ((ScheduleableUserGroupPickListInfo)(List[Item])); }
    }

    #region Factory Methods
    /// <summary>
    /// Get a list of all scheduleable user groups
    /// </summary>
    public static ScheduleableUserGroupPickList GetList()
    {
        return (ScheduleableUserGroupPickList)(DataPortal.Fetch(new Criteria()));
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
            // No active filter is applied, so inactive groups are listed too and callers must
            // check Active themselves.
            dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AACTIVE FROM aScheduleableUserGroup ORDER BY ANAME");
            while (dr.Read())
            {
                ScheduleableUserGroupPickListInfo tmp = new ScheduleableUserGroupPickListInfo();
                tmp.mID = dr.GetGuid("aID");
                tmp.mName = dr.GetString("aName");
                tmp.mActive = dr.GetBoolean("AACTIVE");
                InnerList.Add(tmp);
            }
        }
        finally
        {
            // Closing the reader in finally releases it even if a row read throws partway through.
            if (dr != null)
                dr.Close();
        }
    }
    #endregion
}
}
