/*
 * Editable child business object for a named task with an active flag and audit fields. A parent
 * creates it with NewItem or loads it with GetItem from a reader already positioned on a row. The
 * parent later calls Update inside its own transaction to insert, update or delete the row and
 * refresh its search keywords. Setters throw when the user's rights made the object read-only.
 * GetSearchResult reads one task row on its own for search results.
 */
using System;

using System.Data;

using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;

using System.Security;

namespace GARRATO.GarroNex.BLL
{
  /// <summary>
  /// Task business object (editable child).
  /// </summary>
	[Serializable()]
  public class Task : BusinessBase
  {


    #region Business Methods
    private Guid mID;
    private string mName;
    private SmartDate mCreated;
    private SmartDate mModified;
    private Guid mCreator;
    private Guid mModifier;
    private bool mActive;
    
    /// <summary>
    /// Set at the end of Fetch from the user's rights. While true, the Active and Name setters
    /// throw a SecurityException.
    /// </summary>
    private bool bReadOnly = false;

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
    public bool Active
    {
      get
      {
        return this.mActive;
      }
      set
      {
        // ThrowSetError always throws, so the return after it is never reached.
        if (bReadOnly)
        {
          ThrowSetError();
          return;
        }
        // Only a real change marks the object dirty, so assigning the same value does not cause a
        // save.
        if (mActive != value)
        {
          mActive = value;
          MarkDirty();
        }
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
          // An empty name breaks NameRequired and more than 255 characters breaks NameLength. Both
          // rules are re-asserted on each change, so a valid value clears them.
          BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Task.Label.Name", "Name", (value.Length == 0));
          BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Task.Label.Name", "Name", (value.Length > 255));
          MarkDirty();
        }
	   }
    }

