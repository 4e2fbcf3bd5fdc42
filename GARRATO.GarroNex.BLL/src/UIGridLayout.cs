/*
 * Stores one saved grid layout as an opaque byte block, keyed by user, grid key and sub key, and
 * moves it to and from the aUIGridLayout table through the CSLA data portal. GetItem drives
 * DataPortal_Fetch, trying the caller's user first and then the empty-Guid user, whose rows serve
 * as the defaults. DataPortal_Update inserts, updates or deletes the row in its own transaction.
 * It picks the path from the IsNew and IsDeleted flags that Fetch, MarkOld and MarkNew maintain.
 * LayoutSize has to be kept equal to the content length, because Fetch sizes its read buffer from
 * it.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.GarroNex.BLL;
using GARRATO.Data;

using System.ComponentModel;
using System.Security.Cryptography;
namespace GARRATO.GarroNex.BLL
{
		///<summary>
/// 			GarroNex User Interface Grid Layout - UI for customization of LIST appearance by user as well as names for system default layouts
/// 		</summary>
[Serializable()]
public class UIGridLayout: BusinessBase
{
	#region instance mebers
	/// <summary>
	/// These hold local times: Fetch converts the stored values with DBUtil.ToLocal, and
	/// DataPortal_Update converts them back with DBUtil.ToUTC before writing.
	/// </summary>
	private SmartDate  mCreated;
	private SmartDate  mModified;
	private Guid  mCreator;
	private Guid  mModifier;
	private Guid mUserID;
	private string mGridKey;
	private string mGridSubKey="";
	/// <summary>
	/// Byte count of mLayoutContent as stored in aLayoutSize. SetLayoutContent does not change it,
	/// so callers must set both for Fetch to read the whole block back.
	/// </summary>
	private int mLayoutSize;
	private byte[] mLayoutContent;
	private string mDescription="";
	#endregion



	#region constructors
	/// Instance constructor
	private UIGridLayout(){
		// A new object takes the working date as its creation time, while mModified stays empty
		// until the first successful save sets it.
		mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
		mModified=new SmartDate();
		mCreator=System.Guid.Empty;
		mModifier=System.Guid.Empty;
		
		// This goes through the property because the field starts as null, which differs from "".
		// The GridKeyRequired rule therefore fires, and a new layout stays invalid until a
		// non-empty key is assigned.
		GridKey="";
}
	#endregion
	#region instance properties

		///<summary>User ID</summary>
		public Guid UserID
		{
			get{return mUserID;}
			set
			{
				if (mUserID != value)
				{
					mUserID = value;
				}
			}
		}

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
		
		/// <summary>
		/// Keeps the caller's array reference as is and marks the object dirty every time, even
		/// when the same array is passed again.
		/// </summary>
		public void SetLayoutContent(byte[] bData){					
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
					// Assert marks the named rule broken while its last argument is true and
					// clears it otherwise. For example, "" breaks GridKeyRequired and a
					// 300-character key breaks GridKeyLength, while a 10-character key clears
					// both.
					BrokenRules.Assert("GridKeyRequired", "Error.Object.RequiredFieldEmpty,UIGridLayout.Label.GridKey","GridKey",value.Length==0);
					BrokenRules.Assert("GridKeyLength", "Error.Object.FieldLengthExceeded255,UIGridLayout.Label.GridKey","GridKey",value.Length>255);
					MarkDirty();
				}
			}
		}

		///<summary>Key to grid item</summary>
		public string GridSubKey
		{
			get{return mGridSubKey;}
			set
			{
				if (mGridSubKey != value)
				{
					mGridSubKey = value;
					BrokenRules.Assert("GridSubKeyLength", "Error.Object.FieldLengthExceeded255,UIGridLayout.Label.GridSubKey","GridSubKey",value.Length>255);
					MarkDirty();
				}
			}
		}
		///<summary>Friendly description of this grid layout item</summary>
		public string Description
		{
			get{return mDescription;}
			set
			{
				if (mDescription != value)
				{
					mDescription = value;
					BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,UIGridLayout.Label.Description","Description",value.Length>255);
					MarkDirty();
				}
			}
		}

	#endregion

	#region required overrides

    public override string ToString()
    {
        return "UIGridLayout" + mGridKey + " - " + mDescription;
    }

    public override Boolean Equals(object obj)
    {
        if (obj == null || this.GetType() != obj.GetType())
            return false;
        UIGridLayout AnObject = (UIGridLayout)obj;
        // Identity is the same user, grid key and sub key triple that the SQL uses, so two
        // instances loaded for the same row compare equal. GetHashCode hashes the same three
        // values to stay consistent with this.
        return (this.mGridSubKey == AnObject.GridSubKey && this.mGridKey == AnObject.GridKey && this.mUserID == AnObject.mUserID);
    }

    public override int GetHashCode()
    {
        return ("UIGridLayout"+mUserID.ToString()+ mGridKey + mGridSubKey ).GetHashCode();
    }



    #endregion

    #region factory methods
    /// <summary>
    /// Create a new object
    /// </summary>
    public static UIGridLayout NewItem()
    {

        return new UIGridLayout();
    }

    /// <summary>
    /// Retrieves an object by key, falling back to the default layout when the user has none
    /// </summary>
    public static UIGridLayout GetItem(String sGridKey, String sGridSubKey, Guid UserID)
    {
        // When the user has no saved layout, the returned object still has the constructor's empty
        // mGridKey, and that is how a miss is detected. For example, with no row for (user,
        // "Clients", ""), a second fetch runs for (Guid.Empty, "Clients", ""). If that also
        // misses, the caller receives an unsaved object with an empty GridKey.
        var obj= (UIGridLayout)DataPortal.Fetch(new Criteria(sGridKey, sGridSubKey, UserID));
        if (obj.mGridKey == "")
            obj= (UIGridLayout)DataPortal.Fetch(new Criteria(sGridKey, sGridSubKey,System.Guid.Empty));
        return obj;
    }
  #endregion

    #region Dataportal methods
    /// <summary>
    /// Criteria identifying a UIGridLayout by grid key, sub key and user
    /// </summary>
    [Serializable()]
    private class Criteria
    {
        public Criteria(String _GridKey, String _GridSubKey, Guid _UserID)
        {
            GridSubKey = _GridSubKey;
            GridKey = _GridKey;
            UserID = _UserID;
        }
        public String GridKey;
        public String GridSubKey;
        public Guid UserID;
    }
    /// <summary>
    /// Loads a UIGridLayout object from the database, based on given criteria
    /// </summary>
    /// <param name="criteria">The UIGridLayout Criteria</param>

    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        SafeDataReader dr = null;
        try
        {
            const string sql = @"SELECT * from aUIGridLayout WHERE (aUIGridLayout.aUserID=@UserID AND aUIGridLayout.aGridKey=@GridKey AND aUIGridLayout.aGridSubKey=@GridSubKey)";
            DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql);
            cmd.AddInParameter("@UserID", DbType.Guid, crit.UserID);
            cmd.AddInParameter("@GridKey", DbType.String, crit.GridKey);
            cmd.AddInParameter("@GridSubKey", DbType.String, crit.GridSubKey);
            dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
            // When no row matches, nothing is assigned and the object stays new, which is the
            // state GetItem tests for.
            if (dr.Read())
            {
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mDescription= dr.GetString("aDescription");
                mLayoutSize = dr.GetInt32("aLayoutSize");
                mUserID = crit.UserID;
                // Set through the property so the key rules are re-evaluated for the loaded value;
                // the dirty flag this raises is cleared by MarkOld below.
                GridKey = crit.GridKey;
                mGridSubKey = crit.GridSubKey;
                // The buffer length comes from aLayoutSize, so a stored size of 0 yields an empty
                // array, and a size of 500 copies up to 500 bytes from aLayoutContent.
                mLayoutContent = new byte[mLayoutSize];
                dr.GetBytes("aLayoutContent", 0, mLayoutContent, 0, mLayoutContent.Length);
                // Marks the loaded object as existing and clean, so a later save takes the UPDATE
                // path instead of inserting.
                MarkOld();
            }
        }
        finally
        {
            if (dr != null)
                dr.Close();
        }
    }


    /// <summary>
    /// Inserts or updates a UIGridLayout, or removes it from the database if it has been marked as Deleted.
    /// </summary>
    protected override void DataPortal_Update()
    {
        // There are no child objects to update, so we simply update the 
        // business object.

        // delete object
        if (IsDeleted)
        {
            // A deleted object that was never saved has no row, so only the state reset below is
            // needed.
            if (!IsNew)
            {
                DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID=@UserID AND aGridKey=@GridKey AND aGridSubKey=@GridSubKey");
                cmd.AddInParameter("@UserID", DbType.Guid, mUserID);
                cmd.AddInParameter("@GridKey", DbType.String, mGridKey);
                cmd.AddInParameter("@GridSubKey", DbType.String, mGridSubKey);

                using (IDbConnection cn = DBUtil.DB.GetConnection())
                {
                    cn.Open();
                    // The delete runs in its own transaction; any failure rolls back and rethrows
                    // to the caller.
                    IDbTransaction tr = cn.BeginTransaction();
                    try
                    {
                        DBUtil.DB.ExecuteNonQuery(cmd, tr);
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
            

            // After deletion the instance counts as new again, so saving it once more would insert
            // a fresh row.
            MarkNew();
            return;
        }

        // One timestamp is taken up front so that the stored aModified and the in-memory
        // mModified, set after commit, match.
        DateTime dtWhen = DBUtil.CurrentWorkingDateTime;

        // create or update the object
        DBCommandWrapper command = null;

        if (IsNew)
        {
            // On insert the current user is written as both creator and modifier; the @Created
            // parameter is read only by this statement.
            command = DBUtil.GetCommandFromSQL("INSERT INTO aUIGridLayout (aUserID, aGridKey, aGridSubKey, aDescription, aLayoutSize, aLayoutContent, aCreated,aModified,aCreator,aModifier) VALUES (@UserID,@GridKey,@GridSubKey, @Description,@LayoutSize,@LayoutContent,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
        }
        else
        {
            // The WHERE clause matches on the same current UserID, GridKey and GridSubKey values
            // that are being written, so it reaches the row whose keys equal the object's present
            // keys.
            command = DBUtil.GetCommandFromSQL("UPDATE aUIGridLayout SET aUserID=@UserID, aGridKey=@GridKey, aGridSubKey=@GridSubKey, aDescription=@Description, aLayoutSize=@LayoutSize, aLayoutContent=@LayoutContent, aModifier=@CurrentUserID, aModified=@Modified WHERE aUIGridLayout.aUserID=@UserID AND aUIGridLayout.aGridKey=@GridKey AND aUIGridLayout.aGridSubKey=@GridSubKey");
        }
        command.AddInParameter("@UserID", DbType.Guid, mUserID);
        command.AddInParameter("@GridKey", DbType.String, mGridKey);
        command.AddInParameter("@GridSubKey", DbType.String, mGridSubKey);
        command.AddInParameter("@Description", DbType.String, mDescription);
        command.AddInParameter("@LayoutSize", DbType.Int32, mLayoutSize);
        command.AddInParameter("@LayoutContent", DbType.Object, mLayoutContent);
        command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

        // Created is converted back to UTC for storage, the reverse of the ToLocal conversion in
        // Fetch.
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
            // This is reached only after a successful commit; a failure rethrows before it,
            // leaving Modified at its previous value.
            mModified.Date = dtWhen;
        }
    }
    #endregion
}
}
