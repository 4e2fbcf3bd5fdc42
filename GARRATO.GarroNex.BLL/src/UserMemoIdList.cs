/*
 * Loads the ids of all memos addressed to one user into a read-only list. GetList sends the user
 * id through the DataPortal to DataPortal_Fetch, which selects memo ids whose ATOID matches. Each
 * item carries only that id, so the Guid indexer and Contains serve as membership checks.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

[Serializable()]
public class UserMemoIdList: CSLA.ReadOnlyCollectionBase
{
    #region Data structure
    /// <summary>
    /// Holds only the memo id. The field is public, unlike the internal fields of the other list
    /// items here.
    /// </summary>
    [Serializable]
    public struct UserMemoIdListInfo
    {
        public Guid mID;

        public bool Equals(UserMemoIdListInfo obj)
        {
            return this.mID.Equals(obj.mID);
        }
    }
    #endregion

    protected UserMemoIdList(){}

    #region Properties


    public UserMemoIdListInfo this[int Item]
    {
        get { return ((UserMemoIdListInfo)(List[Item])); }
    }

    public UserMemoIdListInfo this[Guid ItemID]
    {
        get
        {
            foreach(UserMemoIdListInfo child in List)
                if(child.mID == ItemID)
                    return child;
            // Throws when the id is not in the list; Contains avoids the exception.
            throw new ArgumentException("UserMemoIdList: ID not found:\r\n" + ItemID.ToString());
        }
    }

    public bool Contains(UserMemoIdListInfo obj)
    {
        foreach(UserMemoIdListInfo child in List)
            if(child.Equals(obj))
                return true;
        return false;
    }

    #endregion
    #region Factory Methods
    /// <summary>
    /// Get a list of UserMemoIdList's
    /// </summary>
    
    public static UserMemoIdList GetList(Guid UserId)
    {
        return (UserMemoIdList)(DataPortal.Fetch(new Criteria(UserId)));
    }
    #endregion

    #region Data Access

    [Serializable()]
    private class Criteria
    {
        public Guid ID;
        public Criteria(Guid _ID)
        {
            this.ID = _ID;
        }
    }
	protected override void DataPortal_Fetch(object Criteria)
    {
        // @ID is bound to the user id passed to GetList.
        var sql = "SELECT AMEMO.AID FROM AMEMO WHERE ATOID=@ID";
        
        SafeDataReader dr = null;
        try
        {
            dr = DBUtil.GetReaderFromSQLString(sql, ((Criteria)Criteria).ID);
            while (dr.Read())
            {
                UserMemoIdListInfo tmp = new UserMemoIdListInfo();
                tmp.mID = dr.GetGuid("aID");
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
