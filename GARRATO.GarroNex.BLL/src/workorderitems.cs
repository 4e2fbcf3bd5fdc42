using System;
using CSLA;
#region Using

#endregion

using GARRATO.GarroNex.BLL;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Summary description for WorkorderItems
    /// </summary>
    [Serializable()] 
    public class WorkorderItems : BusinessCollectionBase
    {

        public WorkorderItem this[int Item]
        {
            get
            {
                return (WorkorderItem)List[Item];
            }
        }


        private WorkorderItems()
        {
            //this is a child collection



            MarkAsChild();
			// CSLA Settings
			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = true;
			AllowRemove = true;
        }


		public WorkorderItem this[string WorkorderItemID]
		{
			get
			{
				if(WorkorderItemID==string.Empty || WorkorderItemID==null)
					return null;					
				Guid lookingforid=new Guid(WorkorderItemID);
				foreach (WorkorderItem obj in List)
				{
					if(obj.ID==lookingforid)
						return obj;
				}
				return null;
			}
		}//eof method

		public WorkorderItem this[Guid WorkorderItemID]
		{
			get
			{
				foreach (WorkorderItem obj in List)
				{
					if(obj.ID==WorkorderItemID)
						return obj;
				}
				return null;
			}
		}//eof method



        public void EnsureAtLeastOneWorkorderItem()
        {
            if(List.Count<2)//changed to 2 because with last one missing it's still one if it's new
                throw new System.Exception(LocalizedTextTable.GetLocalizedTextDirect("Workorder.Label.Error.DeleteLastWorkorderItem"));

        }//eof method


        public void Remove(WorkorderItem obj)
        {
            EnsureAtLeastOneWorkorderItem();
            List.Remove(obj);
        }//eof method

        public void Remove(string WorkorderItemID)
        {
			Guid toRemoveID=new Guid(WorkorderItemID);
			Remove(toRemoveID);
        }//eof method
		
		//Remove a single workorder item by its id
		public void Remove(Guid WorkorderItemID)
		{
			EnsureAtLeastOneWorkorderItem();
			WorkorderItem objectToBeRemoved=null;
			foreach (WorkorderItem obj in List)
			{
				if(obj.ID==WorkorderItemID)
				{
					objectToBeRemoved=obj;
					break;//break out so that we can't edit the collection "in loop"
				}//eof if match
			}//eof foreach
			if(objectToBeRemoved!=null)
				Remove(objectToBeRemoved);
		}//eof method


        //called by parent object, that's the only reason for this list being public
        public WorkorderItem Add(Workorder obj)
        {
            WorkorderItem objWorkorderItem = WorkorderItem.NewItem(obj);
            List.Add(objWorkorderItem);
            return objWorkorderItem;
        }//eof method

        public void SetReadOnly(bool RO)
        {
            foreach (WorkorderItem o in List)
            {
                //a parent can set a child to read only but a child can't change a parent read only
                if (!RO)
                    RO = GarroNex.BLL.AyaBizUtils.Right("Object.WorkorderItem") < 3;
                o.SetReadOnly(RO);
            }//eof foreach
        }//eof method
		
		public bool Contains(WorkorderItem obj)
		{
			foreach (object o in List)
			{
				if(o.Equals(obj))return true;
			}
			return false;
		}//eof method

		
		public bool Contains(string WorkorderItemID)
		{
			Guid objid=new Guid(WorkorderItemID);
			foreach (WorkorderItem obj in List)
			{
				if(obj.ID==objid)return true;
			}
			return false;
		}//eof method
		
		public bool Contains(Guid WorkorderItemID)
		{
			foreach (WorkorderItem obj in List)
			{
				if(obj.ID==WorkorderItemID)return true;
			}
			return false;
		}//eof method

		public bool ContainsDeleted(WorkorderItem obj)
		{
			foreach (object o in deletedList)
			{
				if(o.Equals(obj))return true;
			}
			return false;
		}//eof method

		public bool ContainsDeleted(string WorkorderItemID)
		{
			Guid objid=new Guid(WorkorderItemID);
			foreach (WorkorderItem obj in deletedList)
			{
				if(obj.ID==objid)return true;
			}
			return false;
		}//eof method

        internal static WorkorderItems NewItems()
        {
			return new WorkorderItems();
        }//eof method

        internal static WorkorderItems GetItems(CSLA.Data.SafeDataReader dr, Workorder obj)
        {
            WorkorderItems objList = new WorkorderItems();
            objList.Fetch(dr, obj.WorkorderType, obj);//extra params
            return objList;
        }//eof method

        private void Fetch(CSLA.Data.SafeDataReader dr, WorkorderTypes type, Workorder obj)
        {
            while (dr.Read())
            {
                List.Add(WorkorderItem.GetItem(dr, type, obj));
            }//eof while
        }//eof method

        internal void Update(Workorder obj, System.Data.IDbTransaction tr)
        {
            //Find child object marked as IsDeleted and execute a delete statement
            foreach (WorkorderItem child in deletedList)
            {
                //  Execute the DELETE statement (only if it's not a set up for a move operation)
                if (!child.mMoved)
                    child.Update(obj, tr);
            }
            //Remove deleted child objects (Now removed within the save process)
            deletedList.Clear();

            //Handle any updates needed on a child item level
            //  (since list is {savable} and can't be loosley coupled to this update operation
            foreach (WorkorderItem child in List)
            {
                child.Update(obj, tr);
            }
        }//eof method



        #region DataAccess
        internal static void DeleteItems(System.Guid WorkorderID, System.Data.IDbTransaction transaction)
        {
            CSLA.Data.SafeDataReader dr = null;

            System.Collections.ArrayList deleteIDs = new System.Collections.ArrayList();
            try
            {
                //get a list of ID's that are to be deleted
                dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aWorkorderItem WHERE aWorkorderID=@ID", WorkorderID, transaction);

                while (dr.Read())
                {
                    deleteIDs.Add(dr.GetGuid("aID"));
                }//eof while
                //clean up now that we have IDs
                dr.Close();


                //delete each item
                foreach (System.Guid ID in deleteIDs)
                {
                    WorkorderItem.DeleteItems(ID, transaction);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }//eof method
        #endregion


    }//eof class
}
