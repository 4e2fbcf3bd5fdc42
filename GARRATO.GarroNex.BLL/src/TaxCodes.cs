/*
 * Holds the editable collection of TaxCode objects. GetItems sends an empty Criteria through
 * DataPortal.Fetch, which lands in DataPortal_Fetch and loads every aTaxCode row as a TaxCode.
 * Callers then add, find and remove items. DataPortal_Update saves the items in deletedList and
 * then those still in the list, all within one database transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using GARRATO.GarroNex.BLL;

namespace GARRATO.GarroNex.BLL
{
  [Serializable()]
  public class TaxCodes : BusinessCollectionBase
  {
		#region Business Methods

    /// <summary>
    /// Position lookup that casts the stored entry back to TaxCode.
    /// </summary>
    public TaxCode this[int Item] 
    {
      get 
      {
        return (TaxCode)(List[Item]);
      }
    }            

		#endregion

    #region Persistence overrides

    #region Factory METHODS
    private TaxCodes()
    { 
      AllowSort = false;
      AllowFind = true;
      AllowEdit = true;
      AllowNew = true;
      AllowRemove = true;
    }
    public string LocaleKey
    {
      get
      {
        return "TaxCode.Label.List";
      }
    }

    #endregion

    public void Remove(TaxCode obj)
    {
      List.Remove(obj);
    }

    /// <summary>
    /// Finds the first item with this ID and removes it only after the loop, since changing the
    /// list while enumerating it would break the foreach; an unknown ID leaves the list unchanged.
    /// </summary>
    public void Remove(Guid ID)
    {
      TaxCode obj = null;
      foreach (TaxCode item in List)
      {
        if (item.ID == ID)
        {
          obj = item;
          break;
        }
      }
      if (obj != null)
        Remove(obj);
    }

    public TaxCode Add()
    {
      TaxCode obj = TaxCode.NewItem();
      List.Add(obj);
      return obj;
    }

    public void Add(TaxCode obj)
    {
      List.Add(obj);
    }

    /// <summary>
    /// This override and Add() both create the item with TaxCode.NewItem and append it, so either
    /// path yields a fresh item already in the list.
    /// </summary>
    protected override object OnAddNew()
    {
      TaxCode obj = TaxCode.NewItem();
      this.List.Add(obj);
      return obj;
    }

    public bool Contains(TaxCode obj)
    {
      foreach (TaxCode item in List)
      {
        if (item.Equals(obj))
          return true;
      }
      return false;
    }

    /// <summary>
    /// Searches deletedList instead of the live list, using the same Equals test as Contains.
    /// </summary>
    public bool ContainsDeleted(TaxCode obj)
    {
      foreach (TaxCode item in deletedList)
      {
        if (item.Equals(obj))
          return true;
      }
      return false;
    }

    
    public static string ReportKey
    {
      get { return "TaxCodes"; }
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria 
    { 
      public Criteria()
      {}
    }

    public static TaxCodes GetItems()
    {
      TaxCodes tmp = new TaxCodes();
      return ((TaxCodes)(DataPortal.Fetch(new Criteria()))); 
    }

    protected override void DataPortal_Fetch(object Criteria)
        {                        
          Criteria crit = (Criteria)Criteria;
          using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aTaxCode;"))
          {
            while (dr.Read()) {
              List.Add(TaxCode.GetItem(dr));
            }
          }
        } 

        /// <summary>
        /// Deleted items are written first, then every live item, all on the same transaction tr;
        /// any exception rolls the whole batch back and is rethrown to the caller, so nothing is
        /// committed partially.
        /// </summary>
        protected override void DataPortal_Update()
        {            
          //use a transaction object to handle this
          using (IDbConnection cn = DBUtil.DB.GetConnection())
          {
            cn.Open();
            IDbTransaction tr = cn.BeginTransaction();

            try
            {
              //deletes first
              foreach (TaxCode item in deletedList)
              {
                item.Update(tr);
              }
              deletedList.Clear();

              foreach (TaxCode item in List)
              {
                item.Update(tr);
              }
              
              //commit it
              tr.Commit();
            }
            //if there is a problem rollback and let it go
            catch
            {
              tr.Rollback();
              throw;
            }
          }//using
        }


    #endregion    



   
  }

}
