/*
 * Loads a read-only list of every work order status (ID, name, colour value, active flag) sorted
 * by name, for pickers and name checks. GetList fetches it through the data portal, which runs
 * DataPortal_Fetch to fill the inner list with one struct per row. Lookups by index, ID or name
 * and both Contains checks scan that list. The ID and name lookups throw ArgumentException when
 * nothing matches.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
  [Serializable]
  public class WorkorderStatusPickList : ReadOnlyCollectionBase
  {
    #region Business methods
    //an Active Item in collection?
    public WorkorderStatusPickListInfo this[int Item]
    {
      get
      {
        return (WorkorderStatusPickListInfo)List[Item];
      }
    }

    /// <summary>
    /// A linear scan that returns the first status with this ID. Unlike Contains(Guid) it throws on
    /// a miss instead of returning false, so check with Contains first when a missing ID is
    /// possible.
    /// </summary>
    public WorkorderStatusPickListInfo this[Guid ItemID]
    {
      get
      {
        foreach (WorkorderStatusPickListInfo i in List)
          if (i.mID == ItemID)
            return i;
        throw new ArgumentException("WorkorderStatusPickList: WorkorderStatusID not found:\r\n" + ItemID.ToString());
      }
    }


    /// <summary>
    /// The match is exact, case-sensitive string equality and returns the first hit, so when names
    /// are duplicated the later entries cannot be reached this way.
    /// </summary>
    public WorkorderStatusPickListInfo this[string sName]
    {
      get
      {
        foreach (WorkorderStatusPickListInfo i in List)
          if (i.Name == sName)
            return i;
        throw new ArgumentException("WorkorderStatusPickList: WorkorderStatus name not found:\r\n" + sName);
      }
    }
    public bool Contains(WorkorderStatusPickListInfo obj)
    {
      foreach (WorkorderStatusPickListInfo i in List)
      {
        if (i.Equals(obj))
          return true;
      }
      return false;
    }

    public bool Contains(Guid id)
    {
      foreach (WorkorderStatusPickListInfo i in List)
      {
        if (i.ID.Equals(id))
          return true;
      }
      return false;
    }

    /// <summary>
    /// Return a list of duplicated names in the list if any
    /// empty list of strings means no duplicate names
    /// </summary>
    public List<string> DuplicateNames
    {
      get
      {

        // l collects repeats and t collects names already seen. A name is added to l each time it
        // appears after its first occurrence, so names A, B, A, A give [A, A]; an empty result
        // means all names are distinct.
        List<string> l = new List<string>();
        List<string> t = new List<string>();


        //you could use linq here if this were heavily used (only used on setup)
        foreach (WorkorderStatusPickListInfo i in List)
        {
          if (t.Contains(i.Name))
            l.Add(i.Name);
          else
            t.Add(i.Name);

        }

        return l;
      }
    }
    #endregion

    #region Structures
    [Serializable()]
    public struct WorkorderStatusPickListInfo
    {
      internal Guid mID;
      internal string mName;
      internal int mARGB;
      internal bool mActive;

      public Guid ID
      {
        get
        {
          return mID;
        }
      }

      public string Name
      {
        get
        {
          return mName;
        }
      }

      public int Color
      {
        get
        {
          return mARGB;
        }
      }

      public bool Active
      {
        get
        {
          return mActive;
        }
      }

      /// <summary>
      /// Equality is by ID only; name, colour and active flag are ignored, and
      /// Contains(WorkorderStatusPickListInfo) relies on this.
      /// </summary>
      public bool Equals(WorkorderStatusPickListInfo obj)
      {
        return (mID.Equals(obj.mID));
      }//equals

    }//struct
    #endregion

    #region Factory Methods
    protected WorkorderStatusPickList() { /* force use of factory methods */ 
    }

    public static WorkorderStatusPickList GetList()
    {
      return (WorkorderStatusPickList)DataPortal.Fetch(new Criteria());
    }
    #endregion

    /// <summary>
    /// Returns a list of Duplicate Names in the list (empty if none)
    /// </summary>
    /// <returns>List of strings</returns>
    public static List<string> DuplicateNameCheck()
    {
      return GetList().DuplicateNames;

    }//eom


    #region Data Access
    [Serializable()]
    private class Criteria
    {
      public Criteria() { }
    }

    protected override void DataPortal_Fetch(object Criteria)
    {
      SafeDataReader dr = null;
      try
      {
        // The reader is closed in the finally block even if reading a row throws.
        dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AARGB, AACTIVE FROM aWorkorderStatus ORDER BY ANAME");
        while (dr.Read())
        {
          WorkorderStatusPickListInfo myItem = new WorkorderStatusPickListInfo();

          myItem.mID = dr.GetGuid("aID");
          myItem.mName = dr.GetString("aName");
          myItem.mARGB = dr.GetInt32("AARGB");
          myItem.mActive = dr.GetBoolean("AACTIVE");

          InnerList.Add(myItem);
        }
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }

    }//eom
    #endregion
  }//eoc
}//eons
