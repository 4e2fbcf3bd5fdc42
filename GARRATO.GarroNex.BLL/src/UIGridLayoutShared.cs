/*
 * Stores a named grid layout that is identified by its own Guid rather than by user, and persists
 * it to aUIGridLayoutShared through the CSLA data portal. GetItem passes the ID to
 * DataPortal_Fetch, which fills the fields from the matching row. DataPortal_Update then inserts,
 * updates or deletes by that same ID inside a transaction, picking the path from the IsNew and
 * IsDeleted flags. Because the row is located by ID alone, GridKey and Name can be edited and
 * saved without changing which row is written. LayoutSize has to match the content length, because
 * Fetch sizes its read buffer from it.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.GarroNex.BLL;
using GARRATO.Data;

using System.Security.Cryptography;
namespace GARRATO.GarroNex.BLL
{
		///<summary>
/// 			GarroNex User Interface Grid Layout Shared Layouts
/// 		</summary>
[Serializable()]
public class UIGridLayoutShared: BusinessBase
{
	#region instance mebers
    /// <summary>
    /// Row key, generated in the constructor so that a new layout already carries the ID its INSERT
    /// will use. It is the only value Equals and GetHashCode look at.
    /// </summary>
    private Guid mID;
	private SmartDate  mCreated;
	private SmartDate  mModified;
	private Guid  mCreator;
	private Guid  mModifier;
	private string mGridKey;
    private string mName = "";
	/// <summary>
	/// Byte count of mLayoutContent, written to aLayoutSize. SetLayoutContent leaves it unchanged,
	/// so callers update both.
	/// </summary>
	private int mLayoutSize;
	private byte[] mLayoutContent;



    #endregion



    #region constructors
    /// Instance constructor
    private UIGridLayoutShared()
    {
        mID = System.Guid.NewGuid();
		// Assigning "" through the Name and GridKey properties breaks their required rules, so a
		// new shared layout is invalid until both are filled in.
		Name="";
		mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
		mModified=new SmartDate();
		mCreator=System.Guid.Empty;
		mModifier=System.Guid.Empty;
		GridKey="";
	}
	#endregion
	#region instance properties

	///<summary>Whenever an GarroNex object is created a date/time stamp is generated</summary>
	public string Created
	{
		get{return mCreated.ToString();}
		
	}
	///<summary>Whenever an GarroNex object is changed a date/time stamp is generated</summary>
	public string Modified
	{
		get{return mModified.ToString();}
		
	}

	///<summary>The database key ID of the user account that created the item.</summary>
	public Guid Creator
	{
		get{return mCreator;}			
	}
	///<summary>The database key ID of the last user account that modified the item.</summary>
	public Guid Modifier
	{
		get{return mModifier;}			
	}


	///<summary>Content size</summary>
	public int LayoutSize
	{
		get{return mLayoutSize;}
		set
		{
			if (mLayoutSize != value)
			{
				mLayoutSize = value;
				MarkDirty();
			}
		}
	}
	
	public byte[] GetLayoutContent(){					
		return this.mLayoutContent;}
	
	public void SetLayoutContent(byte[] bData){					
		// Keeps the caller's array reference and marks the object dirty unconditionally, even when
		// the same array is passed again.
		mLayoutContent=bData; MarkDirty();}

	///<summary>Key to grid</summary>
	public string GridKey
	{
		get{return mGridKey;}
		set
		{
			if (mGridKey != value)
			{
				mGridKey = value;
				BrokenRules.Assert("GridKeyRequired", "Error.Object.RequiredFieldEmpty,UIGridLayoutShared.Label.GridKey","GridKey",value.Length==0);
				BrokenRules.Assert("GridKeyLength", "Error.Object.FieldLengthExceeded255,UIGridLayoutShared.Label.GridKey","GridKey",value.Length>255);
				MarkDirty();
			}
		}
	}

    ///<summary>Friendly name user or system gives to this shared layout</summary>
    public string Name
    {
        get { return mName; }
        set
        {
            if (mName != value)
            {
                mName = value;
                // For example, a 256-character name breaks NameLength, and trimming it to 255
                // characters clears that rule again.
                BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,UIGridLayoutShared.Label.Name", "Name", value.Length == 0);
                BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,UIGridLayoutShared.Label.Name", "Name", value.Length > 255);
                MarkDirty();
            }
        }
    }

    #endregion

    #region required overrides

    public override string ToString()
    {
        return "UIGridLayoutShared" + mGridKey + " - " + mName;
    }

    public override Boolean Equals(object obj)
    {
        if (obj == null || this.GetType() != obj.GetType())
            return false;
        UIGridLayoutShared AnObject = (UIGridLayoutShared)obj;
        // Two instances are equal only when they carry the same ID, whatever their name, key or
        // content.
        return (this.mID == AnObject.mID);
    }

    public override int GetHashCode()
    {
        return ("UIGridLayoutShared"+mID.ToString()).GetHashCode();
    }



    #endregion

    #region factory methods
    /// <summary>
    /// Create a new object
    /// </summary>
    public static UIGridLayoutShared NewItem()
    {

        return new UIGridLayoutShared();
    }

    /// <summary>
    /// Retrieves an object by ID
    /// </summary>
    public static UIGridLayoutShared GetItem(Guid _ID)
    {
        // There is no fallback lookup here; the caller gets whatever DataPortal_Fetch produced for
        // this ID.
        return (UIGridLayoutShared)DataPortal.Fetch(new Criteria(_ID));
    }
  #endregion

    #region Dataportal methods
    /// <summary>
    /// Criteria identifying a UIGridLayoutShared by ID
    /// </summary>
    [Serializable()]
    private class Criteria
    {
        public Criteria(Guid  _ID){ID=_ID;}
		public Guid  ID;
    }
    /// <summary>
    /// Loads a UIGridLayoutShared object from the database, based on given criteria
    /// </summary>
    /// <param name="criteria">The UIGridLayoutShared Criteria</param>

    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        SafeDataReader dr = null;
        try
        {
            const string sql = @"SELECT * from aUIGridLayoutShared WHERE aUIGridLayoutShared.aID=@ID";
            DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql);
			cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
            dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
            // When no row matches, the fields keep their constructor values, including the freshly
            // generated mID rather than the requested one.
            if (dr.Read())
            {
                mCreated= DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified= DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                // Name and GridKey are set through their properties so their rules are
                // re-evaluated against the stored values; the MarkOld call below clears the
                // resulting dirty state.
                Name= dr.GetString("aName");
                mLayoutSize = dr.GetInt32("aLayoutSize");
                mID = crit.ID;
                GridKey = dr.GetString("aGridKey");
                // A stored size of 0 gives an empty array; otherwise GetBytes copies up to
                // LayoutSize bytes from aLayoutContent.
                mLayoutContent=new byte[mLayoutSize];
                dr.GetBytes("aLayoutContent",0,mLayoutContent,0,mLayoutContent.Length);
            }
        }
        finally
        {
            if (dr != null)
                dr.Close();
        }
        // Leaves the object marked as existing and clean, so the next save takes the UPDATE path.
        MarkOld();
    }


    /// <summary>
    /// Inserts or updates a UIGridLayoutShared, or removes it from the database if it has been marked as Deleted.
    /// </summary>
    protected override void DataPortal_Update()
    {
        // There are no child objects to update, so we simply update the 
        // business object.

        // delete object
        if (IsDeleted)
        {
            // An unsaved object has no row to remove, so only the state reset below applies.
            if (!IsNew)
            {
                DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayoutShared WHERE aID=@ID");
			    cmd.AddInParameter("@ID", DbType.Guid, mID);

                using (IDbConnection cn = DBUtil.DB.GetConnection())
                {
                    cn.Open();
                    IDbTransaction tr = cn.BeginTransaction();
                    try
                    {
                        DBUtil.DB.ExecuteNonQuery(cmd,tr);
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
            }
            

            // Once new again, this instance would be re-inserted under the same mID if it were
            // saved once more.
            MarkNew();
            return;
        }

        // A single timestamp is shared by the stored aModified and the mModified value that is set
        // after commit.
        DateTime dtWhen = DBUtil.CurrentWorkingDateTime;

        // create or update the object
        DBCommandWrapper command = null;

        if (IsNew)
        {
            // On insert the current user is recorded as both creator and modifier.
            command = DBUtil.GetCommandFromSQL("INSERT INTO aUIGridLayoutShared (aID, aGridKey,  aName, aLayoutSize, aLayoutContent, aCreated,aModified,aCreator,aModifier) VALUES (@ID, @GridKey, @Name,@LayoutSize,@LayoutContent,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
        }
        else
        {
            // This is keyed by aID only, so edits to GridKey and Name update the existing row.
            // aCreated and aCreator keep their first-written values, and the @Created parameter
            // added below is read only by the INSERT.
            command = DBUtil.GetCommandFromSQL("UPDATE aUIGridLayoutShared SET aGridKey=@GridKey, aName=@Name, aLayoutSize=@LayoutSize, aLayoutContent=@LayoutContent, aModifier=@CurrentUserID, aModified=@Modified WHERE aUIGridLayoutShared.aID=@ID ");
        }
        command.AddInParameter("@ID", DbType.Guid, mID);
        command.AddInParameter("@GridKey", DbType.String, mGridKey);
        command.AddInParameter("@Name", DbType.String, mName);
        command.AddInParameter("@LayoutSize", DbType.Int32, mLayoutSize);
        command.AddInParameter("@LayoutContent", DbType.Object, mLayoutContent);
        command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

        command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
        command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtWhen));
        using (IDbConnection cn = DBUtil.DB.GetConnection())
        {
            cn.Open();
            IDbTransaction tr = cn.BeginTransaction();
            try
            {
                DBUtil.DB.ExecuteNonQuery(command, tr);
                MarkOld();//<-important! makes props not read only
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
            // This is reached only after a successful commit; a failure rethrows first and leaves
            // Modified unchanged.
            mModified.Date = dtWhen;
        }
    }
    #endregion
}
}
