/*
 * Loads all workorder item types, sorted by name, into a read-only pick list with lookup by id or
 * by name and a report of repeated names. GetList sends an empty Criteria through the DataPortal,
 * and DataPortal_Fetch reads the id, name and active flag for every row. DuplicateNameCheck
 * fetches a fresh list and returns its DuplicateNames. Every lookup is a linear scan of the loaded
 * items.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class WorkorderItemTypePickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct WorkorderItemTypePickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }

        public bool Equals(WorkorderItemTypePickListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected WorkorderItemTypePickList(){}

    #region Properties


    public WorkorderItemTypePickListInfo this[int Item]
    {
        get { return ((WorkorderItemTypePickListInfo)(List[Item])); }
    }

    public WorkorderItemTypePickListInfo this[Guid ItemID]
    {
        get
        {
            foreach(WorkorderItemTypePickListInfo child in List)
                if(child.mID == ItemID)
                    return child;
            throw new ArgumentException("WorkorderItemTypePickList: WorkorderItemTypeID not found:\r\n" + ItemID.ToString());

        }
    }
    /// <summary>
    /// Matches names exactly and case-sensitively and returns the first hit. When a name repeats,
    /// the lookup gets whichever of those rows the database returned first. A missing name throws
    /// ArgumentException.
    /// </summary>
    public WorkorderItemTypePickListInfo this[String sName]
    {
        get
        {
            foreach (WorkorderItemTypePickListInfo child in List)
                if (child.Name == sName)
                    return child;
            throw new ArgumentException("WorkorderItemTypePickList: WorkorderItemType name not found:\r\n" + sName);

        }
    }
    /// <summary>
    /// Because the list is ordered by name, equal names sit next to each other. Each repeat after
    /// the first is returned, so A, A, A, B gives [A, A].
    /// </summary>
    public System.Collections.Generic.List<string> DuplicateNames
    {
        get
        {
            System.Collections.Generic.List<string> LDuplicates = new System.Collections.Generic.List<string>();
            System.Collections.Generic.List<string> ListOfNames = new System.Collections.Generic.List<string>();
            foreach (WorkorderItemTypePickListInfo child in List)
            {
                if (ListOfNames.Contains(child.Name))
                    LDuplicates.Add(child.Name);
                else
                    ListOfNames.Add(child.Name);
            }
            return LDuplicates;
        }
    }

    public bool Contains(WorkorderItemTypePickListInfo obj)
    {
        foreach(WorkorderItemTypePickListInfo child in List)
            if(child.Equals(obj))
                return true;
        return false;       
    }
    /// <summary>
    /// Checks membership by id without building an item; Contains(info) compares the same way
    /// through Equals.
    /// </summary>
    public bool Contains(Guid id)
    {
        foreach (WorkorderItemTypePickListInfo child in List)
            if (child.ID.Equals(id))
                return true;
        return false;
    }


    #endregion

    #region Factory Methods
    /// <summary>
    /// Get a list of WorkorderItemType's
    /// </summary>
    public static WorkorderItemTypePickList GetList()
    {
        return (WorkorderItemTypePickList)(DataPortal.Fetch(new Criteria()));
    }
    /// <summary>
    /// Reads the table again on each call.
    /// </summary>
    public static System.Collections.Generic.List<string> DuplicateNameCheck()
    {
        return (GetList()).DuplicateNames;
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
        public Criteria()
        {

        }
    }
	protected override void DataPortal_Fetch(object Criteria)
    {
        SafeDataReader dr = null;
        
            try
            {
                // ORDER BY ANAME fixes the order of the items and of the names reported by
                // DuplicateNames.
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AACTIVE FROM aWorkorderItemType ORDER BY ANAME");
                while (dr.Read())
                {
                    WorkorderItemTypePickListInfo tmp = new WorkorderItemTypePickListInfo();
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
