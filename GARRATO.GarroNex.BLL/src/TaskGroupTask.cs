/*
 * A child business object that links a task to its task group. NewItem creates an unsaved link for
 * a group, GetItem rebuilds a saved link from a reader row, and Insert writes the pair to
 * aTaskGroupTask and marks it saved. Two links are equal, and hash alike, when they share both the
 * group ID and the task ID.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// One task assigned to a task group (child of TaskGroup)
	/// </summary>
    [Serializable()]
	public class TaskGroupTask : BusinessBase
	{
        #region Fields

        private Guid mTaskGroupID;
        private Guid mTaskID;
        private bool mActive = true;

        #endregion

        #region Business Methods

        public Guid TaskGroupID { get { return mTaskGroupID; } }

        public Guid TaskID
        {
            get { return mTaskID; }
            set
            {
                // Assigning the same task ID again leaves the object's dirty state as it was.
                if (mTaskID != value)
                {
                    mTaskID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Active state of the task itself
        /// </summary>
        public bool Active { get { return mActive; } }

        public override string ToString()
        {
            // Both IDs are in the text, which lets GetHashCode rely on it and stay consistent with
            // Equals.
            return "TaskGroupTask" + mTaskGroupID.ToString() + mTaskID.ToString();
        }

		public override bool Equals(object obj)
		{
			// An exact runtime type match is required, so an object of a derived type never equals
			// this one.
			if ((obj == null) || (this.GetType() != obj.GetType()))
				return false;
            TaskGroupTask t = (TaskGroupTask)obj;
			return mTaskGroupID == t.mTaskGroupID && mTaskID == t.mTaskID;
		}

		public override int GetHashCode()
		{
			return ToString().GetHashCode();
		}

        #endregion

        #region Systems

		private TaskGroupTask()
		{
            // Marked as a child, so it is saved through its parent rather than on its own.
            MarkAsChild();
		}

        internal static TaskGroupTask NewItem(TaskGroup obj)
        {
            return new TaskGroupTask() { mTaskGroupID = obj.ID };
        }

        internal static TaskGroupTask GetItem(SafeDataReader dr)
        {
            TaskGroupTask t = new TaskGroupTask();
            t.mTaskGroupID = dr.GetGuid("aTaskGroupID");
            t.mTaskID = dr.GetGuid("aTaskID");
            t.mActive = dr.GetBoolean("AACTIVE");
            // Rows read from the database are marked old, so they are not treated as new items.
            t.MarkOld();
            return t;
        }

        //Inserts this row, the parent collection removes the group's rows first
        internal void Insert(TaskGroup obj, IDbTransaction tr)
        {
            // The group ID is taken from the parent again at save time, so the row always carries
            // the ID of the group being saved.
            mTaskGroupID = obj.ID;
            // Only the two IDs are written; the Active value read from the database is not part of
            // the insert.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("INSERT INTO aTaskGroupTask (aTaskGroupID, aTaskID) VALUES (@TaskGroupID, @TaskID)");
            cmd.AddInParameter("@TaskGroupID", DbType.Guid, mTaskGroupID);
            cmd.AddInParameter("@TaskID", DbType.Guid, mTaskID);
            DBUtil.DB.ExecuteNonQuery(cmd, tr);
            MarkOld();
        }

        #endregion
	}
}