    /// <summary>
    /// Builds the localized "not authorized to change" message with the localized task name filled
    /// in.
    /// </summary>
    private void ThrowSetError()
    {
      
      throw new SecurityException(String.Format(
        LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Task")));
   }

    #endregion

    #region Support code

   public override string ToString()
    {
       return "Task" + mID.ToString();
    }

    /// <summary>
    /// Two tasks are equal only when they have the same runtime type and the same ID.
    /// </summary>
    public override bool Equals(Object obj)
    {
        if (obj == null || this.GetType() != obj.GetType())
        {
            return false;
        }
        Task castObject = (Task)obj;
        return (this.mID == castObject.mID);
    }

    /// <summary>
    /// Hashes the same string ToString returns, so objects equal by ID have equal hashes.
    /// </summary>
    public override int GetHashCode()
    {
        return ("Task" + mID.ToString()).GetHashCode();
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

      // Users below read-only rights get an empty SearchResult rather than an exception.
      if (AyaBizUtils.Right("Object.Task") < (int)SecurityLevelTypes.ReadOnly)
        return new SearchResult();

      SearchResult res = new SearchResult();
      StringBuilder sb = new StringBuilder();
      SafeDataReader dr = null;
      try
      {     

        dr = DBUtil.GetReaderFromSQLString(
        "SELECT aCreated, aModified, aCreator, aModifier, aName FROM aTask WHERE (aID = @ID)", ID);

        // A missing row also yields an empty SearchResult.
        if (!dr.Read())
          return new SearchResult();

        res.Description = (string)dr.GetString("aName");
        sb.Append(res.Description);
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
      // Only the task name is ranked against the search terms.
      ear.Process(sb.ToString().Trim(), searchTerms);
      res.Extract = ear.Extract;
      res.Rank = ear.Ranking;
      res.AncestorRootObjectID = ID;
      res.AncestorRootObjectType = RootObjectTypes.Task;
      return res;
    }

    #endregion Search methods

    #region factory methods

    /// <summary>
    /// MarkAsChild means the task is saved by its parent, not on its own. bReadOnly is cleared
    /// before Name is assigned so the setter does not throw.
    /// </summary>
    private Task()
    {
      MarkAsChild();
      bReadOnly = false;
      mActive = true;
      mID = Guid.NewGuid();
      // Goes through the setter: mName starts null, so "" counts as a change. NameRequired is
      // asserted broken and the task is invalid until a name is given.
      Name = "";
      mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
      mModified = new SmartDate();
      mCreator = Guid.Empty;
      mModifier = Guid.Empty;
    }

internal static Task NewItem()
      { 
      // Creating needs rights above ReadOnly, while loading in GetItem needs only rights above
      // NoAccess.
      if (AyaBizUtils.Right("Object.Task") > (int)SecurityLevelTypes.ReadOnly)
      {
          return new Task();  
      }
      else
      {
        throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Task")));
      }
    }
    internal static Task GetItem(SafeDataReader dr)
    {
      if (AyaBizUtils.Right("Object.Task") > (int)SecurityLevelTypes.NoAccess)
      {
          Task t = new Task();
          t.Fetch(dr);
          return t;
      }
      throw new SecurityException(
        string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), 
        LocalizedTextTable.GetLocalizedTextDirect("O.Task")));
    }

     /// <summary>
    /// Returns Task's ID given the Task's name - if not found, returns an empty guid
    /// </summary>
    /// <param name="Name">Name of item</param>
    /// <returns></returns>
    public static Guid GetIDFromName(string Name)
    {
         return GuidFetcher.GetItem("ATASK", "ANAME", Name);
    }
   #endregion

    #region DataPortal partial methods

    private void Fetch(SafeDataReader dr)
    {

        mID = dr.GetGuid("aID");
        mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
        mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
        mCreator = dr.GetGuid("aCreator");
        mModifier = dr.GetGuid("aModifier");
        // Assigned through the setter so the name rules are checked. bReadOnly is still false from
        // the constructor at this point, so the setter cannot throw.
        Name = dr.GetString("aName");
        mActive = dr.GetBoolean("AACTIVE");
         
        MarkOld();
        // The read-only flag is set only after all fields are loaded, because the Name setter
        // above would otherwise throw for read-only users.
        bReadOnly = (AyaBizUtils.Right("Object.Task") < (int)SecurityLevelTypes.ReadWrite);
    }
    internal void Update(IDbTransaction tr)
    {
      // A clean task returns without touching the database.
      if (!this.IsDirty)
        return;
      //Concurrency check for updates
      if (!this.IsNew)
        DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aTask");
        

      // Only a row that already exists is deleted, along with its keywords. MarkNew then makes the
      // object count as unsaved.
      if (this.IsDeleted)
      {
        if (!this.IsNew)
        {
        DBCommandWrapper cmdD = DBUtil.GetCommandFromSQL("DELETE FROM aTask WHERE aID = @ID;" );
        cmdD.AddInParameter("@ID", DbType.Guid, mID);
        DBUtil.DB.ExecuteNonQuery(cmdD, tr);

        DBUtil.RemoveKeywords(tr, RootObjectTypes.Task, mID);
        }


        MarkNew();
        return;
      }
      else
      {
        DateTime udate = DBUtil.CurrentWorkingDateTime;


        DBCommandWrapper cmd = null;
        if (this.IsNew)
        {
          // On insert both creator and modifier are set to the current user.
          cmd = DBUtil.GetCommandFromSQL("INSERT INTO aTask (aID, aName, " +
              "AACTIVE, aCreated,aModified,aCreator,aModifier) " +
              "VALUES (@ID,@Name,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID)"
              );
              }
        else
        {
          // The update leaves aCreated and aCreator unchanged; the @Created parameter is still
          // added but unused here.
          cmd = DBUtil.GetCommandFromSQL("UPDATE aTask SET " +
        "aID=@ID, aName=@Name, AACTIVE=@Active, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
        cmd.AddInParameter("@Name", DbType.String, mName);
        cmd.AddInParameter("@Active", DbType.Boolean, mActive);
        cmd.AddInParameter("@ID", DbType.Guid, mID);
        cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
        cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
        cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(udate));
        DBUtil.DB.ExecuteNonQuery(cmd, tr);



        // IsNew is still true here for an insert because MarkOld comes afterwards. Keywords are
        // built from the name alone.
        DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.Task, this.IsNew,
          AyaBizUtils.Break(false, new string[] { mName }
        ));
        // After MarkOld, the in-memory modified time is set to the saved time, so the next
        // concurrency check compares against what was written.
        MarkOld();
        //Update all the metadata we can
        this.mModified.Date = udate;
        }
    }

    #endregion DataPortal partial methods
  
      #endregion


  }//Class
}//Namespace
