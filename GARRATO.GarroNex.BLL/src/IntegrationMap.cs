using System;
using CSLA;
using GARRATO.Data;
using System.Data;
using GARRATO.Profile;
using System.Security;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// IntegrationMap object!!!!!
    /// </summary>
    [Serializable()]
    public class IntegrationMap : BusinessBase
    {

        #region Business Methods



        private bool bReadOnly = false;


        //ID, uniqueidentifier, No
        private System.Guid mID;
        public System.Guid ID
        {
            get { return mID; }
        }



        //Creator, uniqueidentifier, No
        private System.Guid mCreator;
        public System.Guid Creator
        {
            get { return mCreator; }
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


        //Modifier, uniqueidentifier, Yes
        private System.Guid mModifier;
        public System.Guid Modifier
        {
            get { return mModifier; }
        }



        //IntegrationID, uniqueidentifier, No
        private System.Guid mIntegrationID;
        public System.Guid IntegrationID
        {
            get { return mIntegrationID; }
        }


        //RootObjectID, uniqueidentifier, No
        private System.Guid mRootObjectID = System.Guid.NewGuid();
        /// <summary>
        /// This holds the ID of the root object this map entry refers to
        /// </summary>
        public System.Guid RootObjectID
        {
            get { return mRootObjectID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRootObjectID != value)
                {
                    mRootObjectID = value;


                    BrokenRules.Assert("RootObjectID", "Error.Object.RequiredFieldEmpty,IntegrationMap.Label.RootObjectID",
                     "RootObjectID", value == System.Guid.Empty);

                    MarkDirty();
                }
            }
        }


        //RootObjectType, int, No
        private RootObjectTypes mRootObjectType;
        /// <summary>
        /// This is the type of object that the RootObjectID refers to ie Customer, PM, etc.
        /// </summary>
        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRootObjectType != value)
                {
                    mRootObjectType = value;


                    BrokenRules.Assert("RootObjectType", "Error.Object.RequiredFieldEmpty,IntegrationMap.Label.RootObjectType",
                     "RootObjectType", value == RootObjectTypes.Nothing);

                    MarkDirty();
                }
            }
        }



        //ForeignID, nvarchar(255), No
        private string mForeignID;
        /// <summary>
        /// This is the id of the item on the other side of the integration, usually text or numeric but could be anything
        /// </summary>
        public string ForeignID
        {
            get { return mForeignID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mForeignID != value)
                {
                    mForeignID = value;

                    BrokenRules.Assert("ForeignIDRequired", "Error.Object.RequiredFieldEmpty,IntegrationMap.Label.ForeignID", "ForeignID", value.Length == 0);
                    BrokenRules.Assert("ForeignIDLength", "Error.Object.FieldLengthExceeded255,IntegrationMap.Label.ForeignID", "ForeignID", value.Length > 255);
                    MarkDirty();
                }
            }
        }


        //Name, nvarchar(255), Yes
        private string mName = "";
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;

                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,IntegrationMap.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }



        //LastSync, smalldatetime, No
        private SmartDate mLastSync;
        public DateTime LastSync
        {
            get
            {
                return mLastSync.Date;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mLastSync.Date != value)
                {
                    mLastSync.Date = value;
                    MarkDirty();
                }
            }
        }

        //MapObject, image, Yes
        private object mMapObject = null;
        /// <summary>
        /// This is a one entry programobject stored in the integration map that the integrated
        /// program can create and use for its own purpose ie. a sub application can store some of its own information such as a seperately serializable object
        /// </summary>
        public object MapObject
        {
            get { return mMapObject; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mMapObject != value)
                {
                    mMapObject = value;
                    MarkDirty();
                }
            }
        }



        private string mGarroNexCheckSum = "";
        /// <summary>
        /// This Checksum represents the data that was exported to the other app
        /// it can be used at sync time to determine if the record in GarroNex has changed
        /// </summary>
        public string GarroNexCheckSum
        {
            get { return mGarroNexCheckSum; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mGarroNexCheckSum != value)
                {
                    mGarroNexCheckSum = value;
                    BrokenRules.Assert("GarroNexCheckSumLength",
                         "Error.Object.FieldLengthExceeded255,IntegrationMap.Label.GarroNexCheckSum", "GarroNexCheckSum", value.Length > 255);
                    MarkDirty();
                }
            }
        }




        private string mForeignCheckSum = "";
        /// <summary>
        /// Contains the checksum of the foreign data that was previously exported from that foreign
        /// app to be used for sync chekcs
        /// </summary>
        public string ForeignCheckSum
        {
            get { return mForeignCheckSum; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mForeignCheckSum != value)
                {
                    mForeignCheckSum = value;
                    BrokenRules.Assert("ForeignCheckSumLength",
                        "Error.Object.FieldLengthExceeded255,IntegrationMap.Label.ForeignCheckSum", "ForeignCheckSum", value.Length > 255);
                    MarkDirty();
                }
            }
        }


        private void ThrowSetError()
        {
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.IntegrationMap")));
        }

        public override string ToString()
        {
            return "IntegrationMap" + mID.ToString();
        }

        public override bool Equals(object obj)
        {
            // Two objects are equivalent if they are both non-null, and if they have the same ID and the exact same type. (e.g. not equal if they are derrived classes with the same ID
            if (obj == null || GetType() != obj.GetType()) return false;

            IntegrationMap compareTo = (IntegrationMap)obj;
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

            return ("IntegrationMap" + mID.ToString()).GetHashCode();
        }

        #endregion



        #region Constructors
        /// <summary>
        /// Child object, only created or fetched through its parent collection
        /// </summary>
        private IntegrationMap()
        {
            MarkAsChild();
            mID = System.Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
            RootObjectID = System.Guid.Empty;
            RootObjectType = RootObjectTypes.Nothing;
            ForeignID = "";
            mLastSync = new SmartDate(DBUtil.CurrentWorkingDateTime);
        }
        #endregion


        #region Factory Methods

        internal static IntegrationMap NewItem(Integration obj)//cannot be called from outside of BLL
        {
            return new IntegrationMap() { mIntegrationID = obj.ID };
        }





        internal static IntegrationMap GetItem(CSLA.Data.SafeDataReader dr)
        {
            IntegrationMap obj = new IntegrationMap();
            obj.Fetch(dr);
            return obj;
        }

        #endregion

        #region Data Access


        ///<Summary>
        ///Called after a fetch to load the object with the data from the data reader
        ///</Summary>
        private void Fetch(CSLA.Data.SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mIntegrationID = dr.GetGuid("aIntegrationID");
            RootObjectID = dr.GetGuid("aRootObjectID");
            RootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
            ForeignID = dr.GetString("aForeignID");
            Name = dr.GetString("aName");
            mLastSync = DBUtil.ToLocal(dr.GetSmartDate("aLastSync"));
            int iMapObjectSize = dr.GetInt32("aMapObjectSize");
            if (iMapObjectSize > 0)
            {

                BinaryFormatter formatter = new BinaryFormatter();
                formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

                Byte[] b = new Byte[iMapObjectSize];
                dr.GetBytes("aMapObject", 0, b, 0, iMapObjectSize);
                MemoryStream stm = new MemoryStream(b);
                mMapObject = formatter.Deserialize(stm);
            }
            else
            {
                mMapObject = null;
            }
            MarkOld();
        }//end Load from data reader




        /// <summary>
        /// Called by an IntegrationMaps Update method 
        /// it uses the Integration owning object and object transactio object to do the update from
        /// there
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="tr"></param>
        internal void Update(Integration obj, IDbTransaction tr)
        {
            if (!IsDirty) return;

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            if (!IsNew)
            {
                //it's modified date should be the same as what's in the database
                //otherwise some change has been made there that was not noted
                //on this machine so we cannot do this save
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aIntegrationMap");
            }

            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cmdDelete = DBUtil.GetCommandFromSQL("DELETE FROM aIntegrationMap WHERE aID = @ID;");
                    cmdDelete.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmdDelete, tr);
                }
                MarkNew();
                return;
            }



            DBCommandWrapper cmd = null;


            if (IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL(@"INSERT INTO aIntegrationMap (aRootObjectID, aRootObjectType, aIntegrationID, aForeignID,
                aName, aMapObjectSize, aMapObject, aLastSync,aID, aCreated, aModified, aCreator, aModifier) 
	            VALUES (@RootObjectID,@RootObjectType, @IntegrationID,@ForeignID, @Name, @MapObjectSize, @MapObject, @LastSync, @ID, @Created, @Modified,
                @CurrentUserID,@CurrentUserID)");

            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL(@"UPDATE aIntegrationMap SET aRootObjectID=@RootObjectID,aRootObjectType=@RootObjectType, 
	            aIntegrationID=@IntegrationID,aForeignID=@ForeignID, aName=@Name, aMapObjectSize=@MapObjectSize, aMapObject=@MapObject, aLastSync=@LastSync,
	            aModifier = @CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@IntegrationID", DbType.Guid, mIntegrationID);
            cmd.AddInParameter("@RootObjectID", DbType.Guid, mRootObjectID);
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)mRootObjectType);
            cmd.AddInParameter("@ForeignID", DbType.String, mForeignID);
            cmd.AddInParameter("@Name", DbType.String, mName);
            cmd.AddInParameter("@LastSync", DbType.DateTime, DBUtil.ToUTC(mLastSync).DBValue);
            if (mMapObject != null)
            {

                MemoryStream stm = new MemoryStream();

                BinaryFormatter formatter = new BinaryFormatter();
                formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

                formatter.Serialize(stm, mMapObject);

                cmd.AddInParameter("@MapObjectSize", DbType.Int32, (int)stm.Length);
                cmd.AddInParameter("@MapObject", DbType.Object, stm.GetBuffer());
            }
            else
            {
                cmd.AddInParameter("@MapObjectSize", DbType.Int32, 0);
                cmd.AddInParameter("@MapObject", DbType.Object, new Byte[1]);
            }
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));


            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            MarkOld();


            mModified.Date = dtNow;
        }
        #endregion
    }//end class
}
