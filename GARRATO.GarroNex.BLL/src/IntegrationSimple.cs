/*
 * Loads, saves and deletes one row of the aIntegration table, which records an external
 * application identified by its AppID. Each row also carries an authentication text that is stored
 * as a UTF-16 byte blob. Static factories either build a new object or send a Criteria through the
 * CSLA DataPortal, which calls DataPortal_Fetch or DataPortal_Delete. Saving runs
 * DataPortal_Update, which inserts, updates or deletes depending on the IsNew and IsDeleted flags.
 * Integration rows are found by AppID, while their aIntegrationMap rows are keyed by the internal
 * ID, so every delete path uses both IDs. Each setter throws when bReadOnly is set, and otherwise
 * marks the object dirty and checks any field rules it has.
 */
using GARRATO.Data;
using System;
using System.Data;
using System.Security;
using System.Text;
using System.Xml.Serialization;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Integration business object
    /// </summary>
    [Serializable()]
    public class IntegrationSimple : BusinessBase
    {
        //private fields
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private bool mActive;
        /// <summary>
        /// Read from the database on fetch; an insert writes the current user into both the creator
        /// and modifier columns, and an update rewrites only the modifier.
        /// </summary>
        private Guid mCreator;
        private Guid mModifier;
        private string mName;
        private SmartDate mLastConnect;
        private string mAppVersion;
        /// <summary>
        /// Child collection whose own validity and dirtiness are folded into IsValid and IsDirty at
        /// the end of the class.
        /// </summary>
        private IntegrationMaps mMaps;
        private bool bReadOnly;
        /// <summary>
        /// Starts as a fresh random Guid so that the constructor's later assignment of Guid.Empty
        /// counts as a change and breaks the AppIDRequired rule.
        /// </summary>
        private Guid mAppID = Guid.NewGuid();
        /// <summary>
        /// Starts empty, which meets the only rule on this field, a maximum of 255 characters.
        /// </summary>
        private string mSyncCheckPoint = "";
        /// <summary>
        /// Held in memory as plain text; it is persisted as UTF-16 bytes in aIObject, with the byte
        /// count in aIObjectSize.
        /// </summary>
        private string mAIString=string.Empty;
       

        //business methods
        private IntegrationSimple()
        {
            //force use of factory methods
            //do not remove
            mID = Guid.NewGuid();
            // Assigned through the setter rather than the field, so the object is already dirty
            // when it is built.
            Active = true;
            // Stamped with the working time now; saving converts it to UTC before writing.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mMaps = GARRATO.GarroNex.BLL.IntegrationMaps.NewItems();
            mLastConnect = new SmartDate();
            // Changing from the random initial value to Guid.Empty breaks AppIDRequired; NewItem
            // sets the real AppID right after construction, which clears the rule unless that
            // value is also empty.
            AppID = Guid.Empty;
            // mName starts null, so an empty string counts as a change and breaks NameRequired;
            // AppVersion on the next line does the same for AppVersionRequired, so a new object
            // stays invalid until both are filled in.
            Name = "";
            AppVersion = "";
        }


        #region "Field property accessors"

        public Guid ID
        {
            get { return mID; }
        }

        /// <summary>
        /// Exposes the SmartDate as text, so the format comes from SmartDate.ToString; Modified
        /// below works the same way.
        /// </summary>
        public string Created
        {
            get { return mCreated.ToString(); }
        }

        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }

        public IntegrationMaps Maps
        {
            get { return mMaps; }
        }


        /// <summary>
        /// Active status of the object  
        /// Inactive objects do not show up on lookups and can only be seen on reports when specifically included
        /// </summary>
        public bool Active
        {
            get { return mActive; }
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

        /// <summary>
        /// Description of the object in plain text
        /// </summary>
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Rules are only re-checked when the value changes; an empty name breaks
                // NameRequired and a 256-character name breaks NameLength, and a null value
                // reaches value.Length and throws NullReferenceException.
                if (mName != value)
                {
                    mName = value;
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Integration.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Integration.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Date of the last connection between GarroNex and the external application  
        /// </summary>
        public DateTime LastConnect
        {
            get { return mLastConnect.Date; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Compares and stores only the Date of the SmartDate field, in place.
                if (mLastConnect.Date != value)
                {
                    mLastConnect.Date = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// ID for the other application so that GarroNex can know how to interact with it  
        /// </summary>
        public Guid AppID
        {
            get { return mAppID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAppID != value)
                {
                    mAppID = value;
                    // The only rule on AppID is that it is not Guid.Empty.
                    BrokenRules.Assert("AppIDRequired", "Error.Object.RequiredFieldEmpty,Integration.AppID", "AppID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Version of the external application  
        /// </summary>
        public string AppVersion
        {
            get { return mAppVersion; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAppVersion != value)
                {
                    mAppVersion = value;
                    BrokenRules.Assert("AppVersionRequired", "Error.Object.RequiredFieldEmpty,Integration.Label.AppVersion", "AppVersion", value.Length == 0);
                    // The limit here is 25 characters, not 255: a value such as "1.2.3" passes,
                    // while 26 characters break AppVersionLength.
                    BrokenRules.Assert("AppVersionLength", "Error.Object.FieldLengthExceeded,Integration.Label.AppVersion,25", "AppVersion", value.Length > 25);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Checkpoint for sync of data 
        /// </summary>
        public string SyncCheckPoint
        {
            get { return mSyncCheckPoint; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mSyncCheckPoint != value)
                {
                    mSyncCheckPoint = value;

                    // An empty checkpoint is allowed; only the length is checked.
                    BrokenRules.Assert("SyncCheckPointLength", "Error.Object.FieldLengthExceeded255,Integration.Label.SyncCheckPoint", "SyncCheckPoint", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// The are a serialized string with authentication information
        /// </summary>
        public string AIString
        {
            get => mAIString;
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Unlike the other setters, there is no equality check and no rule, so every
                // assignment marks the object dirty, even with the same value.
                mAIString = value;

                MarkDirty();

            }
        }


        /// <summary>
        /// The message is a localized format filled with the localized object name; since it always
        /// throws, the statements after each call in the setters do not run.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Integration")));
        }

        #endregion

        #region "standard overrides"

        public override string ToString()
        {
            return "IntegrationSimple" + mID.ToString();
        }

        /// <summary>
        /// Requires exactly the same runtime type, then compares only the internal ID, so two
        /// separately fetched copies of one row are equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;

            if (this.GetType() != obj.GetType())
                return false;

            IntegrationSimple compare = (IntegrationSimple)obj;
            return this.mID == compare.mID;
        }

        /// <summary>
        /// Hashes the same string that ToString builds, so equal IDs give equal hashes, in line
        /// with Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return ("IntegrationSimple" + mID.ToString()).GetHashCode();
        }



        #endregion

        #region "Factory methods"


        /// <summary>
        /// Check to see if an integration exists that matches a specific AppID passed in
        /// </summary>
        public static bool IntegrationExists(Guid AppID)
        {
            return IntegrationExistanceChecker.IntegrationExists(AppID);
        }



        public static IntegrationSimple NewItem(Guid AppID)
        {
            // The object initializer runs the AppID setter after the constructor, which clears
            // AppIDRequired for a non-empty AppID.
            return new IntegrationSimple() { AppID = AppID };
        }

        public static IntegrationSimple GetItem(Guid ID)
        {
            // DataPortal_Fetch matches this Guid against AAPPID, so callers pass the external
            // application ID, not the internal aID.
            return (IntegrationSimple)DataPortal.Fetch(new Criteria(ID));
        }


        public static void DeleteItem(Guid ID)
        {
            // DataPortal_Delete also treats this Guid as the AppID and looks up the internal ID
            // itself.
            DataPortal.Delete(new Criteria(ID));
        }

        /// <summary>
        /// Carries the single Guid through the DataPortal; it is marked serializable so it can be
        /// passed across the portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }
        #endregion

        #region "data access methods"

        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aIntegration WHERE AAPPID=@ID;", crit.ID);
                if (!dr.Read())
                {
                    // When no row matches, DBUtil.ThrowFetchError is called with the requested ID.
                    DBUtil.ThrowFetchError("Integration ID: " + crit.ID.ToString());
                }
                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mActive = dr.GetBoolean("AACTIVE");
                // AppID, Name and AppVersion go through their setters, which re-evaluate their
                // rules against the stored values and mark the object dirty; MarkOld after the
                // reader closes clears that dirty state.
                AppID = dr.GetGuid("AAPPID");
                Name = dr.GetString("aName");
                AppVersion = dr.GetString("AAPPVERSION");
                mSyncCheckPoint = dr.GetString("aSyncCheckPoint");
                // Dates are stored in UTC and converted to local time here; DataPortal_Update
                // converts them back with ToUTC.
                mLastConnect = DBUtil.ToLocal(dr.GetSmartDate("aLastConnect"));

                // aIObjectSize is the number of bytes in aIObject; for example, "NO DATA" is saved
                // as 14 bytes, because Encoding.Unicode uses two bytes for each of its characters.
                int size = dr.GetInt32("aIObjectSize");
                // A size of zero or less leaves the text empty without reading the blob.
                if (size >0)
                {
                    byte[] bytes = new byte[size];
                    dr.GetBytes("aIObject", 0, bytes, 0, size);
                    mAIString = Encoding.Unicode.GetString(bytes);
                }
                else
                {
                    mAIString = String.Empty;
                }




                if (dr != null)
                    dr.Close();
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }

            // Marks the object as not new and clean, so the next save updates the row instead of
            // inserting it.
            MarkOld();
            IntegrationLog.Log(mID, "(simple) Fetch: " + Name + " " + mAppID.ToString());
        }


        protected override void DataPortal_Update()
        {


            //NOTE: No need to check if INTERNAL id 
            //is in use by another integration because 
            //internal ID can't be modified externally
            //even if the AppID for a record is, which 
            //would be programming error on integration author's part





            //If the record is NOT new, check for concurrency violation
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aIntegration");

            // The concurrency check above, against mModified, runs before deletes as well as
            // updates. A deleted object that was never saved skips the database. A saved one
            // removes its map rows by internal ID and its integration row by AppID in one
            // transaction, so a failure leaves both in place.
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    IntegrationLog.Log(mID, "(simple)Delete: " + Name + " " + mAppID.ToString());
                    DBCommandWrapper deleteIntegrationCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegration WHERE AAPPID = @ID;");
                    deleteIntegrationCommand.AddInParameter("@ID", DbType.Guid, mAppID);
                    DBCommandWrapper deleteMapCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegrationMap WHERE aIntegrationID = @ID;");
                    deleteMapCommand.AddInParameter("@ID", DbType.Guid, mID);
                    //ACID
                    using (IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        IDbTransaction tnx = cn.BeginTransaction();
                        try
                        {
                            // Map rows are removed first, then the integration row; both run on
                            // the same transaction tnx.
                            DBUtil.DB.ExecuteNonQuery(deleteMapCommand, tnx);
                            DBUtil.DB.ExecuteNonQuery(deleteIntegrationCommand, tnx);

                            tnx.Commit();
                        }
                        catch
                        {
                            // The rollback undoes both deletes, and the exception is rethrown to
                            // the caller.
                            tnx.Rollback();
                            throw;
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                }

                // After a delete the object is marked new again, so saving it later inserts a
                // fresh row.
                MarkNew();
                return;
            }


            // One timestamp serves both the stored aModified value and, after the commit,
            // mModified.
            DateTime now = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper m_objCommand = null;
            if (IsNew)
            {
                // The insert writes the current user into both aCreator and aModifier.
                m_objCommand = DBUtil.GetCommandFromSQL("INSERT INTO aIntegration (aID, AACTIVE, aCreated,aModified,aCreator,aModifier, aName,aLastConnect,aIObject,aIObjectSize,AAPPID,AAPPVERSION,aSyncCheckPoint) VALUES (@ID,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID, @Name,@LastConnect,@IObject,@IObjectSize,@AppID,@AppVersion,@SyncCheckPoint)");

            }
            else
            {
                // The row is found by AAPPID, and aID is rewritten from mID; aCreated and aCreator
                // are left as they are.
                m_objCommand = DBUtil.GetCommandFromSQL("UPDATE aIntegration SET aID=@ID, AACTIVE=@Active,aModified=@Modified,aModifier=@CurrentUserID,aName=@Name, aLastConnect=@LastConnect,aIObject=@IObject,aIObjectSize=@IObjectSize, AAPPID=@AppID,AAPPVERSION=@AppVersion,aSyncCheckPoint=@SyncCheckPoint WHERE AAPPID=@AppID");


            }

            //required fields
            m_objCommand.AddInParameter("@ID", DbType.Guid, mID);
            m_objCommand.AddInParameter("@Active", DbType.Boolean, mActive);
            m_objCommand.AddInParameter("@Name", DbType.String, mName);
            // DBValue lets an empty LastConnect date be stored as a database null.
            m_objCommand.AddInParameter("@LastConnect", DbType.DateTime, DBUtil.ToUTC(mLastConnect).DBValue);
            m_objCommand.AddInParameter("@AppID", DbType.Guid, mAppID);
            // A blank value is replaced by "NO DATA" in the field itself, so the object holds that
            // text after saving, and a later fetch reads it back instead of an empty string.
            if (String.IsNullOrWhiteSpace(mAIString))
            {
                mAIString = "NO DATA";
            }
            var bytes = Encoding.Unicode.GetBytes(mAIString);
            // The byte count is stored next to the blob for DataPortal_Fetch; for example, "abc"
            // gives 6.
            m_objCommand.AddInParameter("@IObjectSize", DbType.Int32, bytes.GetLength(0));
            m_objCommand.AddInParameter("@IObject", DbType.Object, bytes);


            m_objCommand.AddInParameter("@AppVersion", DbType.String, mAppVersion);
            m_objCommand.AddInParameter("@SyncCheckPoint", DbType.String, mSyncCheckPoint);

            m_objCommand.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Only the INSERT statement uses @Created; the UPDATE text has no placeholder for it.
            m_objCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            m_objCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(now));

            //ACID
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tnx = cn.BeginTransaction();
                try
                {
                    // A single statement runs inside the transaction, and MarkOld is called before
                    // the commit.
                    DBUtil.DB.ExecuteNonQuery(m_objCommand, tnx);
                    MarkOld();

                    tnx.Commit();
                }
                catch (Exception f)
                {
                    // The failure is logged under the AppID with the exception message, then
                    // rolled back and rethrown.
                    IntegrationLog.Log(mAppID, "(simple) Update exception: " + Name + " " + mAppID.ToString() + "\r\n" + f.Message);
                    tnx.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
                //all updated, no exceptions so update modified
                //field from temp var, this also acts as confirmation
                //that the update went through on the client
                mModified.Date = now;
            }
            // Logged only after the commit and the mModified stamp succeed.
            IntegrationLog.Log(mAppID, "(simple) Saved: " + Name + " " + mAppID.ToString());
        }

        /// <summary>
        /// Delete a record
        /// </summary>
        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // Resolves the AppID to the internal ID needed for the map rows; an AppID with no
            // integration returns quietly without touching the database.
            IntegrationExistanceChecker check = IntegrationExistanceChecker.IntegrationExistsEx(crit.ID);
            if (!check.Exists)
                return;
            Guid InternalID = check.InternalID;

            DBCommandWrapper deleteIntegrationCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegration WHERE AAPPID = @ID;");
            deleteIntegrationCommand.AddInParameter("@ID", DbType.Guid, crit.ID);
            DBCommandWrapper deleteMapCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegrationMap WHERE aIntegrationID = @ID;");
            deleteMapCommand.AddInParameter("@ID", DbType.Guid, InternalID);
            //ACID
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tnx = cn.BeginTransaction();
                try
                {
                    // Same order and transaction as the delete branch of DataPortal_Update.
                    DBUtil.DB.ExecuteNonQuery(deleteMapCommand, tnx);
                    DBUtil.DB.ExecuteNonQuery(deleteIntegrationCommand, tnx);

                    tnx.Commit();
                }
                catch
                {
                    tnx.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }

        }
        #endregion

        #region "Extended Properties and Custom Fields"

        public override bool IsValid
        {
            // The object counts as valid only when its own rules and every rule in Maps pass.
            get { return base.IsValid && mMaps.IsValid; }
        }
        public override bool IsDirty
        {
            // A change made only inside Maps still makes the whole object dirty, so it can be
            // saved.
            get { return base.IsDirty || mMaps.IsDirty; }
        }

        #endregion

    }
}
