/*
 * Loads all unit service types, with name and active flag, into a read-only list and can report
 * names that occur more than once. GetList sends an empty Criteria through the DataPortal, so
 * DataPortal_Fetch reads the whole table unfiltered. DuplicateNameCheck builds a fresh list that
 * way and returns its DuplicateNames. Lookups scan the loaded items by id.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class UnitServiceTypePickList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    [Serializable]
    public struct UnitServiceTypePickListInfo
    {
        internal Guid mID;
        internal string mName;
        internal bool mActive;

        public Guid ID { get { return mID; } }

        public string Name { get { return mName; } }

        public bool Active { get { return mActive; } }

        public bool Equals(UnitServiceTypePickListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected UnitServiceTypePickList(){}

    #region Properties


    public UnitServiceTypePickListInfo this[int Item]
    {
        get { return ((UnitServiceTypePickListInfo)(List[Item])); }
    }

    /// <summary>
    /// A missing id throws ArgumentException rather than returning a default item.
    /// </summary>
    public UnitServiceTypePickListInfo this[Guid ItemID]
    {
        get
        {
            foreach(UnitServiceTypePickListInfo child in List)
                if(child.mID == ItemID)
                    return child;
            throw new ArgumentException("UnitServiceTypePickList: UnitServiceType ID not found:\r\n" + ItemID.ToString());

        }
    }
    /// <summary>
    /// Returns each repeat of a name after its first occurrence; for example, names A, B, A, A give
    /// [A, A]. The comparison is exact and case-sensitive, so "Bench" and "bench" are not
    /// duplicates. An empty result means all names are distinct.
    /// </summary>
    public System.Collections.Generic.List<string> DuplicateNames
    {
        get
        {
            System.Collections.Generic.List<string> LDuplicates = new System.Collections.Generic.List<string>();
            System.Collections.Generic.List<string> ListOfNames = new System.Collections.Generic.List<string>();
            foreach (UnitServiceTypePickListInfo child in List)
            {
                if (ListOfNames.Contains(child.Name))
                    LDuplicates.Add(child.Name);
                else
                    ListOfNames.Add(child.Name);
            }
            return LDuplicates;
        }
    }

    public bool Contains(UnitServiceTypePickListInfo obj)
    {
        foreach(UnitServiceTypePickListInfo child in List)
            if(child.Equals(obj))
                return true;
        return false;
    }

    #endregion

    #region Factory Methods
    /// <summary>
    /// Get a list of UnitServiceType's
    /// </summary>
    public static UnitServiceTypePickList GetList()
    {
        return (UnitServiceTypePickList)(DataPortal.Fetch(new Criteria()));
    }
    /// <summary>
    /// Queries the database on every call; no list is kept between calls.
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
            // There is no ORDER BY, so the order of items, and of repeats in DuplicateNames,
            // follows what the database returns.
            dr = DBUtil.GetReaderFromSQLString("SELECT AID, ANAME, AACTIVE FROM AUNITSERVICETYPE");
            while (dr.Read())
            {
                UnitServiceTypePickListInfo tmp = new UnitServiceTypePickListInfo();
                tmp.mID = dr.GetGuid("AID");
                tmp.mName = dr.GetString("ANAME");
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
