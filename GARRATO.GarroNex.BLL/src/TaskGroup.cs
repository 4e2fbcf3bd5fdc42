/*
 * Editable root business object for a named, described group of tasks that owns a TaskGroupTasks
 * child collection. The static factories check the user's rights, then create the group or call
 * the DataPortal to fetch or delete it. DataPortal_Fetch loads the group row and then its task
 * links, joined to each task's active flag. DataPortal_Update deletes, inserts or updates the
 * group and writes the child tasks and search keywords in one transaction. IsValid and IsDirty
 * include the child collection, so edits that touch only the tasks still make the group
 * valid-checked and saveable.
 */
using System;

using System.Data;
using CSLA;
using CSLA.Data;

using GARRATO.Data;
using System.Text;
using System.ComponentModel;

using System.Security;

namespace GARRATO.GarroNex.BLL
{
  /// <summary>
  /// TaskGroup business object (editable root).
  /// </summary>
  /// 
  [Serializable()]
  public class TaskGroup : BusinessBase
  {


    #region Business Methods

    /// <summary>
    /// Set from the user's rights at the end of DataPortal_Fetch. While true, every setter throws a
    /// SecurityException.
    /// </summary>
    private bool bReadOnly = false;

    private Guid mID;
    private string mName;
    private SmartDate mCreated;
    private SmartDate mModified;

    /// <summary>
    /// Starts as an empty string directly, not through the setter, so a new group is not dirtied by
    /// it.
    /// </summary>
    private string mDescription = "";

    private bool mActive;
    private Guid mCreator;
    private Guid mModifier;

    /// <summary>
    /// Created empty in the constructor and replaced by DataPortal_Fetch. It is saved inside
    /// DataPortal_Update's transaction.
    /// </summary>
    private TaskGroupTasks mTaskGroupTasks;

    #region Common support code
    public Guid ID
    {
      get
      {
          return mID;
      }
    }
    public string Created
    {
      get
      {
          return mCreated.ToString();
      }
    }
    public string Modified
    {
      get
      {
          return mModified.ToString();
      }
    }
    public Guid Creator
    {
      get
      {
          return mCreator;
      }
    }
    public Guid Modifier
    {
      get
      {
          return mModifier;
      }
    }
    public string Name
    {
      get
      {
          return this.mName;
      }
      set
      {
        if (bReadOnly)
        {
          ThrowSetError();
          return;
        }
        if (mName != value)
        {
          mName = value;
          // An empty name breaks NameRequired and more than 255 characters breaks NameLength. Each
          // change re-asserts both rules.
          BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,TaskGroup.Label.Name", "Name", (value.Length == 0));
          BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,TaskGroup.Label.Name", "Name", (value.Length > 255));
          MarkDirty();
        }
	   }
    }
    public bool Active
    {
      get
      {
        return this.mActive;
      }
      set
      {
        if (bReadOnly)
        {
          ThrowSetError();
          return;
        }
        if (mActive != value)
        {
          mActive = value;
          MarkDirty();
        }
      }
    }
    public string Description
    {
      get{return this.mDescription;}
      set
      {
        if (bReadOnly)
        {
          ThrowSetError();
          return;
        }
        if (mDescription != value)
        {
          mDescription = value;
          MarkDirty();
        }
      }
    }
    

    /// <summary>
    /// Read-only reference; callers change the collection's contents, not the collection itself.
    /// </summary>
    public TaskGroupTasks Tasks
    {
      get{ return mTaskGroupTasks;}
    }

