using System;
using System.Security;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Data.SqlClient;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Workorder Item Task business object.
	/// </summary>
	/// <remarks>
	/// Authorization rules
	/// No specific controls for this object other than access to parent
    /// Covered by stateOption for WorkorderItem scrap workorderitem/trash+createvscopy in wizard
	/// </remarks>

    [Serializable()]
	public class WorkorderItemTask : BusinessBase
	{

        #region Fields

        //flags if object has read only access or not
        private bool bReadOnly=false;
        //pk
        private Guid mID;
        //dates and user
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;

        //fields
        private Guid mTaskID;
        private Guid mWorkorderItemID;
        private WorkorderItemTaskCompletionTypes mCompletionType;
        private Guid mTaskGroupID;//quick job only









        #endregion

        #region Business Methods

        //properties

        //Created and modified dates are available unless instantiating new object
        //in which case for practical purposes they are meaningless and set to now
        public string Created{get{return mCreated.ToString();}}
        public Guid Creator{get{return mCreator;}}
        public string Modified{get{return mModified.ToString();}}
        public Guid Modifier{get{return mModifier;}}

        public Guid ID { get { return mID; } }


        public WorkorderItemTaskCompletionTypes WorkorderItemTaskCompletionType
        {
            get { return mCompletionType; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCompletionType != value)
                {
                    mCompletionType = value;
                    MarkDirty();
                }
            }
        }


        public Guid TaskID
        {
            get { return mTaskID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTaskID != value)
                {
                    mTaskID = value;
                    MarkDirty();
                }
            }
        }

        public Guid TaskGroupID
        {
            get { return mTaskGroupID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTaskGroupID != value)
                {
                    mTaskGroupID = value;
                    MarkDirty();
                }
            }
        }
        
        public Guid WorkorderItemID { get { return mWorkorderItemID; } }



        #region ReadOnly
        //These can be used to enforce readonly if all/some fields


        public void SetReadOnly(bool RO)
        {
            bReadOnly = RO;
        }


        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemO.Task")));
        }
        #endregion


        public override string ToString()
        {
            return "WorkorderItemTask" + mID.ToString();
        }

		public override bool Equals(object obj)
		{
			// two instances are equal if they are both of the 
			// same type and have the same ID

			if ((obj == null) || (this.GetType() != obj.GetType()))
				return false;

            WorkorderItemTask cp = (WorkorderItemTask)obj;
			return mID == cp.mID;
		}

		public override int GetHashCode()
		{
			// the GetHashCode() method should reflect equality logic for the 
			// object - so objects that are considered equal by the overriden
			// Equals() method should return the same hash code from GetHashCode()

			return ("WorkorderItemTask" + mID.ToString()).GetHashCode();
		}


        #endregion

        #region Client-side code
        // These methods are marked internal so that they are not
        // available to the UI directly. These are the methods that
        // the UI developer calls to get and update an object,
        // but those methods use these methods to do the actual work
        // of invoking the DataPortal.
        // 
        // The CSLA .NET templates generate these methods to get
        // a client-side object (used for an empty object, or a child
        // object).
        // 
        // You are encouraged to add your own methods to provide various
        // import and export functions - for example to deserialize
        // the object from XML, or in some cases to support Xml Web
        // service calls and return serialized objects as results.
        #endregion

        #region Private constructor
		// Private constructors required to implement 
		// CSLA concepts of encapsulation (this object cannot be created
		// directly), and the Factory Method pattern
		private WorkorderItemTask() //prevent direct creation
		{
            //prevent direct creation
            //MarkAsChild tells CSLA this belongs to a parent
            MarkAsChild();
            mID = System.Guid.NewGuid();
            //initialize dates (sql can't have nulls and client dates can't be dbnull, not that it matters for this object)
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;

            mCompletionType = WorkorderItemTaskCompletionTypes.Incomplete;
		}
        #endregion

        #region Systems

        //workorderitems are created then managed through the wizard

        #region New

        //Called from parent for new item
        internal static WorkorderItemTask NewItem(WorkorderItem obj)
        {

            if (AyaBizUtils.IsGenerator || (obj.mHeaderRights > SecurityLevelTypes.ReadOnly && AyaBizUtils.Right("Object.WorkorderItemTask") > (int)SecurityLevelTypes.ReadOnly))
            {
                return new WorkorderItemTask() { mWorkorderItemID = obj.ID };
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemO.Task")));
        }


        #endregion

        #region Fetch

        //Called from parent fetch
        internal static WorkorderItemTask GetItem(SafeDataReader dr, WorkorderItem obj)
        {
            //MainBase is authorized for read, if parent passed write that but row is RO, use RO
            if (obj.mHeaderRights > SecurityLevelTypes.NoAccess && AyaBizUtils.Right("Object.WorkorderItemTask") > (int)SecurityLevelTypes.NoAccess)
            {
                WorkorderItemTask ret = new WorkorderItemTask();
                ret.Fetch(dr);
                return ret;
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemO.Task")));
            }
        }


        //Populate from dr
        private void Fetch(SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");

            mID = dr.GetGuid("aID");
            mTaskID = dr.GetGuid("aTaskID");
            mTaskGroupID = dr.GetGuid("aTaskGroupID");
            mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
            mCompletionType = (WorkorderItemTaskCompletionTypes)dr.GetInt16("aWorkorderItemTaskCmpltnType");

            //as per Csla, this is a child object so no locking here

            //now check security
            bReadOnly = (AyaBizUtils.Right("Object.WorkorderItemTask") < (int)SecurityLevelTypes.ReadWrite);

            //Now it's an old object
            MarkOld();
        }

        #endregion

        #region Save/Update

        //when updating parent collection
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            /*
            Adapted from csla manual:
           
            1. If new create a sql insert string, 
           === the following is added always ===

            2.A. Check if db has been modified since fetch
            2B. Update the modified stamp 
            3. If delete then create sql delete string
            4. Set parameters on command object
            5. Execute and re-run create object is new is set to False
            */
            //Nothing to save if not dirty
            if (!IsDirty)
                return;

            //Check if db has been modified since fetch
            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemTask", tr);
            }
            //2B Update the modified stamp 
            DateTime tmpModDate;


            if (IsDeleted)
            {
                //no empty table/delete
                if (!IsNew)
                {
                    //Build sql delete string
                    string sql =
                    @"DELETE FROM aWorkorderItemTask WHERE aID=@ID;";
                    //Instantiate a DBCommandWrapper
                    DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL(sql);
                    //Add parameters
                    cmdDelete.AddInParameter("@ID", DbType.Guid, mID);
                    //Execute
                    DBUtil.DB.ExecuteNonQuery(cmdDelete, tr);
                }
                //Now it's a new object since it should be gone
                MarkNew();
            }
            else
            {
                tmpModDate = DBUtil.CurrentWorkingDateTime;
                //Create different sql for New vs Old object
                DBCommandWrapper cmd = null;

                if (IsNew)
                {
                    cmd = DBUtil.GetCommandFromSQL(
                    @"INSERT INTO aWorkorderItemTask (aTaskID, aTaskGroupID, aID, aWorkorderItemID, aWorkorderItemTaskCmpltnType, 
                    aCreated,aModified,aCreator,aModifier) 
                    VALUES (@TaskID,@TaskGroupID, @ID,@WorkorderItemID,@WorkorderItemTaskCompletionType, 
                    @Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {
                    cmd = DBUtil.GetCommandFromSQL(
                    @"UPDATE aWorkorderItemTask SET aTaskID=@TaskID, aTaskGroupID=@TaskGroupID, aID=@ID, 
                    aWorkorderItemID=@WorkorderItemID, aWorkorderItemTaskCmpltnType=@WorkorderItemTaskCompletionType,
                     aModifier=@CurrentUserID,  aModified=@Modified
                    WHERE aID=@ID");
                }

                //Add parameters
                cmd.AddInParameter("@ID", DbType.Guid, mID);
                cmd.AddInParameter("@WorkorderItemID", System.Data.DbType.Guid, mWorkorderItemID);
                cmd.AddInParameter("@TaskID", DbType.Guid, mTaskID);
                cmd.AddInParameter("@TaskGroupID", DbType.Guid, mTaskGroupID);
                cmd.AddInParameter("@WorkorderItemTaskCompletionType", DbType.Int16, (Int16)mCompletionType);
                cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
                cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(tmpModDate));

                DBUtil.DB.ExecuteNonQuery(cmd, tr);
                //Now it's old and not locked
                MarkOld();
                mModified.Date = tmpModDate;

            }
        }

        #endregion

        #endregion

    }
}
