/*
 * Defines a read-only grid list of preventive maintenance templates. Each
 * TemplatePreventiveMaintenanceListInfo row holds cells for the workorder number, template
 * description and region, plus the creation date. These are exposed through properties whose
 * attributes tie them to SQL columns and a display style. Static properties give the report key,
 * root object type, row type and ID property name that describe the list.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
  /// <summary>
  /// Used for gerenating a grid with some basic info from a list
  /// of preventivemaintenances
  /// </summary>
  [Serializable()]
  public partial class TemplatePreventiveMaintenanceList : ReadOnlyCollectionBase
  {
    #region Business Methods

    [Serializable()]
    public struct TemplatePreventiveMaintenanceListInfo
    {
        /// <summary>
        /// This cell's Value identifies the row: Equals, Contains and the Guid indexer all compare
        /// against it, and its Display is what the Guid indexer returns.
        /// </summary>
        internal GridNameValueCellItem mPreventiveMaintenanceWorkorder;
        internal GridNameValueCellItem mDescription;
        internal SmartDate mDateCreated;
        internal GridNameValueCellItem mRegion;
        [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenanceTemplate, CompareAs = CompareType.StringToInt32)]
        public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance
        {
            get { return mPreventiveMaintenanceWorkorder; }
        }
        [SqlColumnName("aWorkorder.aTemplateDescription", "aWorkorder.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderServiceTemplate)]
        public GridNameValueCellItem LT_Workorder_Label_TemplateDescription
        {
            get { return mDescription; }
        }

        /// <summary>
        /// Has no SqlColumnName and returns the SmartDate's DBValue, so the grid receives a plain
        /// object rather than the SmartDate.
        /// </summary>
        [Display(DisplayType.DateTime)]
        public object LT_WorkorderPreventiveMaintenance_Label_Created
        {
            get { return mDateCreated.DBValue; }
        }
        [SqlColumnName("aRegion.aName", "aRegion.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
        public GridNameValueCellItem LT_O_Region
        {
            get { return mRegion; }
        }

        public bool Equals(TemplatePreventiveMaintenanceListInfo obj)
        {
            return (mPreventiveMaintenanceWorkorder.Value.Equals(obj.mPreventiveMaintenanceWorkorder.Value));
        }

    }

    public TemplatePreventiveMaintenanceListInfo this[int Item] 
    { 
      get 
      {
        return (TemplatePreventiveMaintenanceListInfo)(List[Item]);
      }
    }


    /// <summary>
    /// Returns the workorder cell's display text for the first matching row; an unknown ID gives
    /// "Missing: " plus the ID instead of an exception.
    /// </summary>
    public string this[Guid ItemID] 
    {
        get
        {
          foreach (TemplatePreventiveMaintenanceListInfo item in List)
          {
              if (item.mPreventiveMaintenanceWorkorder.Value == ItemID)
              {
                return item.mPreventiveMaintenanceWorkorder.Display;
              }
          }
          return "Missing: "+ItemID.ToString();
      }
    } 

    

    /// <summary>
    /// Linear scan using the struct's Equals, so rows match by workorder ID alone.
    /// </summary>
    public bool Contains(TemplatePreventiveMaintenanceListInfo obj)
    {
      foreach (TemplatePreventiveMaintenanceListInfo item in List)
      {
        if (item.Equals(obj))
          return true;
      }
      return false;
    }

    public static string ReportKey
    {
      get { return "TemplatePreventiveMaintenanceList"; }
    }

    public static string DetailedReportKey
    {
      get { return ""; }
    }

    public static RootObjectTypes BaseObjectType
    {
      get { return RootObjectTypes.WorkorderPreventiveMaintenanceTemplate; }
    }

    public static Type ListRecordType
    {
      get { return typeof(TemplatePreventiveMaintenanceListInfo); }
    }

    public string LocaleKey
    {
      get { return "WorkorderPreventiveMaintenance.Label.List"; }
    }

    /// <summary>
    /// Names the property whose cell carries the row ID; IDFieldDetailed returns the same name.
    /// </summary>
    public static string IDField
    {
      get { return "LT_O_WorkorderPreventiveMaintenance"; }
    }

    public static string IDFieldDetailed
    {
      get { return IDField; }
    }
		#endregion

    #region Factory Methods

    protected TemplatePreventiveMaintenanceList() 
    {
      //prevent direct creation
    }

    
    #endregion

    #region Data Access

    //public partial so data access part is in separate file

    #endregion
}
}
