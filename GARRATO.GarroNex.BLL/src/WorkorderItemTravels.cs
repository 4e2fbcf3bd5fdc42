/*
 * Holds the travel entries of one work order item and drives their loading, saving and bulk
 * deletion. GetItems fills the list from the parent item's rows when the user has any right to
 * travel items, and it builds each entry through WorkorderItemTravel.GetItem. Update saves the
 * removed entries first and clears that list, then saves the current ones, all in the caller's
 * transaction. DeleteItems works on the database alone: it reverses bank entries and removes
 * keywords before deleting every travel row of the item. Lookups match entries by ID, and the
 * string overloads first parse the text as a GUID, which throws on malformed input.
 */
using System;

using System.Data;
using System.Data.SqlClient;
using System.Collections;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Resources;



namespace GARRATO.GarroNex.BLL {
    #region WorkorderTravels

    [Serializable()]
    public class WorkorderItemTravels : BusinessCollectionBase
    {
        /// <summary>
        /// Private, so only NewItems and GetItems create the collection. It is marked as a child,
        /// with sorting off and find, edit, add and remove allowed.
        /// </summary>
        private WorkorderItemTravels()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;

        }
        #region INDEXER

        /// <summary>
        /// Allow access to this list via an indexer
        /// </summary>

        public WorkorderItemTravel this[int Item]
        {
            get { return (WorkorderItemTravel)List[Item]; }
        }

        /// <summary>
        /// Searches the list in order for a matching ID and returns null when no entry matches.
        /// </summary>
        public WorkorderItemTravel this[String TravelID]
        {
            get
            {
                Guid tid = new Guid(TravelID);
                foreach (WorkorderItemTravel e in List)
                    if (e.ID == tid) return e;
                return null;
            }
        }
        public WorkorderItemTravel this[Guid TravelID]
        {
            get
            {
                foreach (WorkorderItemTravel e in List)
                    if (e.ID == TravelID) return e;
                return null;
            }
        }


        public void Remove(WorkorderItemTravel obj)
        {
            List.Remove(obj);
        }

        public void Remove(String TravelID)
        {
            Guid tid = new Guid(TravelID);
            Remove(tid);

        }
        /// <summary>
        /// Removes the first entry with the given ID, and does nothing when none matches.
        /// </summary>
        public void Remove(Guid TravelID)
        {
            WorkorderItemTravel t = null;
            foreach (WorkorderItemTravel obj in List)
                if (obj.ID == TravelID)
                {
                    t = obj;
                    break;
                }
            if (t != null) Remove(t);
        }
        #endregion

        #region ADD

        /// <summary>
        /// NewItem enforces the create rights and can throw a SecurityException before anything is
        /// added to the list.
        /// </summary>
        public WorkorderItemTravel Add(WorkorderItem obj)
        {
            WorkorderItemTravel item = WorkorderItemTravel.NewItem(obj);
            List.Add(item);
            return item;
        }

        #endregion
        #region READONLY
        /// <summary>
        /// Once RO is true, it stays true for the rest of the loop. When the method is called with
        /// false, the first entry replaces it with the rights test, so every entry becomes
        /// read-only exactly when the user is below ReadWrite.
        /// </summary>
        public void SetReadOnly(bool RO)
        {
            foreach (WorkorderItemTravel s in this)
            {
                //if readonly is false then check with rights to see if this should be set readonly
                if (!RO) RO = (AyaBizUtils.Right("Object.WorkorderItemTravel") < (int)SecurityLevelTypes.ReadWrite);
                s.SetReadOnly(RO);
            }
        }
        #endregion
        #region CONTAINS

        /// <summary>
        /// Equality is by ID, so a different instance with the same ID counts as contained.
        /// </summary>
        public bool Contains(WorkorderItemTravel obj)
        {
            foreach (WorkorderItemTravel e in List)
                if (e.Equals(obj)) return true;
            return false;
        }

