// UserMRUs: the collection of a user's most recently used records (AyaBizUtils.MRU), missing from the shipped
// files; written from its callers (Add/Remove after fetch and delete, Save at logout, MRU view in the desktop)
// over the existing child object UserMRU and its table aUserMRU.
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class UserMRUs : BusinessCollectionBase
    {
        /// <summary>How many records the list keeps.</summary>
        private const int MaxItems = 20;

        private Guid mUserID;

        private UserMRUs()
        {
        }

        public Guid UserID
        {
            get { return mUserID; }
        }

        public UserMRU this[int index]
        {
            get { return (UserMRU)List[index]; }
        }

        /// <summary>Puts the record at the top of the list (once), dropping the oldest beyond the limit.</summary>
        public void Add(RootObjectTypes objectType, Guid objectID)
        {
            if (objectID == Guid.Empty || mUserID == Guid.Empty)
                return;
            Remove(objectType, objectID);
            List.Insert(0, UserMRU.NewItem(objectType, objectID));
            while (List.Count > MaxItems)
                List.RemoveAt(List.Count - 1);
        }

        public void Remove(RootObjectTypes objectType, Guid objectID)
        {
            for (int i = List.Count - 1; i >= 0; i--)
            {
                UserMRU m = (UserMRU)List[i];
                if (m.ObjectType == objectType && m.ObjectID == objectID)
                    List.RemoveAt(i);
            }
        }

        /// <summary>The list as rows (ObjectType, ObjectID, Description, Created), newest first.</summary>
        public DataView MRU
        {
            get
            {
                DataTable t = new DataTable("MRU");
                t.Columns.Add("ObjectType", typeof(RootObjectTypes));
                t.Columns.Add("ObjectID", typeof(Guid));
                t.Columns.Add("Description", typeof(string));
                t.Columns.Add("Created", typeof(DateTime));
                foreach (UserMRU m in List)
                    t.Rows.Add(m.ObjectType, m.ObjectID, m.Description, m.Created);
                return t.DefaultView;
            }
        }

        public static UserMRUs GetItems(Guid userID)
        {
            return (UserMRUs)DataPortal.Fetch(new Criteria(userID));
        }

        [Serializable()]
        private class Criteria
        {
            public Guid UserID;
            public Criteria(Guid userID)
            {
                UserID = userID;
            }
        }

        protected void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            mUserID = crit.UserID;
            if (mUserID == Guid.Empty)
                return;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aObjectID, aObjectType, aCreated, aUserID FROM aUserMRU WHERE aUserID=@ID ORDER BY aCreated DESC", mUserID);
                while (dr.Read())
                    List.Add(UserMRU.GetItem(dr));
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        protected void DataPortal_Update()
        {
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    foreach (UserMRU m in deletedList)
                        m.Update(tr);
                    deletedList.Clear();
                    foreach (UserMRU m in List)
                        m.Update(tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
            }
        }
    }
}