    /// <summary>
    /// Always throws, so the return statements after its calls are never reached.
    /// </summary>
    private void ThrowSetError()
    {
      throw new SecurityException(String.Format(
        LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.TaskGroup")));
   }

    #endregion

    #region Support code

   public override string ToString()
    {
       return "TaskGroup" + mID.ToString();
    }

    /// <summary>
    /// Equal only for the same runtime type and the same ID.
    /// </summary>
    public override bool Equals(Object obj)
    {
        if (obj == null || this.GetType() != obj.GetType())
        {
            return false;
        }
        TaskGroup castObject = (TaskGroup)obj;
        return (this.mID == castObject.mID);
    }

    public override int GetHashCode()
    {
        // Hashes the ToString text, keeping hashes consistent with ID-based Equals.
        return ("TaskGroup" + mID.ToString()).GetHashCode();
    }

    #endregion

    #region Search methods

    /// <summary>
    /// Return a SearchResult reference
    /// </summary>
    /// <param name="ID"></param>
    /// <param name="searchTerms"></param>
    /// <returns></returns>
    public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
    {

      // Users below read-only rights get an empty result instead of an exception.
      if (AyaBizUtils.Right("Object.TaskGroup") < (int)SecurityLevelTypes.ReadOnly)
        return new SearchResult();


      SearchResult res = new SearchResult();
      StringBuilder sb = new StringBuilder();
      SafeDataReader dr = null;
      try
      {     

        dr = DBUtil.GetReaderFromSQLString(
      "SELECT aCreated, aModified, aCreator, aModifier, aName,  aDescription FROM aTaskGroup WHERE (aID = @ID)", ID);

        if (!dr.Read())
          return new SearchResult();

        // The ranked text is name, a space, then description. Trim later removes the trailing
        // space when the description is empty.
        res.Description = (string)dr.GetString("aName");
        sb.Append(res.Description);
        sb.Append(" ");
        sb.Append(dr.GetString("aDescription"));
        res.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
        res.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
        res.Creator = dr.GetGuid("aCreator");
        res.Modifier = dr.GetGuid("aModifier");
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }

      //EXTRACT & RANK
      ExtractAndRank ear = new ExtractAndRank();
      ear.Process(sb.ToString().Trim(), searchTerms);
      res.Extract = ear.Extract;
      res.Rank = ear.Ranking;
      res.AncestorRootObjectID = ID;
      res.AncestorRootObjectType = RootObjectTypes.TaskGroup;
      return res;
    }

    #endregion Search methods

    #region factory methods
    /// <summary>
    /// bReadOnly is cleared first so the setters below do not throw. Name defaults to the current
    /// working date-time text, so NameRequired is not broken. Active goes through its setter,
    /// changing false to true, which marks the new group dirty.
    /// </summary>
    private TaskGroup()
    {
      //prevent direct creation
      bReadOnly = false;
      mID = Guid.NewGuid();
      Name = DBUtil.CurrentWorkingDateTime.ToString();
      Active = true;
      // Fresh empty child collection for a new group.
      mTaskGroupTasks = TaskGroupTasks.NewItems();
     
      mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
      mModified = new SmartDate();
      mCreator = Guid.Empty;
      mModifier = Guid.Empty;
    }

    /// <summary>
    /// Creating needs rights above ReadOnly; deleting needs rights above ReadWrite.
    /// </summary>
    public static TaskGroup NewItem()
      {
      if (AyaBizUtils.Right("Object.TaskGroup") > (int)SecurityLevelTypes.ReadOnly)
        {
          return new TaskGroup();
        }
      else
        {
        throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.TaskGroup")));
        }
    }
    
    public static TaskGroup GetItem(Guid _ID)
    {
      // Loading needs only rights above NoAccess.
      if (AyaBizUtils.Right("Object.TaskGroup") > (int)SecurityLevelTypes.NoAccess)
        return (TaskGroup)DataPortal.Fetch(new Criteria(_ID));
      else
        throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.TaskGroup")));
     }

    public static void DeleteItem(Guid _ID)
    {
      if (AyaBizUtils.Right("Object.TaskGroup") > (int)SecurityLevelTypes.ReadWrite)
        DataPortal.Delete(new Criteria(_ID));
      else
        throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.TaskGroup")));
    }

    #endregion

    #region Data Access

    
     /// <summary>
    /// Returns TaskGroup's ID given the TaskGroup's name - if not found, returns an empty guid
    /// </summary>
    /// <param name="Name">Name of item</param>
    /// <returns></returns>
    public static Guid GetIDFromName(string Name)
    {
         return GuidFetcher.GetItem("ATASKGROUP", "ANAME", Name);
    }

    [Serializable()]
    private class Criteria
    {
      public Guid ID;

      public
        Criteria(Guid _ID)
      {
        ID = _ID;
      }
    }

    /// <summary>
    /// bReadOnly is reset first because Active, Name and Description are assigned through their
    /// setters, which would throw if it were still true.
    /// </summary>
    protected override void DataPortal_Fetch(object Criteria)
    {
       bReadOnly = false;

      Criteria crit = (Criteria)Criteria;
      
      SafeDataReader dr = null;
      try
      {
        dr = DBUtil.GetReaderFromSQLString(
        "SELECT * FROM aTaskGroup WHERE aID=@ID;", crit.ID);

        // With no matching row, ThrowFetchError is called before any field is read.
        if (!dr.Read())
          DBUtil.ThrowFetchError("TaskGroup ID: " + crit.ID.ToString());

        mID = dr.GetGuid("aID");
        mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
        mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
        mCreator = dr.GetGuid("aCreator");
        mModifier = dr.GetGuid("aModifier");
        // These setters mark the object dirty, but MarkOld at the end clears that, so a freshly
        // fetched group is clean.
        this.Active = dr.GetBoolean("AACTIVE");
        this.Name = dr.GetString("aName");
        this.Description = dr.GetString("aDescription");
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }
 
      try
      {
          // The inner join brings in each task's AACTIVE flag and excludes links whose task row no
          // longer exists. The same reader variable is reused and closed again in its own finally.
          dr = DBUtil.GetReaderFromSQLString("SELECT ATASKGROUPTASK.*, ATASK.AACTIVE FROM aTaskGroupTask INNER JOIN ATASK ON ATASKGROUPTASK.ATASKID = ATASK.AID WHERE (aTaskGroupID=@ID);", crit.ID);
        mTaskGroupTasks = TaskGroupTasks.GetItems(dr);
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }


      MarkOld();
        // Rights below ReadWrite make the loaded group read-only; this runs last so the setters
        // above could still run.
        bReadOnly = (AyaBizUtils.Right("Object.TaskGroup") < (int)SecurityLevelTypes.ReadWrite);
    }

    protected override void DataPortal_Update()
    {

      // Existing rows get a concurrency check on the modified time before anything is written.
      if (!this.IsNew)
        DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aTaskGroup");


      // Deleted branch: a group never saved needs no database work. An existing one has its links,
      // row and keywords removed in one transaction, then MarkNew makes it count as unsaved.
      if (this.IsDeleted)
      {
        if (!this.IsNew)
        {
          DBCommandWrapper cmdD = DBUtil.GetCommandFromSQL("DELETE FROM aTaskGroup WHERE aID = @ID;");
          cmdD.AddInParameter("@ID", DbType.Guid, mID);
          // The link rows are deleted before the group row, as DataPortal_Delete also does.
          DBCommandWrapper cmdD2 = DBUtil.GetCommandFromSQL("DELETE FROM aTaskGroupTask WHERE aTaskGroupID = @ID;");
          cmdD2.AddInParameter("@ID", DbType.Guid, mID);
          
          using (IDbConnection cn= DBUtil.DB.GetConnection())
          {
            cn.Open();
            IDbTransaction tr = cn.BeginTransaction();

            try{
             DBUtil.DB.ExecuteNonQuery(cmdD2, tr);
             DBUtil.DB.ExecuteNonQuery(cmdD, tr);
             DBUtil.RemoveKeywords(tr,RootObjectTypes.TaskGroup, mID);
             tr.Commit();
             }
            catch{tr.Rollback();throw;}
            finally{ cn.Close();}}
          }
        MarkNew();
      }
    
      else
      {
      //Nope, no need to create next AyaObject SERIAL for TaskGroup
        DateTime udate = DBUtil.CurrentWorkingDateTime;

        
        DBCommandWrapper cmd = null;
        // Choose INSERT for a new group and UPDATE for an existing one; the update leaves aCreated
        // and aCreator unchanged.
        if (this.IsNew)
 
        {
          cmd = DBUtil.GetCommandFromSQL("INSERT INTO aTaskGroup (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Active,@Name, @Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)");

        }
        else
        {

          cmd = DBUtil.GetCommandFromSQL("UPDATE aTaskGroup SET aID=@ID, AACTIVE=@Active, aName=@Name, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");


        }
        cmd.AddInParameter("@ID", DbType.Guid, mID);
        cmd.AddInParameter("@Active", DbType.Boolean, this.Active);
        // Description is sent as a large string parameter, unlike Name.
        cmd.AddLargeStringInParameter("@Description", mDescription);
        cmd.AddInParameter("@Name", DbType.String, mName);
        cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
        // Uses the DBValue of the UTC SmartDate, so an empty created date is sent as a database
        // null.
        cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
        cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(udate));
        

        // The group row, the child task updates and the keywords all run on one transaction. Any
        // exception rolls them all back and is rethrown.
        using (IDbConnection cn = DBUtil.DB.GetConnection())
        {
          cn.Open();
          IDbTransaction tr = cn.BeginTransaction();

          try
          {
            // The group row is written first, then mTaskGroupTasks.Update runs with this group and
            // the same transaction.
            DBUtil.DB.ExecuteNonQuery(cmd, tr);
            
            //update tasks
            mTaskGroupTasks.Update(this,tr);
            
            
            // IsNew is still true for an insert because MarkOld runs only afterwards. Keywords
            // come from name and description.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.TaskGroup, IsNew,
              AyaBizUtils.Break(false, new string[] { mName, mDescription }   ));
            
              MarkOld();
            tr.Commit();
          }
          catch
          {
            tr.Rollback();
            throw;
          }
          finally
          {
            cn.Close();
          }
        }
        
        
        //Update all the metadata we can
        this.mModified.Date = udate;
      }
    }
    /// <summary>
    /// Deletes by ID without loading the object or checking concurrency. It removes the links, the
    /// group row and the keywords in one transaction and rolls back on any failure.
    /// </summary>
    protected override void DataPortal_Delete(object Criteria)
    {
      Criteria crit = (Criteria)Criteria;

      DBCommandWrapper cmdD = DBUtil.GetCommandFromSQL("DELETE FROM aTaskGroup WHERE aID = @ID;");
      cmdD.AddInParameter("@ID", DbType.Guid, crit.ID);
      DBCommandWrapper cmdD2 = DBUtil.GetCommandFromSQL("DELETE FROM aTaskGroupTask WHERE aTaskGroupID = @ID;");
      cmdD2.AddInParameter("@ID", DbType.Guid, crit.ID);
          
      using (IDbConnection cn = DBUtil.DB.GetConnection())
      {
        cn.Open();
        IDbTransaction tr = cn.BeginTransaction();

        try
        {
          DBUtil.DB.ExecuteNonQuery(cmdD2, tr);
          DBUtil.DB.ExecuteNonQuery(cmdD, tr);
          DBUtil.RemoveKeywords(tr, RootObjectTypes.TaskGroup, crit.ID); 
          tr.Commit();
        }
        catch{tr.Rollback();throw;}
        finally{ cn.Close();}}

        return;
    }

    #endregion //Data Access

    /// <summary>
    /// A group counts as valid only when its own rules and every rule in the task collection are
    /// unbroken.
    /// </summary>
    public override bool IsValid
    {
        get
        {
            return (base.IsValid && mTaskGroupTasks.IsValid);
        }
    }
    /// <summary>
    /// Dirty when either the group or its task collection has changes, so editing tasks alone still
    /// lets the group save.
    /// </summary>
    public override bool IsDirty
    {
        get
        {
            return (base.IsDirty || mTaskGroupTasks.IsDirty);
        }
    }
 

    #endregion
  }
}
