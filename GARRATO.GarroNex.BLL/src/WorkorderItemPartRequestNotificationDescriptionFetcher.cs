/*
 * Supplies two parts of the part-request domain. The first is a read-only fetcher that loads the
 * client name, workorder number, part name, and requested and received quantities for one part
 * request. The second is the editable child collection of part requests belonging to a workorder
 * item. The fetcher is loaded through DataPortal.Fetch with a Criteria holding the request ID. The
 * collection is created empty by NewItems or filled by GetItems, keeps removed children in
 * deletedList, and writes changes back through Update inside the caller's transaction. DeleteItems
 * removes all requests of a workorder item directly in the database, after checking that none is
 * still on order.
 */
using System;
using System.ComponentModel;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Collections.Generic;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class WorkorderItemPartRequestNotificationDescriptionFetcher : ReadOnlyBase
    {
        /// <summary>
        /// Private, so instances come only from GetItem through the data portal.
        /// </summary>
        private WorkorderItemPartRequestNotificationDescriptionFetcher() { }

        /// <summary>
        /// Both quantities stay 0 when no row matches the request ID.
        /// </summary>
        private decimal mRequested;
        public decimal Requested
        {
            get { return mRequested; }
        }
         private decimal mReceived;
        public decimal Received
        {
            get { return mReceived; }
        }
        /// <summary>
        /// Text fields start as empty strings, so they stay empty when no row is found.
        /// </summary>
        private string mWorkorderNumber = "";
        public string WorkorderNumber
        {
            get { return mWorkorderNumber; }
        }
        private string mClientName = "";
        public string ClientName
        {
            get { return mClientName; }
        }
        private string mPartName = "";
        public string PartName
        {
            get { return mPartName; }
        }


        [Serializable()]
        private class Criteria
        {
            public Guid WorkorderItemPartRequestID;

            public Criteria(Guid _WorkorderItemPartRequestID)
            {
                WorkorderItemPartRequestID = _WorkorderItemPartRequestID;
            }
        }
        public static WorkorderItemPartRequestNotificationDescriptionFetcher GetItem(Guid WorkorderItemPartRequestID)
        {
            return (WorkorderItemPartRequestNotificationDescriptionFetcher)DataPortal.Fetch(
                new Criteria(WorkorderItemPartRequestID));
        }
        /// <summary>
        /// Reads at most one row for the request. The client is reached through the workorder, so a
        /// missing workorder or client leaves those names empty rather than dropping the row.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            dr = DBUtil.GetReaderFromSQLString("SELECT aClient.aName AS CLIENTNAME, aWorkorderService.aServiceNumber, " +
            " aPart.aID, " +
            " aPart.aName AS PARTNAME, " +
            " aWorkorderItemPartRequest.aQuantity, " +
            " aWorkorderItemPartRequest.aReceived " +
            "FROM " +
            " AWORKORDERITEMPARTREQUEST " +
            " LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID=AWORKORDERITEM.AID) " +
            " LEFT OUTER JOIN APART ON (AWORKORDERITEMPARTREQUEST.APARTID=APART.AID) " +
            " LEFT OUTER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID=AWORKORDER.AID) " +
            " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) " +
            " LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
            "WHERE (aWorkorderItemPartRequest.aID = @ID)", crit.WorkorderItemPartRequestID);


            // Only the first row is used. If the ID matches nothing, every property keeps its
            // initial value and no error is raised.
            if (dr.Read())
            {
                mClientName = dr.GetString("CLIENTNAME");
                // The numeric service number is kept as text for use in descriptions.
                mWorkorderNumber = dr.GetInt32("aServiceNumber").ToString();
                mPartName = dr.GetString("PARTNAME");
                mReceived = dr.GetDecimal("aReceived");
                mRequested = dr.GetDecimal("aQuantity");
            }
            if (dr != null)
            {
                dr.Close();
            }
        }
    }






    /// <summary>
    /// Children for each workorder item (e.g tasks) children
    /// </summary>
    [Serializable()]
    public class WorkorderItemPartRequests : BusinessCollectionBase
    {
        #region Business Properties and Methods

        /// <summary>
        /// Created only through NewItems or GetItems. MarkAsChild ties the collection's saving to
        /// its parent workorder item, which calls Update.
        /// </summary>
        private WorkorderItemPartRequests()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        #region Accessors

        public WorkorderItemPartRequest this[int Item]
        {
            get { return (WorkorderItemPartRequest)List[Item]; }
        }

        /// <summary>
        /// Parses the string into a Guid first, so a malformed ID throws, while a well-formed but
        /// unknown ID returns null.
        /// </summary>
        public WorkorderItemPartRequest this[string WorkorderItemPartRequestID]
        {
            get
            {
                Guid id = new Guid(WorkorderItemPartRequestID);
                foreach (WorkorderItemPartRequest child in List)
                {
                    if (child.ID == id)
                    {
                        return child;
                    }
                }
                return null;
            }
        }
        public WorkorderItemPartRequest this[Guid WorkorderItemPartRequestID]
        {
            get
            {
                foreach (WorkorderItemPartRequest child in List)
                {
                    if (child.ID == WorkorderItemPartRequestID)
                    {
                        return child;
                    }
                }
                return null;
            }
        }

        #endregion
        #region Remove

        /// <summary>
        /// Removing through List lets the base collection move the child into deletedList, which
        /// Update later writes and ContainsDeleted searches.
        /// </summary>
        public void Remove(WorkorderItemPartRequest obj)
        {
            List.Remove(obj);
        }

        public void Remove(string WorkorderItemPartRequestID)
        {
            Guid id = new Guid(WorkorderItemPartRequestID);
            Remove(id);
        }
        public void Remove(Guid WorkorderItemPartRequestID)
        {
            WorkorderItemPartRequest target = null;
            foreach (WorkorderItemPartRequest child in List)
            {
                if (child.ID == WorkorderItemPartRequestID)
                {
                    target = child;
                }
            }
            if (target != null)
            {
                Remove(target);
            }
        }
        #endregion
        #region Add
        /// <summary>
        /// Creates the new request from the workorder item through WorkorderItemPartRequest.NewItem
        /// and appends it, so the caller gets back the same instance that the list holds.
        /// </summary>
        public WorkorderItemPartRequest Add(WorkorderItem obj)
        {
            WorkorderItemPartRequest item = WorkorderItemPartRequest.NewItem(obj);
            List.Add(item);
            return item;
        }

        #endregion

        /// <summary>
        /// Set the readonly flag on contained
        /// </summary>
        /// <param name="RO">true for read only</param>
        public void SetReadOnly(bool RO)
        {
            // A false argument is replaced by a rights check: items become read-only when the
            // user's right on Object.WorkorderItemPart is below 3. Once RO is true, it stays true
            // for the remaining items.
            foreach (WorkorderItemPartRequest item in List)
            {
                if (!RO)//If it's not already set read only then we have to evaluate otherwise it's moot as socho
                    RO = AyaBizUtils.Right("Object.WorkorderItemPart") < 3;
                item.SetReadOnly(RO);
            }
        }
        #endregion
        #region Contains

        public bool Contains(WorkorderItemPartRequest obj)
        {
            foreach (WorkorderItemPartRequest fitem in List)
            {
                if (fitem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }



        public bool Contains(string WorkorderItemPartRequestID)
        {
            Guid id = new Guid(WorkorderItemPartRequestID);
            foreach (WorkorderItemPartRequest fitem in List)
            {
                if (fitem.ID == id)
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Contains Deleted
        /// <summary>
        /// Searches only deletedList, that is, children removed from the list but not yet saved.
        /// </summary>
        public bool ContainsDeleted(WorkorderItemPartRequest obj)
        {
            foreach (WorkorderItemPartRequest fitem in deletedList)
            {
                if (fitem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsDeleted(string WorkorderItemPartRequestID)
        {
            Guid id = new Guid(WorkorderItemPartRequestID);
            foreach (WorkorderItemPartRequest fitem in deletedList)
            {
                if (fitem.ID == id)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion


        #region Factory Methods

        internal static WorkorderItemPartRequests NewItems()
        {
            return new WorkorderItemPartRequests();
        }
        /// <summary>
        /// Fills the collection only when the user's right on WorkorderItemPart is above 1;
        /// otherwise the returned collection is empty.
        /// </summary>
        internal static WorkorderItemPartRequests GetItems(WorkorderItem obj)
        {
            WorkorderItemPartRequests coll = new WorkorderItemPartRequests();
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemPart) > 1)
                coll.Fetch(obj);
            return coll;
        }
        /// <summary>
        /// Fetch the workorder item's part requests
        /// </summary>
        /// <param name="obj"></param>
        private void Fetch(WorkorderItem obj)
        {
            SafeDataReader dr = null;
            try
            {
                // The purchase order columns come through outer joins, so requests not on a PO
                // still load, with those columns empty, for WorkorderItemPartRequest.GetItem to
                // read.
                dr = DBUtil.GetReaderFromSQLString
                ("SELECT aPurchaseOrder.aPONumber, aPurchaseOrder.aOrderedDate, aPurchaseOrder.aExpectedReceiveDate, aPurchaseOrder.AID AS APURCHASEORDERID, " +
                    " aWorkorderItemPartRequest.* FROM " +
                    " AWORKORDERITEMPARTREQUEST  " +
                    "LEFT OUTER JOIN APURCHASEORDERITEM ON (AWORKORDERITEMPARTREQUEST.APURCHASEORDERITEMID=APURCHASEORDERITEM.AID) " +
                    "LEFT OUTER JOIN APURCHASEORDER ON (APURCHASEORDERITEM.APURCHASEORDERID=APURCHASEORDER.AID) " +
                    "WHERE (aWorkorderItemPartRequest.aWorkorderItemID = @ID)", obj.ID);

                while (dr.Read())
                {
                    this.List.Add(WorkorderItemPartRequest.GetItem(dr, obj));
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        /// <summary>
        /// Deleted children are written first and deletedList is cleared. Each remaining child's
        /// Update then runs in the same transaction tr.
        /// </summary>
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            foreach (WorkorderItemPartRequest item in this.deletedList)
                item.Update(obj, tr);
            this.deletedList.Clear();
            foreach (WorkorderItemPartRequest item in List)
                item.Update(obj, tr);
        }



        /// <summary>
        /// Checks every request of the item before deleting any. One that sits on a purchase order
        /// item with aReceived below aQuantity aborts the whole delete. For example, ordered 5 and
        /// received 3 throws, while received 5, or no purchase order item at all, passes.
        /// </summary>
        internal static void DeleteItems(Guid WorkorderItemID, System.Data.IDbTransaction transaction)
        {
            //Requests that are on order and not yet fully received can't be deleted, they have to be removed from the PO first
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aQuantity, aReceived, aPurchaseOrderItemID FROM aWorkorderItemPartRequest WHERE aWorkorderItemID=@ID", WorkorderItemID, transaction);
                while (dr.Read())
                {
                    if (dr.GetGuid("aPurchaseOrderItemID") != Guid.Empty && (dr.GetDecimal("aReceived") < dr.GetDecimal("aQuantity")))
                    {
                        throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemPartRequest.Error.NotDeleteableOnOrder"));
                    }
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            // Reached only when the scan found no blocking request. The reader is closed by then,
            // and the DELETE runs in the same transaction.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL
            (
            "DELETE " +
            "FROM aWorkorderItemPartRequest " +
            "WHERE aWorkorderItemID=@ID;"
            );
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);

            DBUtil.DB.ExecuteNonQuery(cmd, transaction);
        }
        #endregion
    }
}
