using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Class representing a PartSerial Item
    /// </summary>
    [Serializable()]
    public class PartSerial : BusinessBase
    {

        #region Business Properties

        /// <summary>
        /// Fields of this class.
        /// </summary>
        private bool bReadOnly = false;
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private Guid mPartID;
        private Guid mPartWarehouseID;
        private Guid mWorkorderItemPartID = Guid.Empty;
        private Guid mAdjustmentID = Guid.Empty;
        private Guid mPurchaseOrderReceiptItemID = Guid.Empty;
        private String mSerialNumber;
        private SmartDate mDateReceived;
        private SmartDate mDateConsumed;
        private bool mAvailable = true;

        /// <summary>Constructor</summary>
        private PartSerial()
        {
            MarkAsChild();
            bReadOnly = false;

            //SET DEFAULT VALUES
            mID = Guid.NewGuid();
            mDateReceived = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mDateConsumed = new SmartDate();            
            SerialNumber = "";
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }




        /// <summary>
        /// Unique primary key for PartSerial.
        /// </summary>
        public Guid ID { get { return mID; } }

        /// <summary>
        /// The local date/time this item was created.
        /// </summary>
        public String Created { get { return mCreated.ToString(); } }

        /// <summary>
        /// The local date/time this item was last modified.
        /// </summary>
        public String Modified { get { return mModified.ToString(); } }

        /// <summary>
        /// The user who created this item. (UserID)
        /// </summary>
        public Guid Creator { get { return mCreator; } }

        /// <summary>
        /// The user who last modified this item. (UserID)
        /// </summary>
        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Get or set the PartID.
        /// </summary>
        /// <value>The PartID.</value>
        public Guid PartID
        {
            get { return mPartID; }

            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartID != value)
                {
                    mPartID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the PartWarehouseID.
        /// </summary>
        /// <value>The PartWarehouseID.</value>
        public Guid PartWarehouseID
        {
            get { return mPartWarehouseID; }

            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartWarehouseID != value)
                {
                    mPartWarehouseID = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Get or set the SerialNumber.
        /// </summary>
        /// <value>The SerialNumber.</value>
        public String SerialNumber
        {
            get { return mSerialNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mSerialNumber != value)
                {
                    mSerialNumber = value;
                    BrokenRules.Assert("SerialNumberRequired", "Error.Object.RequiredFieldEmpty,Common.Label.SerialNumber", "SerialNumber", (value.Length == 0));
                    BrokenRules.Assert("SerialNumberLength", "Error.Object.FieldLengthExceeded255,Common.Label.SerialNumber", "SerialNumber", value.Length > 255);

                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Set flag for a duplicate serial number to signal broken rule error
        /// </summary>
        internal bool DuplicateSerialNumber
        {
            set { BrokenRules.Assert("SerialNumberDuplicate", "PartSerial.Label.Error.SerialNumberNotUnique", "SerialNumber", value); }
        }

        /// <summary>
        /// Get or set the DateReceived.
        /// </summary>
        /// <value>The DateReceived.</value>
        public object DateReceived
        {
            get { return mDateReceived.DBValue; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (!AyaBizUtils.SmartDateEquals(mDateReceived, value))
                {
                    mDateReceived.DBValue = value;
                    MarkDirty();
                }
            }
        }

        //for internal use
        internal SmartDate sdDateReceived
        {
            get { return mDateReceived; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mDateReceived != value)
                {
                    mDateReceived = value;
                    MarkDirty();
                }
            }

        }
        /// <summary>
        /// Get or set the DateConsumed.
        /// </summary>
        /// <value>The DateConsumed.</value>
        public object DateConsumed
        {
            get { return mDateConsumed.DBValue; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (!AyaBizUtils.SmartDateEquals(mDateConsumed, value))
                {
                    mDateConsumed.DBValue = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the WorkorderItemPartID.
        /// </summary>
        /// <value>The WorkorderItemPartID.</value>
        public Guid WorkorderItemPartID
        {
            get { return mWorkorderItemPartID; }

            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWorkorderItemPartID != value)
                {
                    mWorkorderItemPartID = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Get or set the AdjustmentID.
        /// </summary>
        /// <value>The AdjustmentID.</value>
        public Guid AdjustmentID
        {
            get { return mAdjustmentID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAdjustmentID != value)
                {
                    mAdjustmentID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the PurchaseOrderReceiptItemID.
        /// </summary>
        /// <value>The PurchaseOrderReceiptItemID.</value>
        public Guid PurchaseOrderReceiptItemID
        {
            get { return mPurchaseOrderReceiptItemID; }

            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPurchaseOrderReceiptItemID != value)
                {
                    mPurchaseOrderReceiptItemID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Whether this serial number is available for consumption or not
        /// </summary>
        public bool Available
        {
            get { return mAvailable; }

            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAvailable != value)
                {
                    mAvailable = value;
                    MarkDirty();
                }
            }
        }

        #endregion

        #region Methods

        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PartSerial")));
        }
        /// <summary>
        /// Override to get a string representation.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return "PartSerial" + mID.ToString();
        }

        /// <summary>
        /// Compare two PartSerial objects.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }

            PartSerial s = (PartSerial)obj;
            return (this.mID == s.mID);
        }
        /// <summary>
        /// Hashcode for this PartSerial.
        /// </summary>
        public override int GetHashCode()
        {
            return ("PartSerial" + this.mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods

        internal static PartSerial NewItem(RootObjectTypes ObjectType)
        {
            //SECURITY check
            if (AyaBizUtils.Right(ObjectType) > (int)SecurityLevelTypes.ReadOnly)
            {
                return new PartSerial();
            }
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PartSerial")));
        }

        internal static PartSerial GetItem(CSLA.Data.SafeDataReader dr, RootObjectTypes ObjectType)
        {
            if (AyaBizUtils.Right(ObjectType) > (int)SecurityLevelTypes.NoAccess)
            {
                PartSerial acct = new PartSerial();
                acct.Fetch(dr, ObjectType);
                return acct;
            }
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PartSerial")));
        }

        public static string GetSerialNumberFromPartSerialID(System.Guid PartSerialID)
        {
            return PartSerialFetcher.GetSN(PartSerialID);
        }

        #region Private Methods

        private void Fetch(CSLA.Data.SafeDataReader dr, RootObjectTypes ObjectType)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mPartID = dr.GetGuid("aPartID");
            mPartWarehouseID = dr.GetGuid("aPartWarehouseID");
            mWorkorderItemPartID = dr.GetGuid("aWorkorderItemPartID");
            mAdjustmentID = dr.GetGuid("AADJUSTMENTID");
            mPurchaseOrderReceiptItemID = dr.GetGuid("aPurchaseOrderReceiptItemID");
            mDateReceived = DBUtil.ToLocal(dr.GetSmartDate("aDateReceived"));
            mDateConsumed = DBUtil.ToLocal(dr.GetSmartDate("aDateConsumed"));
            SerialNumber = dr.GetString("aSerialNumber");
            mAvailable = dr.GetBoolean("AAVAILABLE");
            bReadOnly = AyaBizUtils.Right(ObjectType) < (int)SecurityLevelTypes.ReadWrite;
            MarkOld();
        }


        /// <summary>
        /// Update or insert a record into the database.
        /// </summary>
        /// <param name="tr">The SQL transaction.</param>
        internal void Update(IDbTransaction tr)
        {
            if (!IsDirty)
                return;
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPartSerial");


            //if it's deleted - take care of that first
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    //*Update data portal
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL(@"DELETE FROM aPartSerial WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                //it's an object that has had Create() called on it - but then Delete() immediately without it ever being persisted (saved)
                //in ANY way shape or form, so nothing needs to be done to the DB table at all in this case - the only thing to do is to set
                //it to new so that Save() won't try to re-save it to the database ever
                MarkNew();
                return;
            }
            //o.k. if we're here it's either a new or old record that needs to be inserted or updated normally
            //so set the timestamp right away to avoid any round-trip collision issues
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper cmd = null;
            if (IsNew)
            {
                //*Update data portal
                cmd = DBUtil.GetCommandFromSQL(@"INSERT INTO aPartSerial (aID, aPartID, aPartWarehouseID, aSerialNumber, aDateReceived, aDateConsumed, aWorkorderItemPartID, AADJUSTMENTID, AAVAILABLE, aPurchaseOrderReceiptItemID, aCreated, aModified, aCreator,aModifier) VALUES (@ID, @PartID,@PartWarehouseID,@SerialNumber,@DateReceived, @DateConsumed,@WorkorderItemPartID,@AdjustmentID,@Available, @PurchaseOrderReceiptItemID,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                //*Update data portal
                cmd = DBUtil.GetCommandFromSQL(@"UPDATE aPartSerial SET aID=@ID, aPartID=@PartID, aPartWarehouseID=@PartWarehouseID, aSerialNumber=@SerialNumber, aDateReceived=@DateReceived, aDateConsumed=@DateConsumed, aWorkorderItemPartID=@WorkorderItemPartID, AADJUSTMENTID=@AdjustmentID, aPurchaseOrderReceiptItemID=@PurchaseOrderReceiptItemID, AAVAILABLE=@Available, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmd.AddInParameter("@PartID", DbType.Guid, mPartID);
            cmd.AddInParameter("@PartWarehouseID", DbType.Guid, mPartWarehouseID);
            cmd.AddInParameter("@WorkorderItemPartID", DbType.Guid, mWorkorderItemPartID);
            cmd.AddInParameter("@AdjustmentID", DbType.Guid, mAdjustmentID);
            cmd.AddInParameter("@PurchaseOrderReceiptItemID", DbType.Guid, mPurchaseOrderReceiptItemID);
            cmd.AddInParameter("@DateReceived", DbType.DateTime, DBUtil.ToUTC(mDateReceived).DBValue);
            cmd.AddInParameter("@DateConsumed", DbType.DateTime, DBUtil.ToUTC(mDateConsumed).DBValue);
            cmd.AddInParameter("@SerialNumber", DbType.String, mSerialNumber);
            cmd.AddInParameter("@Available", DbType.Boolean, mAvailable);
            
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));

            DBUtil.DB.ExecuteNonQuery(cmd, tr);
            MarkOld();
            //move the time in the caller's object to match the database within .000015 of a second
            mModified.Date = dtNow;

        }
        #endregion

        #endregion

    }
}
