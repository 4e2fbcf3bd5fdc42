/*
 * Loads the ID, name and active flag of every task into a read-only list. GetList sends an empty
 * Criteria through the data portal, and DataPortal_Fetch reads all rows sorted by name. The
 * indexers then find entries by position or by task ID.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Read only list of tasks (id, name, active) for pick lists; written from its callers in the desktop program.
/// </summary>
[Serializable()]
public class TaskPickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    /// <summary>
    /// Entries are value copies of one row each; the fields are internal so only the fetch in this
    /// assembly fills them.
    /// </summary>
    [Serializable]
    public struct TaskPickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }

        /// <summary>
        /// Equality is by ID alone, so two entries with the same ID but different names count as
        /// equal.
        /// </summary>
        public bool Equals(TaskPickListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected TaskPickList(){}

    #region Properties
    public TaskPickListInfo this[int Item]
    {
        get { return ((TaskPickListInfo)(List[Item])); }
    }

    public TaskPickListInfo this[Guid ItemID]
    {
        get
        {
            // This is a linear scan; an unknown ID throws ArgumentException rather than returning
            // an empty entry.
            foreach(TaskPickListInfo child in List)
                if(child.mID == ItemID)
                    return child;
            throw new ArgumentException("TaskPickList: TaskID not found:\r\n" + ItemID.ToString());
        }
    }
    #endregion

    #region Factory Methods
    /// <summary>
    /// Get a list of all tasks
    /// </summary>
    public static TaskPickList GetList()
    {
        return (TaskPickList)(DataPortal.Fetch(new Criteria()));
    }
    #endregion

    #region Data Access
    /// <summary>
    /// Carries no filter; an instance is still passed so the data portal can call DataPortal_Fetch.
    /// </summary>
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
            dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AACTIVE FROM aTask ORDER BY ANAME");
            while (dr.Read())
            {
                TaskPickListInfo tmp = new TaskPickListInfo();
                tmp.mID = dr.GetGuid("aID");
                tmp.mName = dr.GetString("aName");
                tmp.mActive = dr.GetBoolean("AACTIVE");
                // Inactive tasks are kept too, with Active false, in the query's name order.
                InnerList.Add(tmp);
            }
        }
        finally
        {
            // The reader is closed even when a read throws.
            if (dr != null)
                dr.Close();
        }
    }
    #endregion
}
}
