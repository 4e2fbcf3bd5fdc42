/*
 * Defines a read-only grid list of quote templates whose TemplateQuoteListInfo rows carry cells
 * for the quote number, template description and region, plus the creation date. Attributes on
 * each property tie it to SQL columns and a display style. Static properties give the report key,
 * root object type, row type and ID property name for the list.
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
  /// of quotes
  /// </summary>
  [Serializable()]
  public partial class TemplateQuoteList : ReadOnlyCollectionBase
  {
    #region Business Methods

    [Serializable()]
    public struct TemplateQuoteListInfo
    {
        /// <summary>
        /// mQuoteWorkorder is the identifying cell: its Value decides equality and lookups, and its
        /// Display is returned by the Guid indexer.
        /// </summary>
        internal GridNameValueCellItem mQuoteWorkorder;
        internal GridNameValueCellItem mDescription;
        internal SmartDate mDateCreated;
        internal GridNameValueCellItem mRegion;
        [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuoteTemplate, CompareAs = CompareType.StringToInt32)]
        public GridNameValueCellItem LT_O_WorkorderQuote
        {
            get { return mQuoteWorkorder; }
        }
        [SqlColumnName("aWorkorder.aTemplateDescription", "aWorkorder.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderServiceTemplate)]
        public GridNameValueCellItem LT_Workorder_Label_TemplateDescription
        {
            get { return mDescription; }
        }

        /// <summary>
        /// Reads mDateCreated.DBValue, so the created column reaches the grid as an object; no
        /// SqlColumnName is declared for it.
        /// </summary>
        [Display(DisplayType.DateTime)]
        public object LT_WorkorderQuote_Label_Created
        {
            get { return mDateCreated.DBValue; }
        }
        [SqlColumnName("aRegion.aName", "aRegion.aID")]
        [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
        public GridNameValueCellItem LT_O_Region
        {
            get { return mRegion; }
        }

        public bool Equals(TemplateQuoteListInfo obj)
        {
            return (mQuoteWorkorder.Value.Equals(obj.mQuoteWorkorder.Value));
        }

    }

    public TemplateQuoteListInfo this[int Item] 
    { 
      get 
      {
        return (TemplateQuoteListInfo)(List[Item]);
      }
    }


    /// <summary>
    /// Walks the rows in order and returns the first matching display text; a missing ID yields
    /// "Missing: " and the ID instead of throwing.
    /// </summary>
    public string this[Guid ItemID] 
    {
        get
        {
          foreach (TemplateQuoteListInfo item in List)
          {
              if (item.mQuoteWorkorder.Value == ItemID)
              {
                return item.mQuoteWorkorder.Display;
              }
          }
          return "Missing: "+ItemID.ToString();
      }
    } 

    

    /// <summary>
    /// Matches by quote workorder ID only, via the struct's Equals.
    /// </summary>
    public bool Contains(TemplateQuoteListInfo obj)
    {
      foreach (TemplateQuoteListInfo item in List)
      {
        if (item.Equals(obj))
          return true;
      }
      return false;
    }

    public static string ReportKey
    {
      get { return "TemplateQuoteList"; }
    }

    public static string DetailedReportKey
    {
      get { return ""; }
    }

    public static RootObjectTypes BaseObjectType
    {
      get { return RootObjectTypes.WorkorderQuoteTemplate; }
    }

    public static Type ListRecordType
    {
      get { return typeof(TemplateQuoteListInfo); }
    }

    public string LocaleKey
    {
      get { return "WorkorderQuote.Label.List"; }
    }

    /// <summary>
    /// IDField names LT_O_WorkorderQuote as the property carrying the row ID, and IDFieldDetailed
    /// reuses it.
    /// </summary>
    public static string IDField
    {
      get { return "LT_O_WorkorderQuote"; }
    }

    public static string IDFieldDetailed
    {
      get { return IDField; }
    }
		#endregion

    #region Factory Methods

    protected TemplateQuoteList() 
    {
      //prevent direct creation
    }

    
    #endregion

    #region Data Access

    //public partial so data access part is in separate file

    #endregion
}
}
