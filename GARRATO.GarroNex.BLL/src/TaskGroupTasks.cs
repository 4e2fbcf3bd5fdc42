/*
 * Keeps the task entries of one task group as a child collection. The group creates it empty with
 * NewItems or loads it from a reader with GetItems, and it is edited in memory through Add and
 * Remove. The parent then calls Update inside its own transaction. Update deletes every stored row
 * of the group and reinserts each item still in the list, so the list in memory replaces what was
 * stored.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The tasks of a task group (child collection of TaskGroup)
    /// </summary>
    [Serializable()]
    public class TaskGroupTasks : BusinessCollectionBase
    {
        #region Business Methods

        public TaskGroupTask this[int Item]
        {
            get { return (TaskGroupTask)List[Item]; }
        }

        private TaskGroupTasks()
        {
            // MarkAsChild ties saving to the parent: this list never saves itself, and Update
            // needs the parent's group and transaction.
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public void Remove(TaskGroupTask obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Removes the entry of a task
        /// </summary>
        public void Remove(Guid TaskID)
        {
            // There is no break in the loop, so if the same task is listed twice the last match is
            // removed, and only one entry goes per call.
            TaskGroupTask item = null;
            foreach (TaskGroupTask t in List)
            {
                if (t.TaskID == TaskID)
                    item = t;
            }
            if (item != null)
                Remove(item);
        }

        public TaskGroupTask Add(TaskGroup obj)
        {
            // The new entry is built from the group passed in, appended, and returned so the
            // caller can fill it in.
            TaskGroupTask x = TaskGroupTask.NewItem(obj);
            List.Add(x);
            return x;
        }

        public bool Contains(TaskGroupTask obj)
        {
            // Matching uses each item's Equals, so the result depends on how TaskGroupTask defines
            // equality.
            foreach (TaskGroupTask x in List)
                if (x.Equals(obj))
                    return true;
            return false;
        }

        #endregion

        #region Factory

        internal static TaskGroupTasks NewItems()
        {
            return new TaskGroupTasks();
        }

        internal static TaskGroupTasks GetItems(SafeDataReader dr)
        {
            TaskGroupTasks col = new TaskGroupTasks();
            // The reader must already sit on this group's task rows; every remaining row becomes
            // one item.
            while (dr.Read())
            {
                col.List.Add(TaskGroupTask.GetItem(dr));
            }
            return col;
        }

        //called inside the parent's transaction: the rows have no key of their own,
        //so the group's rows are replaced by the current list
        internal void Update(TaskGroup obj, IDbTransaction tr)
        {
            // A clean list writes nothing, not even the delete.
            if (!IsDirty)
                return;
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aTaskGroupTask WHERE aTaskGroupID = @ID;");
            cmd.AddInParameter("@ID", DbType.Guid, obj.ID);
            DBUtil.DB.ExecuteNonQuery(cmd, tr);
            // Removed entries need no separate delete once all of the group's rows are gone, so
            // the deleted list is emptied here.
            deletedList.Clear();
            foreach (TaskGroupTask x in List)
            {
                // Every insert shares the parent's transaction, so a failure can roll back the
                // delete as well.
                x.Insert(obj, tr);
            }
        }

        #endregion
    }
}
