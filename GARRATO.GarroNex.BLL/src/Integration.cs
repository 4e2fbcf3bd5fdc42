using System;
using GARRATO.Data;
using CSLA;
using System.Data;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;
using GARRATO.Profile;
using System.ComponentModel;
using System.Security;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Integration object!!!!
    /// </summary>
    [Serializable()]
    public class Integration : BusinessBase
    {

        #region Business Methods

        private bool bReadOnly;

        //id, uniqueidentifier, No
        private System.Guid mID;
        public System.Guid ID
        {
            get { return mID; }
        }


        //Created, datetime, No
        private SmartDate mCreated;
        public string Created
        {
            get { return mCreated.ToString(); }
        }


        //Modified, datetime, No
        private SmartDate mModified;
        public string Modified
        {
            get { return mModified.ToString(); }
        }



        //Creator, uniqueidentifier, No
        private System.Guid mCreator;
        public System.Guid Creator
        {
            get { return mCreator; }
        }

        //Modifier, uniqueidentifier, No
        private System.Guid mModifier;
        public System.Guid Modifier
        {
            get { return mModifier; }
        }


        //object to hold all links
        private IntegrationMaps mMaps;
        public IntegrationMaps Maps
        {
            get { return mMaps; }
        }

        //Active, bit, No
        private bool mActive;
        public bool Active
        {
            get { return mActive; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }


        //Name, nvarchar(255), No
        private string mName;
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;

                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Integration.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Integration.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }




        //LastConnect, datetime, No
        private SmartDate mLastConnect;
        public DateTime LastConnect
        {
            get
            {
                return mLastConnect.Date;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mLastConnect.Date != value)
                {
                    mLastConnect.Date = value;
                    MarkDirty();
                }
            }
        }



        //AppID, uniqueidentifier, No
        private System.Guid mAppID = System.Guid.NewGuid();
        /// <summary>
        /// This is used to contain the unique identifier of the integration app that this object instance is associated with
        /// all of the tied objects will use this ID to associate with their creator
        /// </summary>
        public System.Guid AppID
        {
            get { return mAppID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mAppID != value)
                {
                    mAppID = value;

                    BrokenRules.Assert("AppIDRequired", "Error.Object.RequiredFieldEmpty,Integration.AppID", "AppID", value == System.Guid.Empty);
                    MarkDirty();
                }
            }
        }


        //AppVersion, nvarchar(25), No
        private string mAppVersion;
        public string AppVersion
        {
            get { return mAppVersion; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mAppVersion != value)
                {
                    mAppVersion = value;

                    BrokenRules.Assert("AppVersionRequired", "Error.Object.RequiredFieldEmpty,Integration.Label.AppVersion", "AppVersion", value.Length == 0);
                    BrokenRules.Assert("AppVersionLength", "Error.Object.FieldLengthExceeded,Integration.Label.AppVersion,25", "AppVersion", value.Length > 25);
                    MarkDirty();
                }
            }
        }


        //SyncCheckPoint, nvarchar(255), Yes
        private string mSyncCheckPoint = "";
        public string SyncCheckPoint
        {
            get
            {
                return mSyncCheckPoint;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mSyncCheckPoint != value)
                {
                    mSyncCheckPoint = value;
                    BrokenRules.Assert("SyncCheckPointLength", "Error.Object.FieldLengthExceeded255,Integration.Label.SyncCheckPoint", "SyncCheckPoint", mSyncCheckPoint.Length > 255);
                    MarkDirty();
                }
            }
        }



        //AIObject, image, Yes
        //allow the sub application to store a dumped serialized version of an entire sub-object for use later
        private object mAIObject = null;
        public object AIObject
        {
            get { return mAIObject; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                mAIObject = value;
                MarkDirty();
            }
        }


        private void ThrowSetError()
        {
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Integration")));
        }


        public override string ToString()
        {
            return "Integration" + mID.ToString();
        }


        public override bool Equals(object obj)
        {
            // Two objects are equivalent if they are both non-null, and if they have the same ID and the exact same type. (e.g. not equal if they are derrived classes with the same ID
            if (obj == null || GetType() != obj.GetType()) return false;

            Integration compareTo = (Integration)obj;
            return (mID == compareTo.mID);
        }

        public override int GetHashCode()
        {
            //MSDN on object.GetHashCode says:
            //"If two objects compare as equal, the GetHashCode method for each object
            //must return the same value."
            //'"So, if you override GetHashCode, you must override Equals as well. If you override Equals,
            //you must override GetHashCode..."
            //(http://msdn.microsoft.com/en-us/library/system.object.gethashcode.aspx)

            return ("Integration" + mID.ToString()).GetHashCode();
        }

        #endregion

        #region Constructors

        private Integration()
        {
            mID = System.Guid.NewGuid();
            Active = true;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
            mMaps = IntegrationMaps.NewItems();
            mLastConnect = new SmartDate();
            AppID = System.Guid.Empty;
            Name = "";
            AppVersion = "";
        }

        #endregion

        #region Static Factory Methods


        /// <summary>
        /// Check for a match to an app ID
        /// </summary>
        /// <param name="AppID"></param>
        /// <returns></returns>
        public static bool IntegrationExists(Guid AppID)
        {
            return IntegrationExistanceChecker.IntegrationExists(AppID);
        }



        /// <summary>
        /// Factory method. Creates a new <see cref="Integration"/> object.
        /// </summary>
        /// <returns>A reference to the created <see cref="Integration"/> object.</returns>
        public static Integration NewItem(System.Guid AppID)
        {
            return new Integration() { AppID = AppID };
        }




        /// <summary>
        /// Factory method using criteria. Gets an existing <see cref="Integration"/> object using the specified criteria.
        /// </summary>
        /// <param name="ID">The AppID of the Integration to fetch.</param>
        /// <returns>A reference to the fetched <see cref="Integration"/> object.</returns>
        public static Integration GetItem(System.Guid ID)
        {
            return (Integration)DataPortal.Fetch(new Criteria(ID));
        }


        /// <summary>
        /// Factory method using criteria. Deletes an existing <see cref="Integration"/> object using the specified criteria.
        /// </summary>
        /// <param name="ID">The AppID of the Integration to delete.</param>
        public static void DeleteItem(System.Guid ID)
        {
            DataPortal.Delete(new Criteria(ID));
        }

        #endregion

        #region Data Access Portal


        [Serializable()]
        private class Criteria
        {
            public System.Guid ID;
            public Criteria(System.Guid _ID)
            {
                this.ID = _ID;
            }
        }



        /// <summary>
        /// Loads a <see cref="Integration"/> object from the database, based on given criteria.
        /// </summary>
        /// <param name="Criteria">The AppID of the Integration to load.</param>
        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;
            CSLA.Data.SafeDataReader dr = null;
            try
            {


                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aIntegration WHERE AAPPID=@ID;", crit.ID);


                if (!dr.Read())
                {
                    DBUtil.ThrowFetchError("Integration ID: " + crit.ID.ToString());
                }


                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");


                mActive = dr.GetBoolean("AACTIVE");
                AppID = dr.GetGuid("AAPPID");
                Name = dr.GetString("aName");
                AppVersion = dr.GetString("AAPPVERSION");
                mSyncCheckPoint = dr.GetString("aSyncCheckPoint");
                mLastConnect = DBUtil.ToLocal(dr.GetSmartDate("aLastConnect"));



                int iDataSize = dr.GetInt32("aIObjectSize");
                if (iDataSize > 0)
                {
                    BinaryFormatter formatter = new BinaryFormatter();
                    formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

                    //hand's down the easiest serialized deserialization I've found in this case
                    Byte[] b = new Byte[iDataSize];
                    dr.GetBytes("aIObject", 0, b, 0, iDataSize);
                    MemoryStream stm = new MemoryStream(b);
                    mAIObject = formatter.Deserialize(stm);
                }
                else
                {
                    mAIObject = null;
                }

                if (dr != null)
                    dr.Close();


                //Fetch child objects here!
                //Get Maps
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aIntegrationMap WHERE aIntegrationMap.aIntegrationID=@ID;", this.mID);
                mMaps = IntegrationMaps.GetItems(dr);

                if (dr != null)
                    dr.Close();





            }
            finally
            {
                if (dr != null) dr.Close();
            }

            MarkOld();
            IntegrationLog.Log(mID, "Fetch: " + Name + " " + mAppID.ToString());
        }

        /// <summary>
        /// Called by the server-side DataPortal to insert, update or delete this object
        /// and its maps within a transaction.
        /// </summary>
        protected override void DataPortal_Update()
        {
            if (!IsNew)
            {
                //check that the date in the modified field is the same as what's in the database, if not then
                //the user selected this, got put on hold, when they finished editing the record changed in the db by someone else and
                //then they tried to update, bad, throw an exception
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aIntegration");
            }

            if (IsDeleted)
            {
                if (!IsNew)
                {


                    //delete

                    IntegrationLog.Log(mID, "Delete: " + Name + " " + mAppID.ToString());

                    DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegration WHERE AAPPID = @ID;");
                    deleteCommand.AddInParameter("@ID", DbType.Guid, mAppID);


                    DBCommandWrapper deleteMapCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegrationMap WHERE aIntegrationID = @ID;");
                    deleteMapCommand.AddInParameter("@ID", DbType.Guid, mID);

                    using (IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        IDbTransaction tr = cn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(deleteMapCommand, tr);
                            DBUtil.DB.ExecuteNonQuery(deleteCommand, tr);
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
                MarkNew();
                return;
            }

            //Update


            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;
            if (IsNew)
            {

                cmd = DBUtil.GetCommandFromSQL(@"INSERT INTO aIntegration (aID, AACTIVE, aCreated,aModified,aCreator,aModifier,
            aName,aLastConnect,aIObject,aIObjectSize,AAPPID,AAPPVERSION,aSyncCheckPoint) VALUES 
            (@ID,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID,
            @Name,@LastConnect,@IObject,@IObjectSize,@AppID,@AppVersion,@SyncCheckPoint)");


            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL(@"UPDATE aIntegration SET aID=@ID, 
            AACTIVE=@Active,aModified=@Modified,aModifier=@CurrentUserID,
            aName=@Name, aLastConnect=@LastConnect,aIObject=@IObject,aIObjectSize=@IObjectSize,
            AAPPID=@AppID,AAPPVERSION=@AppVersion,aSyncCheckPoint=@SyncCheckPoint WHERE aID=@ID");
            }

            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@Active", DbType.Boolean, mActive);
            cmd.AddInParameter("@Name", DbType.String, mName);
            cmd.AddInParameter("@LastConnect", DbType.DateTime, DBUtil.ToUTC(mLastConnect).DBValue);
            cmd.AddInParameter("@AppID", DbType.Guid, mAppID);
            if (mAIObject != null)
            {

                MemoryStream stm = new MemoryStream();

                BinaryFormatter formatter = new BinaryFormatter();
                formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

                formatter.Serialize(stm, mAIObject);

                cmd.AddInParameter("@IObjectSize", DbType.Int32, (int)stm.Length);
                cmd.AddInParameter("@IObject", DbType.Object, stm.GetBuffer());
            }
            else
            {
                cmd.AddInParameter("@IObjectSize", DbType.Int32, 0);
                cmd.AddInParameter("@IObject", DbType.Object, new Byte[1]);
            }

            cmd.AddInParameter("@AppVersion", DbType.String, mAppVersion);
            cmd.AddInParameter("@SyncCheckPoint", DbType.String, mSyncCheckPoint);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);


                    mMaps.Update(this, tr);

                    MarkOld();


                    tr.Commit();
                }
                catch (Exception ex)
                {

                    IntegrationLog.Log(mAppID, "Update exception: " + Name + " " + mAppID.ToString() + "\r\n" + ex.Message);
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
                mModified.Date = dtNow;
            }

            IntegrationLog.Log(mAppID, "Saved: " + Name + " " + mAppID.ToString());
        }



        /// <summary>
        /// Called by the server-side DataPortal to delete the integration with the given AppID
        /// and its maps within a transaction.
        /// </summary>
        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            IntegrationExistanceChecker existcheck = IntegrationExistanceChecker.IntegrationExistsEx(crit.ID);
            if (!existcheck.Exists) return;//already deleted

            System.Guid currentID = existcheck.InternalID;

            //delete

            DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegration WHERE AAPPID = @ID;");
            deleteCommand.AddInParameter("@ID", DbType.Guid, crit.ID);


            DBCommandWrapper deleteMapCommand = DBUtil.GetCommandFromSQL("DELETE FROM aIntegrationMap WHERE aIntegrationID = @ID;");
            deleteMapCommand.AddInParameter("@ID", DbType.Guid, currentID);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(deleteMapCommand, tr);
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, tr);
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

        }//end delete

        #endregion

        #region Broken rules

        /// <summary>
        /// Summary of broken rules 
        /// </summary>
        public override bool IsValid
        {
            get
            {
                return base.IsValid && mMaps.IsValid;
            }
        }


        /// <summary>
        /// Summary of if dirty
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                return base.IsDirty || mMaps.IsDirty;
            }
        }



        #endregion

    }//end class Integration





    /// <summary>
    /// Special class that streams just enough data to determine existance of an integration
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class IntegrationExistanceChecker : ReadOnlyBase
    {
        private bool mExists;
        internal bool Exists
        {
            get { return mExists; }
        }

        private System.Guid mInternalID;
        internal System.Guid InternalID
        {
            get { return mInternalID; }
        }

        private IntegrationExistanceChecker() { }

        [Serializable()]
        private class Criteria
        {
            public System.Guid IntegrationAppID;
            public Criteria(System.Guid _IntegrationAppID)
            {
                IntegrationAppID = _IntegrationAppID;
            }
        }


        internal static bool IntegrationExists(System.Guid IntegrationAppID)
        {
            IntegrationExistanceChecker _iec = (IntegrationExistanceChecker)DataPortal.Fetch(new Criteria(IntegrationAppID));
            return _iec.mExists;
        }


        internal static IntegrationExistanceChecker IntegrationExistsEx(System.Guid IntegrationAppID)
        {
            IntegrationExistanceChecker _iec = (IntegrationExistanceChecker)DataPortal.Fetch(new Criteria(IntegrationAppID));
            return _iec;
        }




        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            System.Guid guidCheck;

            guidCheck = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AID FROM aIntegration WHERE (AAPPID = @ID)", crit.IntegrationAppID));

            if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AAPPID FROM aIntegration WHERE (AAPPID = @ID)", crit.IntegrationAppID)) == System.Guid.Empty)
            {
                mExists = false;
                return;
            }
            else
            {
                mExists = true;
                mInternalID = guidCheck;
                return;
            }
        }//end fetch
    }
}
