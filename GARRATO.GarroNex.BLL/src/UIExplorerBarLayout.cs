/*
 * Holds one persisted explorer-bar layout for a user and key pair: the raw layout bytes, their
 * size, two split positions and audit fields. GetItem fetches the row for that pair. When no row
 * matches, the key stays at the empty string the constructor set, and GetItem returns a fresh
 * object with the key and user filled in. The setters mark the object dirty, and DataPortal_Update
 * deletes, inserts or updates the row inside a transaction, locating it by user and key. The
 * stored size decides how many bytes are read back on fetch, so it has to stay in step with the
 * content.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.IO;
using System.Data;
using System.Data.SqlClient;

//********************
//WARN tracking layoutsize automatically here
//BE SURE to curb it in any mods there
//DON'T want to mess tracking up
//********************
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class UIExplorerBarLayout : BusinessBase
    {

        #region Business Properties and Methods
        /// <summary>
        /// These audit fields are set by the constructor or the fetch and are written only through
        /// DataPortal_Update; they have no public setters.
        /// </summary>
        private SmartDate mCreated;
        private SmartDate mModified;
        private System.Guid mCreator;
        private System.Guid mModifier;

        private System.Guid mUserID;
        /// <summary>
        /// Together with mUserID, this forms the row's identity in aUIExplorerBarLayout.
        /// </summary>
        private string mKey;
        /// <summary>
        /// The byte count of the layout. On fetch it sizes the buffer that aLayoutContent is read
        /// into.
        /// </summary>
        private int mLayoutSize;
        private byte[] mLayoutContent;
        /// <summary>
        /// Both split positions are saved as Int16 and read back with GetInt16.
        /// </summary>
        private int mSplitPosition1;
        private int mSplitPosition2;



        /// <summary>
        /// Assigning Key through its property, rather than the field, breaks the KeyRequired rule
        /// and marks the object dirty, so a new item is invalid until a real key is set.
        /// </summary>
        private UIExplorerBarLayout()
        {
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
            Key = "";
        }

        #region Properties and Methods

        #region Properties



        /// <summary>
        /// Access UserID
        /// </summary>		
        /// <value>UserID</value>
        public System.Guid UserID
        {
            get
            {
                return mUserID;
            }
            set
            {
                // This setter does not call MarkDirty. GetItem sets the user on a new object right
                // after Key, which already marks it dirty.
                if (mUserID != value)
                {
                    mUserID = value;
                }
            }
        }



        /// <summary>
        /// Creation date
        /// </summary>		
        /// <value>Created</value>
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }

        /// <summary>
        /// Last modified date
        /// </summary>		
        /// <value>Modified</value>
        public String Modified
        {
            get
            {
                return mModified.ToString();
            }
        }

        /// <summary>
        /// Access Creator
        /// </summary>		
        /// <value>Creator</value>
        public System.Guid Creator
        {
            get
            {
                return mCreator;
            }
        }

        /// <summary>
        /// Access Modifier
        /// </summary>		
        /// <value>Modifier</value>
        public System.Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }





        /// <summary>
        /// Access LayoutSize
        /// </summary>		
        /// <value>LayoutSize</value>
        public int LayoutSize
        {
            get
            {
                return mLayoutSize;
            }
            set
            {
                // Setting this independently of the content changes how many bytes a later fetch
                // reads back.
                if (mLayoutSize != value)
                {
                    mLayoutSize = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get the layout content as a MemoryStream (opposite of other layouts)
        /// </summary>
        /// <returns></returns>
        public MemoryStream GetExplorerBarLayoutContent()
        {
            // Requires the content to have been loaded or set first, because it wraps the stored
            // array directly.
            return new MemoryStream(mLayoutContent);
        }


        /// <summary>
        /// Set the value of the layout layout content as a MemoryStream (opposite of other layouts)
        /// </summary>
        public void SetExplorerBarLayoutContent(MemoryStream mStream)
        {
            // Rewinds the stream so the whole stream is copied, whatever its current position.
            mStream.Position = 0;
            // The array is one byte longer than the stream. A 100-byte stream gives a 101-byte
            // array whose last byte is zero, while mLayoutSize records 100, so a reload returns
            // the 100 bytes.
            byte[] b = new byte[mStream.Length + 1];
            mStream.Read(b, 0, (Int32)mStream.Length);
            // Assigns the field directly rather than through LayoutSize, so the dirty mark happens
            // once, below.
            mLayoutSize = (Int32)mStream.Length;
            mLayoutContent = b;
            MarkDirty();
        }


        /// <summary>
        /// Access Key
        /// </summary>		
        /// <value>Key</value>
        public string Key
        {
            get
            {
                return mKey;
            }
            set
            {
                if (mKey != value)
                {
                    mKey = value;
                    // Each Assert records the rule as broken when its condition is true and clears
                    // it otherwise. An empty key breaks KeyRequired, and a key of more than 255
                    // characters breaks KeyLength.
                    BrokenRules.Assert("KeyRequired", "Error.Object.RequiredFieldEmpty,UIExplorerBarLayout.Label.Key", "Key", value.Length == 0);
                    BrokenRules.Assert("KeyLength", "Error.Object.FieldLengthExceeded255,UIExplorerBarLayout.Label.Key", "Key", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public int SplitPosition1
        {
            get { return mSplitPosition1; }
            set
            {
                if (mSplitPosition1 != value)
                {
                    mSplitPosition1 = value;
                    MarkDirty();
                }
            }
        }

        public int SplitPosition2
        {
            get { return mSplitPosition2; }
            set
            {
                if (mSplitPosition2 != value)
                {
                    mSplitPosition2 = value;
                    MarkDirty();
                }
            }
        }
        #endregion

        #region Methods




        #endregion

        #endregion

        #endregion

        #region Factory Methods

        /// <summary>
        /// Get a new item using the specified rootobject key
        /// </summary>
        /// <returns>UIExplorerBarLayout</returns>
        public static UIExplorerBarLayout NewItem()
        {
            // The returned item starts with an empty key, so it stays invalid until Key is set.
            return new UIExplorerBarLayout();
        }

        public static UIExplorerBarLayout GetItem(string sKey, System.Guid UserID)
        {
            // DataPortal builds the object through the private constructor. An empty mKey
            // afterwards means no row matched the user and key.
            UIExplorerBarLayout o = (UIExplorerBarLayout)DataPortal.Fetch(new Criteria(sKey,  UserID));
            if (o.mKey == "")
            {
                o = new UIExplorerBarLayout();
                o.Key = sKey;
                o.UserID = UserID;
            }
            return o;
        }


        #endregion

        #region Criteria

        /// <summary>
        /// User and key together select the row, matching the composite key used by delete and
        /// update.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public string Key;
            public System.Guid UserID;
            public Criteria(string _Key, System.Guid _UserID)
            {
                Key = _Key;
                UserID = _UserID;
            }
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Loads a UIExplorerBarLayout
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cmd =
                    DBUtil.DB.GetSqlStringCommandWrapper(
                    "SELECT * from aUIExplorerBarLayout WHERE (aUIExplorerBarLayout.aUserID=@UserID AND aUIExplorerBarLayout.aKey=@Key)");
                cmd.AddInParameter("@UserID", DbType.Guid, crit.UserID);
                cmd.AddInParameter("@Key", DbType.String, crit.Key);
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                // Only the first row is read, because the user and key pair is expected to
                // identify a single layout.
                if (dr.Read())
                {
                    mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    mCreator = dr.GetGuid("aCreator");
                    mModifier = dr.GetGuid("aModifier");
                    mLayoutSize = dr.GetInt32("aLayoutSize");
                    // The user ID comes from the criteria rather than the column; it is the same
                    // value the WHERE clause matched.
                    mUserID = (System.Guid)crit.UserID;
                    mSplitPosition1 = (int)dr.GetInt16("aSplitPosition1");
                    mSplitPosition2 = (int)dr.GetInt16("aSplitPosition2");
                    // Going through the property re-runs the key rules. The MarkOld call at the
                    // end then clears the dirty flag this assignment raised.
                    Key = (string)crit.Key;
                    // The buffer is exactly the stored size. With aLayoutSize 100, the first 100
                    // bytes of aLayoutContent are copied.
                    mLayoutContent = new byte[mLayoutSize];
                    dr.GetBytes("aLayoutContent", 0, mLayoutContent, 0, mLayoutContent.Length);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            // Runs even when no row was found. GetItem discards that object in that case.
            MarkOld();
        }

        /// <summary>
        /// Save new or updated data
        /// </summary>
        protected override void DataPortal_Update()
        {
            if (IsDeleted)
            {
                // A never-saved object has no row to remove, so the delete is skipped.
                if (!this.IsNew)
                {
                    DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL("DELETE FROM aUIExplorerBarLayout WHERE aUserID=@UserID AND aKey=@Key");
                    //Added to support composite keys
                    cmdDelete.AddInParameter("@UserID", DbType.Guid, mUserID);
                    cmdDelete.AddInParameter("@Key", DbType.String, mKey);
                    using (IDbConnection c = DBUtil.DB.GetConnection())
                    {
                        c.Open();
                        IDbTransaction t = c.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cmdDelete, t);
                            t.Commit();
                        }
                        catch
                        {
                            t.Rollback();
                            throw;
                        }
                        finally
                        {
                            c.Close();
                        }
                    }
                }
                // Marks the object new after deletion, so a later save inserts instead of
                // updating.
                MarkNew();
                return;
            }
            // One timestamp feeds both the @Modified parameter and mModified after commit, so the
            // object and the row agree.
            System.DateTime dtModified = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cmd = null;
            if (base.IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aUIExplorerBarLayout " +
                    "(aUserID, aKey, aLayoutSize, aLayoutContent, aSplitPosition1, aSplitPosition2, aCreated,aModified,aCreator,aModifier) VALUES " +
                    "(@UserID,@Key, @LayoutSize,@LayoutContent,@SplitPosition1, @SplitPosition2,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
            }
            else
            {
                // The row is located by the current user and key, and the same values are written
                // back in SET.
                cmd = DBUtil.GetCommandFromSQL("UPDATE aUIExplorerBarLayout " +
                    "SET aUserID=@UserID, aKey=@Key, aLayoutSize=@LayoutSize, aLayoutContent=@LayoutContent, aSplitPosition1=@SplitPosition1, " +
                    "aSplitPosition2=@SplitPosition2, aModifier=@CurrentUserID, aModified=@Modified " +
                    "WHERE aUIExplorerBarLayout.aUserID=@UserID AND aUIExplorerBarLayout.aKey=@Key");
            }
            cmd.AddInParameter("@UserID", DbType.Guid, mUserID);
            cmd.AddInParameter("@Key", DbType.String, mKey);
            cmd.AddInParameter("@LayoutSize", DbType.Int32, mLayoutSize);
            cmd.AddInParameter("@LayoutContent", DbType.Object, mLayoutContent);
            cmd.AddInParameter("@SplitPosition1", DbType.Int16, mSplitPosition1);
            cmd.AddInParameter("@SplitPosition2", DbType.Int16, mSplitPosition2);
            // The base class's CurrentUserID is both creator and modifier on insert, and modifier
            // only on update.
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Both dates are converted to UTC before storage. The fetch converts them back with
            // ToLocal.
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));



            using (IDbConnection c = DBUtil.DB.GetConnection())
            {
                c.Open();
                IDbTransaction t = c.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, t);
                    // Marking the object old before commit means a later save issues UPDATE
                    // instead of INSERT.
                    MarkOld();
                    t.Commit();
                    // mModified changes only after a successful commit. A rollback leaves it at
                    // its previous value.
                    mModified.Date = dtModified;
                }
                catch
                {
                    t.Rollback();
                    throw;
                }
                finally
                {
                    c.Close();
                }
            }
        }

        #endregion

    }
}
