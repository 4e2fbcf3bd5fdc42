using System;
using System.Security;
using System.Data;          //needed for IDbConnection and T-SQL related
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
/// Collection of UserSkill objects.
/// </summary>
[Serializable()]
public class UserSkills : BusinessCollectionBase //must be public per Microsoft
{
    #region Constructor

        //private to force use of factory methods
        private UserSkills()
    {
        AllowSort = false;
        AllowFind = true;
        AllowEdit = true;
        AllowNew = true;
        AllowRemove = true;
    }

        #endregion //Constructor

#region Properties

//Use this for keeping track of overall object sorts so app screen can automatically set
//its current sort to last used sort and can localize the named sort sets
public string LocaleKey
{
    get {return "UserSkill.Label.List";}
}

//The following properties are optimized for use with ADO.NET binding

//Typed Item
public UserSkill this[int Item]
{
    get { return (UserSkill)List[Item]; }
}

#endregion //Properties

#region Public Methods



//Remove a specific item from the collection
public void Remove(UserSkill obj)
{
    List.Remove(obj);
}

//Remove a specific item from the collection by PK
public void Remove(Guid ID)
{
    UserSkill brToRemove = null;

    foreach (UserSkill br in this)
    {
        if (br.ID == ID)
        {
            brToRemove = br;
            break;
        }
    }
    if (brToRemove != null)
    {
        Remove(brToRemove);
    }
}

#region Add

//Add a new UserSkill
public UserSkill Add()
{
    UserSkill o = UserSkill.NewItem();
    this.List.Add(o);
    return o;
}

public void Add(UserSkill obj)
{
    this.List.Add(obj);
}

#endregion //Add

#region OnAddNew
//this is here so that windows controls which bind to the list
//get a properly created new item when they add one

protected override object OnAddNew()
{
    UserSkill n = UserSkill.NewItem();
    this.List.Add(n);
    return n;

}
#endregion

#region Contains

//Return true if the list contains this UserSkill
public bool Contains(UserSkill obj)
{
    foreach (UserSkill sni in List)
    {
        if (sni.Equals(obj))
            return true;
    }

    return false;
}
#endregion //Contains

#region ContainsDeleted

//Return true if the deleted list contains an item
public bool ContainsDeleted(UserSkill obj)
{
    foreach (UserSkill sni in deletedList)
    {
        if (sni.Equals(obj))
            return true;
    }

    return false;
}

#endregion //ContainsDeleted

#endregion //Methods

#region Factory Methods

//Use GetItems() to retrieve an existing UserSkill collection.
public static UserSkills GetItems()
{
    new UserSkills();
    return (UserSkills)DataPortal.Fetch(new Criteria());
}

#endregion //factories

#region Data Access



//Create a new criteria object. Use object properties to pass parameters to get specific data sets.
[Serializable()]
private class Criteria
{
    public Criteria()
    {

    }
}

protected override void DataPortal_Fetch(object Criteria)
{
    Criteria crit = (Criteria)Criteria;
    SafeDataReader dr = null;
    try
    {
        dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUserSkill ORDER BY ANAME;");

        while (dr.Read())
            List.Add(UserSkill.GetItem(dr));
    }
    finally
    {
        if (dr != null)
            dr.Close();
    }
}

//Saves all changes in the collection in a single transaction
protected override void DataPortal_Update()
{


    using (IDbConnection cn = DBUtil.DB.GetConnection())
    {
        cn.Open();

        // Obtain a transaction
        IDbTransaction tr = cn.BeginTransaction();
        try
        {
            //first process the deletions
            foreach (UserSkill sni in deletedList)
                sni.Update(tr);

            //Clear the deleted list
            deletedList.Clear();

            //now process any additions or changes
            foreach (UserSkill sni in List)
                sni.Update(tr);
            // commit the transaction
            tr.Commit();
        }
        catch
        {
            // rollback the transaction if there were any errors
            tr.Rollback();
            // rethrow the exception so that calling code will get it.
            throw;
        }
    }


}
#endregion //Data Access
} //class

} //ns
