/*
 * Holds the form settings for one user and saves them as a unit. GetItems fetches every
 * aUIUserFormSetting row for that user and wraps each one as a child through
 * UIUserFormSetting.GetItem. DataPortal_Update passes one transaction to each child's Update,
 * deleted children first and active ones after, and commits once at the end. Lookups here match
 * either on FormName alone or on the children's Equals, which compares user and form name.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.BLL;
using GARRATO.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 			GarroNex User form layout persistence Collection container
    /// 		</summary>
    [Serializable()]
public class UIUserFormSettings: BusinessCollectionBase
{
    private UIUserFormSettings()
    {
    }

    public string LocaleKey
    {
        get { return "UIUserFormSetting.Label.List"; }
    }

    public UIUserFormSetting this[int Item]
    {
        get { return (UIUserFormSetting)base.List[Item]; }
    }

    #region collection business methods

    public UIUserFormSetting this[string FormName]
    {
        get
        {
            // A linear scan that returns the first child with this form name, or null when none
            // matches.
            for (int x = 0; x < base.List.Count; x++)
                if (((UIUserFormSetting)base.List[x]).FormName == FormName)
                    return ((UIUserFormSetting)base.List[x]);
            return null;
        }
    }

    public void Remove(UIUserFormSetting obj)
    {
        base.List.Remove(obj);
    }
    public void Remove(string FormName)
    {
        // Walks backwards so that removing an item does not shift indexes still to be visited;
        // every child with the name is removed, not only the first.
        for (int x = base.List.Count - 1; x >= 0; x--)
        {
            if (((UIUserFormSetting)base.List[x]).FormName == FormName)
                base.List.Remove(((UIUserFormSetting)base.List[x]));
        }
    }

    public UIUserFormSetting Add(string FormName)
    {
        UIUserFormSetting obj = UIUserFormSetting.NewItem(FormName);
        base.List.Add(obj);
        return obj;
    }

    /// <summary>
    /// Adds a copy rather than the given object. The copy keeps the form name and layout but is
    /// owned by the current thread's user, and because it is new it will be inserted on save.
    /// </summary>
    public UIUserFormSetting Add(UIUserFormSetting obj)
    {
        UIUserFormSetting cfs = UIUserFormSetting.NewItem(obj.FormName);
        cfs.UserID = User.CurrentThreadUserID;
        cfs.Layout = obj.Layout;
        base.List.Add(cfs);
        return cfs;
    }

    public Boolean Contains(UIUserFormSetting obj)
    {
        // Matches by Equals, meaning the same user and form name, rather than by reference.
        foreach (UIUserFormSetting item in base.List)
            if (item.Equals(obj))
                return true;
        return false;
    }

    /// <summary>
    /// Returns true if the collection contains a setting for the form in question
    /// </summary>
    /// <param name="FormName"></param>
    /// <returns></returns>
    public Boolean Contains(String FormName)
    {
        foreach (UIUserFormSetting item in base.List)
            if ( item.FormName == FormName )
                return true;
        return false;
    }

    /// <summary>
    /// Returns true if the deleted list contains the object in question
    /// </summary>
    /// <param name="obj"></param>
    /// <returns></returns>
    public Boolean ContainsDeleted(UIUserFormSetting obj)
    {
        // Searches deletedList, the children pending deletion that DataPortal_Update processes
        // before the active list.
        foreach (UIUserFormSetting item in deletedList)
            if (item.Equals(obj))
                return true;
        return false;
    }
    #endregion

    #region factory methods
    public static UIUserFormSettings NewItems()
    {
        return new UIUserFormSettings();
    }

    public static UIUserFormSettings GetItems(Guid UserID)
    {
        UIUserFormSettings col = new UIUserFormSettings();
        return (UIUserFormSettings)DataPortal.Fetch(new Criteria(UserID));
    }
    #endregion

    #region Data Access Retrieve

    [Serializable()]
    private class Criteria
    {
        public Criteria(Guid _UserID)
        {
            UserID = _UserID;
        }
        public Guid UserID;
    }
    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        SafeDataReader dr = null;
        try
        {
            // The user ID is bound to @ID, and each row read becomes one child that is already
            // marked old.
            dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUIUserFormSetting WHERE aUserID=@ID", crit.UserID);
            while (dr.Read())
            {
                List.Add(UIUserFormSetting.GetItem(dr));
            }

        }
        finally
        {
            if (dr != null)
                dr.Close();
        }
    }

    protected override void DataPortal_Update()
    {
        //update each child on delete list, then on update/insert list
        using (IDbConnection cn = DBUtil.DB.GetConnection())
        {
            cn.Open();
            // A single transaction covers every child, and Update on a clean child returns without
            // touching the database.
            IDbTransaction tr = cn.BeginTransaction();
            try
            {
                foreach (UIUserFormSetting item in deletedList)            //update each child on delete list
                    item.Update(tr);

                //clear the deleted list so deleted items marked new aren't saved again later
                deletedList.Clear();
                // Active children are saved after deletions. A form removed and re-added under the
                // same user and name therefore has its old row deleted before the new row is
                // inserted.
                foreach (UIUserFormSetting item in List)                    //now update each on active list
                    item.Update(tr);
                tr.Commit();
            }
            catch
            {
                // A failure in any child undoes all deletes and saves in this batch, and the
                // exception is rethrown.
                tr.Rollback();
                throw;
            }
        }
    }

    #endregion
}
}
