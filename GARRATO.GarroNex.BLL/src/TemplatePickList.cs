/*
 * Builds a read-only pick list of workorder templates, each reduced to an ID and a display text
 * made of the template description, a dash and the type's number. GetList and GetListOfOne pack
 * their arguments into a Criteria and call DataPortal.Fetch, which lands in DataPortal_Fetch. That
 * method maps an ordinary workorder type to its template type, adds a "-" placeholder and then
 * reads the matching rows. Lookups by position, ID or description walk that list in order.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
  /// <summary>
  /// for getting a drop down list of templates
  /// </summary>
  [Serializable()]
  public class TemplatePickList : ReadOnlyCollectionBase
  {
    /// <summary>
    /// Equality is by ID alone, so two entries with the same ID but different descriptions count as
    /// equal in Contains.
    /// </summary>
    [Serializable()]
    public struct TemplatePickListInfo
    {
        internal Guid mID;
        internal string mDescription;

        public Guid ID
        {
            get { return mID; }
        }
        public string Description
        {
            get { return mDescription; }
        }

        public bool Equals(TemplatePickListInfo obj)
        {
            return (mID.Equals(obj.mID));
        }
    }

  
    protected TemplatePickList() 
    {

    }
    public TemplatePickListInfo this[int Item] 
    {
      get 
      {
        return (TemplatePickListInfo)(List[Item]);
      }
    }

    /// <summary>
    /// Returns the first entry with this ID or throws ArgumentException; Guid.Empty matches the "-"
    /// placeholder added by DataPortal_Fetch.
    /// </summary>
    public TemplatePickListInfo this[Guid ItemID]
    {
        get
        {
            foreach (TemplatePickListInfo info in List)
            {
                if (info.mID == ItemID)
                    return info;
            }
            throw new System.ArgumentException("TemplatePickList: ID not found:\r\n" + ItemID.ToString());
        }
    }
    /// <summary>
    /// Exact, case-sensitive match on the built text, such as "Roof - 12", not on the raw template
    /// description; "-" returns the placeholder.
    /// </summary>
    public TemplatePickListInfo this[string sDescription]
    {
        get
        {
            foreach (TemplatePickListInfo info in List)
            {
                if (info.mDescription == sDescription)
                    return info;
            }
            throw new System.ArgumentException("TemplatePickList: description not found:\r\n" + sDescription);
        }
    }

    public bool Contains(TemplatePickListInfo obj)
    {
      foreach (TemplatePickListInfo item in List)
      {
        if (item.Equals(obj))
          return true;
      }
      return false;
    }

    #region Data Access

    /// <summary>
    /// A non-empty ID makes the fetch load that one workorder and ignore the type, search term and
    /// Regional flag.
    /// </summary>
    [Serializable()]
    private class Criteria
    {
        public string SearchTerm;
        public WorkorderTypes WoType;
        public Guid ID;
        public bool Regional;
        public Criteria(string _searchTerm, WorkorderTypes _WoType, Guid _ID, bool _Regional)
        {
            WoType = _WoType;
            ID = _ID;
            Regional = _Regional;
            SearchTerm = _searchTerm;
        }
    }

    public static TemplatePickList GetList(WorkorderTypes wotype, bool Regional)
    {            
        return ((TemplatePickList)(DataPortal.Fetch(new Criteria(String.Empty, wotype, System.Guid.Empty, Regional)))); 
    }

    public static TemplatePickList GetList(string searchTerm, WorkorderTypes wotype, bool Regional)
    {            
        return ((TemplatePickList)(DataPortal.Fetch(new Criteria(searchTerm, wotype, System.Guid.Empty, Regional)))); 
    }

    /// <summary>
    /// Passes WorkorderTypes.Unknown, which the fetch leaves unmapped, so the number part of the
    /// description stays 0, giving text like "Roof - 0".
    /// </summary>
    public static TemplatePickList GetListOfOne(Guid ID)
    {
        return ((TemplatePickList)(DataPortal.Fetch(new Criteria(String.Empty, WorkorderTypes.Unknown, ID, false))));
    }

    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        SafeDataReader dr = null;

        //templates are stored under their own workorder type
        if (crit.WoType == WorkorderTypes.Service)
            crit.WoType = WorkorderTypes.TemplateService;
        if (crit.WoType == WorkorderTypes.Quote)
            crit.WoType = WorkorderTypes.TemplateQuote;
        if (crit.WoType == WorkorderTypes.PreventiveMaintenance)
            crit.WoType = WorkorderTypes.TemplatePreventiveMaintenance;
        
        //empty entry for starters
        TemplatePickListInfo anything;
        // Added before any rows so index 0 is always the "-" entry with an empty ID, even when the
        // query returns nothing.
        anything.mDescription = "-";
        anything.mID = Guid.Empty;
        InnerList.Add(anything);

        // The three left joins keep every workorder row whichever number table holds its number;
        // only the column matching the template type is read below.
        string selectclause =
            "SELECT AWORKORDER.AID, AWORKORDER.ATEMPLATEDESCRIPTION, AWORKORDERQUOTE.AQUOTENUMBER, AWORKORDERSERVICE.ASERVICENUMBER, AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER" +
            " FROM AWORKORDER LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID)" +
            " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERSERVICE.AWORKORDERID=AWORKORDER.AID)" +
            " LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID=AWORKORDER.AID) ";

        try
        {
            if (crit.ID != System.Guid.Empty)
            {
                dr = DBUtil.GetReaderFromSQLString(
                   selectclause + "WHERE AWORKORDER.AID = @ID ", crit.ID);
            }
            else
            {
                string searchclause = "";
                if (!String.IsNullOrEmpty(crit.SearchTerm))
                {
                    // Both the column and the term are lowercased for a case-insensitive match,
                    // and single quotes in the term are doubled so it stays inside the quoted LIKE
                    // pattern.
                    searchclause = " AND (LOWER(AWORKORDER.ATEMPLATEDESCRIPTION) LIKE '%" + crit.SearchTerm.Replace("'", "''").ToLowerInvariant() + "%')";
                }

                // The type and search conditions go through DBUtil.AddRegionFilter with the
                // Regional flag, and rows come back oldest first by creation date.
                dr = DBUtil.GetReaderFromSQLString(
                    DBUtil.AddRegionFilter(
                    selectclause + "WHERE AWORKORDERTYPE = " + ((int)crit.WoType).ToString() +
                    searchclause +
                    " ORDER BY AWORKORDER.ACREATED"
                    ,"aWorkorder",""
                    ,crit.Regional)
                );
            }

            
            while (dr.Read())
            {
                TemplatePickListInfo info;
                info.mID = dr.GetGuid("aID");
                int number = 0;
                // Picks the number column for the mapped template type; for example a
                // TemplateQuote row with description "Roof" and quote number 12 becomes "Roof -
                // 12".
                switch (crit.WoType)
                {
                    case WorkorderTypes.TemplateService:
                        number = dr.GetInt32("ASERVICENUMBER");
                        break;
                    case WorkorderTypes.TemplateQuote:
                        number = dr.GetInt32("AQUOTENUMBER");
                        break;
                    case WorkorderTypes.TemplatePreventiveMaintenance:
                        number = dr.GetInt32("APREVENTIVEMAINTENANCENUMBER");
                        break;
                }
                info.mDescription = dr.GetString("ATEMPLATEDESCRIPTION") + " - " + number.ToString();
                InnerList.Add(info);
            }
        }
        finally
        {
          // dr is still null if the query call itself threw, so the check avoids a second
          // exception while closing.
          if (dr != null)
            dr.Close();
        }
    }

    #endregion

   
  }

}
