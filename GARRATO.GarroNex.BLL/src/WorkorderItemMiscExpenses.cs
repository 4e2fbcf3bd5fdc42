using System;
using System.Data;
using System.Collections;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
    /// WorkorderItemMiscExpenses Collection (editable child list).<br/>
	/// </summary>
    [Serializable()]
    public class WorkorderItemMiscExpenses : CSLA.BusinessCollectionBase
    {

        //need this to allow strong typing
        public WorkorderItemMiscExpense this[int Item]
        {
            get
            {
                return (WorkorderItemMiscExpense)List[Item];
            }
        }

        #region "private constructor"
        private WorkorderItemMiscExpenses()
        {
            //private constructor to force use of factory methods
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }
        #endregion

        #region "Indexer overloads"
        public WorkorderItemMiscExpense this[string WorkorderItemMiscExpenseID]
        {
            get
            {
                Guid gID = new Guid(WorkorderItemMiscExpenseID);
                foreach (WorkorderItemMiscExpense a in List)
                {
                    if (a.ID == gID)
                    {
                        return a;
                    }
                }
                return null;
            }
        }
        public WorkorderItemMiscExpense this[Guid WorkorderItemMiscExpenseID]
        {
            get
            {
                foreach (WorkorderItemMiscExpense a in List)
                {
                    if (a.ID == WorkorderItemMiscExpenseID)
                    {
                        return a;
                    }
                }
                return null;
            }
        }
        #endregion

        #region "Remove overloads"
        public void Remove(WorkorderItemMiscExpense obj)
        {
            List.Remove(obj);
        }
        public void Remove(string WorkorderItemMiscExpenseID)
        {
            Guid gID = new Guid(WorkorderItemMiscExpenseID);
            foreach (WorkorderItemMiscExpense a in List)
            {
                if (a.ID == gID)
                {
                    List.Remove(a);
                    break;
                }
            }
        }

        public void Remove(Guid WorkorderItemMiscExpenseID)
        {
            WorkorderItemMiscExpense a = null;
            foreach (WorkorderItemMiscExpense a_loopVariable in List)
            {
                if (a_loopVariable.ID == WorkorderItemMiscExpenseID)
                {
                    a = a_loopVariable;
                    break;
                }
            }
            if (a != null)
            {
                Remove(a);
            }
        }
        #endregion

        #region "Add overloads"
        //there is only on add override here cuz parent object won't be available to dpWeb
        public WorkorderItemMiscExpense Add(WorkorderItem obj)
        {
            WorkorderItemMiscExpense n = WorkorderItemMiscExpense.NewItem(obj);
            List.Add(n);
            return n;
        }
        #endregion

        #region "Read Only methods"
        //set items read only
        public void SetReadOnly(Boolean RO)
        {
            foreach (WorkorderItemMiscExpense a in List)
            {
                if (!RO)
                {
                    //checks if user is authorized to modify where appropriate and sets readonly flags
                    RO = AyaBizUtils.Right("Object.WorkorderItemMiscExpense") < 3;
                }
                a.SetReadOnly(RO);
            }
        }
        #endregion

        #region "Contains overloads for object and object ID"
        public Boolean Contains(WorkorderItemMiscExpense obj)
        {
            foreach (WorkorderItemMiscExpense a in List)
            {
                if (a.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        public Boolean Contains(string WorkorderItemMiscExpenseID)
        {
            Guid gID = new Guid(WorkorderItemMiscExpenseID);
            foreach (WorkorderItemMiscExpense a in List)
            {
                if (a.ID == gID)
                {
                    return true;
                }
            }
            return false;
        }

        public Boolean ContainsDeleted(WorkorderItemMiscExpense obj)
        {
            foreach (WorkorderItemMiscExpense a in deletedList)
            {
                if (a.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        public Boolean ContainsDeleted(string WorkorderItemMiscExpenseID)
        {
            Guid gID = new Guid(WorkorderItemMiscExpenseID);
            foreach (WorkorderItemMiscExpense a in deletedList)
            {
                if (a.ID == gID)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region " Factory Methods"
        internal static WorkorderItemMiscExpenses NewItems()
        {
            return new WorkorderItemMiscExpenses();
        }

        internal static WorkorderItemMiscExpenses GetItems(WorkorderItem obj)
        {
            WorkorderItemMiscExpenses n = new WorkorderItemMiscExpenses();
            //Only fetch if rights are there, this also means we don't have to check every item
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) > 1)
            {
                n.Fetch(obj);
            }
            return n;
        }
        #endregion

        #region "Data Access routines"
        private void Fetch(WorkorderItem obj)
        {
            using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString(
            "SELECT * FROM aWorkorderItemMiscExpense WHERE aWorkorderItemID=@ID", obj.ID))
            {
                while (dr.Read())
                {
                    List.Add(WorkorderItemMiscExpense.GetItem(dr, obj));
                }
            }
        }


        //Update the WorkorderItemMiscExpense list and any items marked for deletion
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            //Process the deleted items
            foreach (WorkorderItemMiscExpense a in deletedList)
            {
                //All of the other update methods will check to see if the item was new or dirty or whatever it doesn't matter cuz if it's deleted by definition it's dirty
                //according to cslite
                //This also ensures that deleted-new items are taken care of
                a.Update(obj, tr);
            }
            //clear deletedList
            deletedList.Clear();
            //Process all the items, new ones would have been marked dirty by the newItem method
            foreach (WorkorderItemMiscExpense a in List)
            {
                a.Update(obj, tr);
            }
        }
        internal static void DeleteItems(Guid WorkorderItemID, IDbTransaction transaction)
        {
            using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aWorkorderItemMiscExpense WHERE aWorkorderItemID=@ID", WorkorderItemID, transaction))
            {
                ArrayList alDeleteIDs = new ArrayList();
                //can't delete during a fetch
                while (dr.Read())
                {
                    alDeleteIDs.Add(dr.GetGuid("aID"));
                }
                dr.Close();
                foreach (Object oID in alDeleteIDs)
                {
                    DBUtil.RemoveKeywords(transaction, RootObjectTypes.WorkorderItemMiscExpense, (Guid)oID);
                }
            }

            GARRATO.Data.DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("" + "DELETE FROM aWorkorderItemMiscExpense WHERE aWorkorderItemID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);
        }
        #endregion
    }
}
