using System;
using System.Data;
using System.Data.SqlClient;
using System.Security;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// Workorder Item Scheduled users collection business object.
    /// </summary>
    /// <remarks>
    /// No special authorization required for this collection and
    /// its objects
    /// </remarks>
    [Serializable()]
    public class WorkorderItemScheduledUsers : BusinessCollectionBase
    {

        #region Business Methods

        /// <summary>
        /// Provides indexed access and enforces typing to the collection.
        /// </summary>
        public WorkorderItemScheduledUser this[int Item]
        {
            get
            {
                return (WorkorderItemScheduledUser) List[Item];
            }
        }

        private WorkorderItemScheduledUsers()
        {
            //prevent direct creation
            //MarkAsChild tells CSLA this belongs to a parent
            MarkAsChild();
            //The following values allow user interface elements
            //to walk thru the collection safely as if it were
            //just another row in a resultset - since they come
            //in from the server as a Collection and not a resultset
            //Can't sort anyway since it's not an editable collection
            //you would have to utilize the asSortedBindingList() method convert to a bindinglist first
            //But more importantly we would also need to specify how to handle column names in the sort
            //since the physical tables are different and so the field names are different as well, so
            //the column names on which to sort would have to be specified in the context of the expression
            //given the joins so that it would know to sort by aTable1Primary.afield or aTable2Primary.afield upon request
            //i.e. "sort by ticket id descending" must know that it should sort by
            //aClientRequest.HeadOffice or aWorkorderItem.HeadOffice
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }


        /// <summary>
        /// Provides text indexed access to the collection
        /// </summary>
        /// <remarks>
        /// Use to get a Workorder Item Scheduled User in the collection 
        /// using its string represented GUID ID
        /// </remarks>
        public WorkorderItemScheduledUser this[string WorkorderItemScheduledUserID]
        {
            get
            {
                Guid GID = new Guid(WorkorderItemScheduledUserID);
                foreach (WorkorderItemScheduledUser x in List)
                {
                    if (x.ID == GID)
                        return x;
                }
                return null;
            }
        }
        /// <summary>
        /// Provides Guid indexed access to the collection
        /// </summary>
        /// <remarks>
        /// Use to get the object in the collection using its Guid ID 
        /// </remarks>
        public WorkorderItemScheduledUser this[Guid WorkorderItemScheduledUserID]
        {
            get { return this[WorkorderItemScheduledUserID.ToString()]; }
        }

        /// <summary>
        /// Removes a Workorder Item Scheduled User from the collection
        /// </summary>
        /// <param name="obj">
        /// A Workorder Item Scheduled User business object to remove from the collection
        /// </param>
        public void Remove(WorkorderItemScheduledUser obj)
        {
            List.Remove(obj);
        }
        /// <summary>
        /// Removes a Workorder Item Scheduled User from the collection
        /// </summary>
        /// <param name="WorkorderItemScheduledUserID">The GUID of the WorkorderItemScheduledUser to remove from the collection</param>
        public void Remove(string WorkorderItemScheduledUserID)
        {
            Remove(new Guid(WorkorderItemScheduledUserID));
        }
        /// <summary>
        /// Removes a Workorder Item Scheduled User from the collection
        /// </summary>
        /// <param name="WorkorderItemScheduledUserID">The Guid of the WorkorderItemScheduledUser to remove from the collection</param>
        public void Remove(Guid WorkorderItemScheduledUserID)
        {
            WorkorderItemScheduledUser item = null;
            foreach (WorkorderItemScheduledUser tkp in List)
            {
                if (tkp.ID == WorkorderItemScheduledUserID)
                {
                    item = tkp;
                    break;
                }
            }
            if (item != null)
                List.Remove(item);
        }

        /// <summary>
        /// Adds a Workorder Item Scheduled User to the collection
        /// </summary>
        /// <param name="obj">Parent workorder item of the new object</param>
        /// <returns>The new Workorder Item Scheduled User object</returns>
        public WorkorderItemScheduledUser Add(WorkorderItem obj)
        {
            WorkorderItemScheduledUser x = WorkorderItemScheduledUser.NewItem(obj);
            List.Add(x);
            return x;
        }

        public void SetReadOnly(bool RO)
        {
            foreach (WorkorderItemScheduledUser w in List)
            {
                //if not already RO and if within this collection's RO
                if (!RO)
                    RO = AyaBizUtils.Right("Object.WorkorderItemScheduledUser") < (int)SecurityLevelTypes.ReadWrite;
                w.SetReadOnly(RO);
            }
        }

        /// <summary>
        /// Returns true if this collection contains an object equivalent to the supplied item.
        /// </summary>
        /// <param name="obj">The Workorder Item Scheduled User to look for in the collection</param>
        /// <returns>True if the collection contains the item</returns>
        public bool Contains(WorkorderItemScheduledUser obj)
        {
            foreach (WorkorderItemScheduledUser x in List)
                if (x.Equals(obj))
                    return true;
            return false;
        }
        /// <summary>
        /// Returns true if this collection contains an object equivalent to the supplied item.
        /// </summary>
        /// <param name="WorkorderItemScheduledUserID">The GUID of the Workorder Item Scheduled User to look for in the collection</param>
        /// <returns>True if the collection contains the item</returns>
        public bool Contains(string WorkorderItemScheduledUserID)
        {
            Guid g = new Guid(WorkorderItemScheduledUserID);
            foreach (WorkorderItemScheduledUser x in List)
                if (x.ID == g)
                    return true;
            return false;
        }

        /// <summary>
        /// Returns true if this collection contains an object equivalent to the supplied item.
        /// </summary>
        /// <param name="obj">The Workorder Item Scheduled User to match against items in the deleted collection</param>
        /// <returns>True if an equivalent item is found in the deleted collection</returns>
        public bool ContainsDeleted(WorkorderItemScheduledUser obj)
        {
            foreach (WorkorderItemScheduledUser x in deletedList)
                if (x.Equals(obj))
                    return true;
            return false;
        }
        /// <summary>
        /// Returns true if this collection contains an object equivalent to the supplied item.
        /// </summary>
        /// <param name="WorkorderItemScheduledUserID">The GUID of the Workorder Item Scheduled User to match against items in the deleted collection</param>
        /// <returns>True if an item equivalent to the supplied GUID is found in the collection</returns>
        public bool ContainsDeleted(string WorkorderItemScheduledUserID)
        {
            Guid g = new Guid(WorkorderItemScheduledUserID);
            foreach (WorkorderItemScheduledUser x in deletedList)
                if (x.ID == g)
                    return true;
            return false;
        }



        #endregion

        #region Client-side code
        // These methods are marked internal so that they are not
        // available to the UI directly. These are the methods that
        // the UI developer calls to get and update a collection object
        // but those methods use these methods to do the actual work
        // of invoking the DataPortal.
        // 
        // The CSLA .NET templates generate these methods to get
        // a client-side object (used for an empty object, or a child
        // object), to get an object using a given criteria, and to
        // update or delete an object. Note that these calls do nothing
        // but invoke the DataPortal on behalf of the UI developer.
        // 
        // You are encouraged to add your own methods to provide various
        // import and export functions - for example to deserialize
        // the object from XML, or in some cases to support Xml Web
        // service calls and return serialized objects as results.

        internal static WorkorderItemScheduledUsers NewItems()
        {
            return new WorkorderItemScheduledUsers();
        }

        /// <summary>
        /// Returns a collection containing all Workorder Item Scheduled Users that exist in persistant storage that the user has authorization to see
        /// </summary>
        internal static WorkorderItemScheduledUsers GetItems(WorkorderItem obj)
        {
            WorkorderItemScheduledUsers tkpc = new WorkorderItemScheduledUsers();
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) > (int)SecurityLevelTypes.NoAccess)
                tkpc.Fetch(obj);
            return tkpc;
        }

        private void Fetch(WorkorderItem obj)
        {
            SafeDataReader dr = null;
            try
            {
                //Note that we are retrieving a reader object and then filling our child collection from it here
                //instead of lazy loading -- this is to avoid multiple connections, but this isn't critical, lazy loading would work fine too.
                dr = DBUtil.GetReaderFromSQLString(@"SELECT * FROM aWorkorderItemScheduledUser WHERE aWorkorderItemID=@ID",obj.ID);
                while (dr.Read())
                {
                    List.Add(WorkorderItemScheduledUser.GetItem(dr, obj));
                }
            }
            finally
            {
                if (dr != null) dr.Close();
            }
        }


        //called when parent saves
        //called inside the parents open transaction so that it all succeeds or rolls back together
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            foreach (WorkorderItemScheduledUser x in deletedList)
            {
                x.Update(obj, tr);
            }
            deletedList.Clear();
            foreach (WorkorderItemScheduledUser x in List)
            {
                x.Update(obj, tr);
            }
        }

        internal static void DeleteItems(Guid WorkorderItemID, IDbTransaction transaction)
        {
            string sql =
            @"DELETE FROM aWorkorderItemScheduledUser WHERE aWorkorderItemID=@ID;";

            //Instantiate a DBCommandWrapper
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(sql);
            //Add parameters
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            //Execute
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);
        }

        #endregion

    }
}