        public bool Contains(String TravelID)
        {
            Guid tid = new Guid(TravelID);
            foreach (WorkorderItemTravel e in List)
                if (e.ID == tid) return true;
            return false;
        }

        /// <summary>
        /// Looks only at entries that were removed from the list and not yet saved; Update clears
        /// them.
        /// </summary>
        public bool ContainsDeleted(WorkorderItemTravel obj)
        {
            foreach (WorkorderItemTravel e in deletedList)
                if (e.Equals(obj)) return true;
            return false;
        }
        public bool ContainsDeleted(String TravelID)
        {
            Guid tid = new Guid(TravelID);
            foreach (WorkorderItemTravel e in deletedList)
                if (e.ID == tid) return true;
            return false;
        }
        #endregion
        #region FACTORY METHODS

        internal static WorkorderItemTravels NewItems()
        {
            return new WorkorderItemTravels();
        }

        /// <summary>
        /// Without any right to travel items, the collection comes back empty rather than throwing.
        /// </summary>
        internal static WorkorderItemTravels GetItems(WorkorderItem obj)
        {
            WorkorderItemTravels wot = new WorkorderItemTravels();
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemTravel) > (int)SecurityLevelTypes.NoAccess)
                wot.Fetch(obj);
            return wot;
        }

        /// <summary>
        /// Private method to fill object from database
        /// </summary>
        private void Fetch(WorkorderItem obj)
        {
            SafeDataReader dr = null;
            try
            {                
                // Each row is built by GetItem, which still throws if the parent item's header
                // rights are NoAccess.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderItemTravel WHERE aWorkorderItemID=@ID", obj.ID);
                while (dr.Read()) List.Add(WorkorderItemTravel.GetItem(dr, obj));
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion

        #region UPDATE

        /// <summary>
        /// Internal update method to update all the collection objects and limited parent fields in the database
        /// </summary>
        /// <param name="tr">Transaction connection</param>
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            //Removes
            foreach (WorkorderItemTravel woz in deletedList)
                woz.Update(obj, tr);

            // The list is cleared only after every deleted entry has run its Update. A failure
            // before this line leaves the list intact.
            deletedList.Clear();

            //Adds/Updates
            foreach (WorkorderItemTravel woz in this)
                woz.Update(obj, tr);
        }
        /// <summary>
        /// Transactional delete called from WorkorderItem delete method
        /// </summary>
        /// <param name="WorkorderItemID"></param>
        /// <param name="transaction"></param>
        internal static void DeleteItems(Guid WorkorderItemID, IDbTransaction transaction)
        {
            //reverse bank entries

            //delete listing
            SafeDataReader dr = null;
            // Bank IDs and entry IDs are gathered first, and only non-empty bank IDs are kept. The
            // reader is closed before the reversals and keyword removals run in the same
            // transaction.
            System.Collections.ArrayList cleanupBankID = new System.Collections.ArrayList();
            System.Collections.ArrayList cleanupKeywordOnID = new System.Collections.ArrayList();
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aServiceBankID FROM aWorkorderItemTravel WHERE aWorkorderItemID=@ID", WorkorderItemID, transaction);

                while (dr.Read())
                {
                    //add for historical bank removal
                    if (dr.GetGuid("aServiceBankID") != Guid.Empty)
                        cleanupBankID.Add(dr.GetGuid("aServiceBankID"));

                    //add for keyword removal
                    cleanupKeywordOnID.Add(dr.GetGuid("aID"));
                }
                dr.Close();

                //delete service banks (reversed ones)
                foreach (Guid gid in cleanupBankID)
                    ServiceBank.ReverseItem(gid, transaction);

                //delete keywords
                foreach (Guid gid in cleanupKeywordOnID)
                    DBUtil.RemoveKeywords(transaction, RootObjectTypes.WorkorderItemTravel, gid);

            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            //delete the row
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aWorkorderItemTravel WHERE aWorkorderItemID=@ID;");
            // One statement then deletes every travel row of the item.
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);


        }

        #endregion



    }

    #endregion
}
