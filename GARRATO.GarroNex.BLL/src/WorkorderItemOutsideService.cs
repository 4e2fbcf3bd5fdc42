/*
 * Holds the single outside-repair record attached to one workorder item: the vendors, RMA and
 * tracking numbers, repair and shipping costs and prices, notes, and the sent, ETA and returned
 * dates. It is a child object: the parent item obtains it through NewItem or GetItem, saves it by
 * calling Update inside its own transaction, or removes it by item with DeleteItem. Every setter
 * checks a read-only flag derived from the user's rights and marks the object dirty only on a real
 * change. Update uses that state to choose between doing nothing, deleting, inserting or updating.
 * Saving also maintains notification events, whose text GetNotificationMessage builds later.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Outside service of a workorder item: the unit sent out to a vendor for repair
	/// (one per workorder item, child of WorkorderItem)
	/// </summary>
    [Serializable()]
	public class WorkorderItemOutsideService : BusinessBase
	{
        #region Fields

        /// <summary>
        /// Set from the user's rights when the object is created or fetched, or later by
        /// SetReadOnly. While it is true, every property setter throws instead of assigning.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        /// <summary>
        /// Foreign key to the owning workorder item. Update overwrites it from the parent on every
        /// save.
        /// </summary>
        private Guid mWorkorderItemID;
        private Guid mVendorSentToID = Guid.Empty;
        private Guid mVendorSentViaID = Guid.Empty;
        private string mRMANumber = "";
        private string mTrackingNumber = "";
        private decimal mRepairCost = 0M;
        private decimal mRepairPrice = 0M;
        private decimal mShippingCost = 0M;
        private decimal mShippingPrice = 0M;
        private string mNotes = "";
        /// <summary>
        /// Dates are held in local time in memory. Fetch converts the stored values with ToLocal,
        /// and Update converts them back with ToUTC before writing.
        /// </summary>
        private SmartDate mDateSent;
        private SmartDate mDateETA;
        private SmartDate mDateReturned;

        #endregion

        #region Business Methods

        /// <summary>
        /// Audit values have getters only. The constructor or Fetch fills them, and Update stamps
        /// them in the database.
        /// </summary>
        public string Created { get { return mCreated.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Modifier { get { return mModifier; } }
        public Guid ID { get { return mID; } }
        public Guid WorkorderItemID { get { return mWorkorderItemID; } }

        /// <summary>
        /// Each setter follows the same order: reject when read-only, then assign and call
        /// MarkDirty only if the value differs. Writing back an equal value leaves IsDirty
        /// unchanged, so Update skips the row.
        /// </summary>
        public Guid VendorSentToID
        {
            get { return mVendorSentToID; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mVendorSentToID != value)
                {
                    mVendorSentToID = value;
                    MarkDirty();
                }
            }
        }

        public Guid VendorSentViaID
        {
            get { return mVendorSentViaID; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mVendorSentViaID != value)
                {
                    mVendorSentViaID = value;
                    MarkDirty();
                }
            }
        }

        public string RMANumber
        {
            get { return mRMANumber; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mRMANumber != value)
                {
                    mRMANumber = value;
                    MarkDirty();
                }
            }
        }

        public string TrackingNumber
        {
            get { return mTrackingNumber; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mTrackingNumber != value)
                {
                    mTrackingNumber = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Cost and price pairs are stored independently; nothing in this class derives one from
        /// the other.
        /// </summary>
        public decimal RepairCost
        {
            get { return mRepairCost; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mRepairCost != value)
                {
                    mRepairCost = value;
                    MarkDirty();
                }
            }
        }

        public decimal RepairPrice
        {
            get { return mRepairPrice; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mRepairPrice != value)
                {
                    mRepairPrice = value;
                    MarkDirty();
                }
            }
        }

        public decimal ShippingCost
        {
            get { return mShippingCost; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mShippingCost != value)
                {
                    mShippingCost = value;
                    MarkDirty();
                }
            }
        }

        public decimal ShippingPrice
        {
            get { return mShippingPrice; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mShippingPrice != value)
                {
                    mShippingPrice = value;
                    MarkDirty();
                }
            }
        }

        public string Notes
        {
            get { return mNotes; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mNotes != value)
                {
                    mNotes = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// The date properties are typed as object and go through the SmartDate DBValue.
        /// SmartDateEquals decides whether an incoming value counts as a change before the object
        /// is marked dirty.
        /// </summary>
        public object DateSent
        {
            get { return mDateSent.DBValue; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mDateSent, value))
                {
                    mDateSent.DBValue = value;
                    MarkDirty();
                }
            }
        }

        public object DateETA
        {
            get { return mDateETA.DBValue; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mDateETA, value))
                {
                    mDateETA.DBValue = value;
                    MarkDirty();
                }
            }
        }

        public object DateReturned
        {
            get { return mDateReturned.DBValue; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mDateReturned, value))
                {
                    mDateReturned.DBValue = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Lets the parent make the object read-only or writable, overriding the rights check done
        /// at creation.
        /// </summary>
        public void SetReadOnly(bool RO)
        {
            bReadOnly = RO;
        }

        private void ThrowSetError()
        {
            // Throws a SecurityException whose message is the localized not-authorized text filled
            // with the localized object name.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemOutsideService")));
        }

        public override string ToString()
        {
            // Joins the type name and the ID with no separator.
            return "WorkorderItemOutsideService" + mID.ToString();
        }

		public override bool Equals(object obj)
		{
			// Two instances are equal only when both are exactly this type and share the same ID.
			// Field values are ignored, so an edited copy still equals its original.
			if ((obj == null) || (this.GetType() != obj.GetType()))
				return false;
			return mID == ((WorkorderItemOutsideService)obj).mID;
		}

		public override int GetHashCode()
		{
			// Hashes the same ID-based string that equality depends on, so equal objects always
			// get equal hash codes.
			return ("WorkorderItemOutsideService" + mID.ToString()).GetHashCode();
		}

        #endregion

        #region Systems

		private WorkorderItemOutsideService()
		{
            // MarkAsChild makes the object save through its parent rather than on its own. A new
            // Guid and the current working time are assigned here, and Fetch overwrites both for
            // stored records.
            MarkAsChild();
            mID = Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mDateSent = new SmartDate();
            mDateETA = new SmartDate();
            mDateReturned = new SmartDate();
		}

        internal static WorkorderItemOutsideService NewItem(WorkorderItem obj)
        {
            WorkorderItemOutsideService o = new WorkorderItemOutsideService();
            o.mWorkorderItemID = obj.ID;
            // The new object is read-only unless the code runs as the generator or the user's
            // right for this object reaches ReadWrite.
            o.bReadOnly = !AyaBizUtils.IsGenerator && AyaBizUtils.Right("Object.WorkorderItemOutsideService") < (int)SecurityLevelTypes.ReadWrite;
            return o;
        }

        //Fetches the outside service of the item, or a new empty one if it has none stored
        internal static WorkorderItemOutsideService GetItem(WorkorderItem obj)
        {
            // The object is created before the query runs, so an item with no stored row gets a
            // fresh, unsaved record with a new ID.
            WorkorderItemOutsideService o = new WorkorderItemOutsideService();
            o.mWorkorderItemID = obj.ID;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AWORKORDERITEMOUTSIDESERVICE WHERE AWORKORDERITEMID=@ID", obj.ID);
                // Only the first matching row is read into the object.
                if (dr.Read())
                    o.Fetch(dr);
            }
            finally
            {
                if (dr != null) dr.Close();
            }
            // The object becomes read-only whenever the user's right for this object is below
            // ReadWrite.
            o.bReadOnly = AyaBizUtils.Right("Object.WorkorderItemOutsideService") < (int)SecurityLevelTypes.ReadWrite;
            return o;
        }

        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("AID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("AMODIFIED"));
            mCreator = dr.GetGuid("ACREATOR");
            mModifier = dr.GetGuid("AMODIFIER");
            mWorkorderItemID = dr.GetGuid("AWORKORDERITEMID");
            mVendorSentToID = dr.GetGuid("AVENDORSENTTOID");
            mVendorSentViaID = dr.GetGuid("AVENDORSENTVIAID");
            mRMANumber = dr.GetString("ARMANUMBER");
            mTrackingNumber = dr.GetString("ATRACKINGNUMBER");
            mRepairCost = dr.GetDecimal("AREPAIRCOST");
            mRepairPrice = dr.GetDecimal("AREPAIRPRICE");
            mShippingCost = dr.GetDecimal("ASHIPPINGCOST");
            mShippingPrice = dr.GetDecimal("ASHIPPINGPRICE");
            mNotes = dr.GetString("ANOTES");
            mDateSent = DBUtil.ToLocal(dr.GetSmartDate("ADATESENT"));
            mDateETA = DBUtil.ToLocal(dr.GetSmartDate("ADATEETA"));
            mDateReturned = DBUtil.ToLocal(dr.GetSmartDate("ADATERETURNED"));
            // MarkOld flags the object as already stored, so the next Update issues an UPDATE
            // rather than an INSERT.
            MarkOld();
        }

        internal static void DeleteItem(Guid WorkorderItemID, IDbTransaction tr)
        {
            // Deletes by owning item ID rather than by record ID. It runs in the caller's
            // transaction and makes no NotifyEvent calls.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM AWORKORDERITEMOUTSIDESERVICE WHERE AWORKORDERITEMID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, WorkorderItemID);
            DBUtil.DB.ExecuteNonQuery(cmd, tr);
        }

        //called inside the parent's transaction
        internal void Update(WorkorderItem obj, IDbTransaction tr)
        {
            // A clean object costs no database work.
            if (!IsDirty)
                return;
            if (!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aWorkorderItemOutsideService", tr);

            if (IsDeleted)
            {
                // A record deleted before it was ever saved has no row. Only stored records issue
                // the DELETE and clear their notification events.
                if (!IsNew)
                {
                    DBCommandWrapper cmdD = DBUtil.GetCommandFromSQL("DELETE FROM AWORKORDERITEMOUTSIDESERVICE WHERE AID=@ID;");
                    cmdD.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmdD, tr);
                    NotifyEvent.RemoveAllEventsForObject(mID);
                }
                // After deletion the object is marked new, so saving it again would insert a row
                // rather than update one.
                MarkNew();
                return;
            }

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            // Takes the parent's ID again so the saved row always points at the item performing
            // the save.
            mWorkorderItemID = obj.ID;
            // IsNew selects INSERT, which writes the creator and created date, or UPDATE, which
            // touches only the modifier and modified date. The same parameters are added in both
            // cases; the UPDATE text does not reference @WorkorderItemID or @Created.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(IsNew
                ? "INSERT INTO AWORKORDERITEMOUTSIDESERVICE (AID, AWORKORDERITEMID, AVENDORSENTTOID, AVENDORSENTVIAID, ARMANUMBER, ATRACKINGNUMBER, AREPAIRCOST, AREPAIRPRICE, ASHIPPINGCOST, ASHIPPINGPRICE, ANOTES, ADATESENT, ADATEETA, ADATERETURNED, ACREATED, AMODIFIED, ACREATOR, AMODIFIER) VALUES (@ID, @WorkorderItemID, @VendorSentToID, @VendorSentViaID, @RMANumber, @TrackingNumber, @RepairCost, @RepairPrice, @ShippingCost, @ShippingPrice, @Notes, @DateSent, @DateETA, @DateReturned, @Created, @Modified, @CurrentUserID, @CurrentUserID)"
                : "UPDATE AWORKORDERITEMOUTSIDESERVICE SET AVENDORSENTTOID=@VendorSentToID, AVENDORSENTVIAID=@VendorSentViaID, ARMANUMBER=@RMANumber, ATRACKINGNUMBER=@TrackingNumber, AREPAIRCOST=@RepairCost, AREPAIRPRICE=@RepairPrice, ASHIPPINGCOST=@ShippingCost, ASHIPPINGPRICE=@ShippingPrice, ANOTES=@Notes, ADATESENT=@DateSent, ADATEETA=@DateETA, ADATERETURNED=@DateReturned, AMODIFIER=@CurrentUserID, AMODIFIED=@Modified WHERE AID=@ID");
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@WorkorderItemID", DbType.Guid, mWorkorderItemID);
                cmd.AddInParameter("@VendorSentToID", DbType.Guid, mVendorSentToID);
                cmd.AddInParameter("@VendorSentViaID", DbType.Guid, mVendorSentViaID);
                cmd.AddInParameter("@RMANumber", DbType.String, mRMANumber);
                cmd.AddInParameter("@TrackingNumber", DbType.String, mTrackingNumber);
                cmd.AddInParameter("@RepairCost", DbType.Decimal, mRepairCost);
                cmd.AddInParameter("@RepairPrice", DbType.Decimal, mRepairPrice);
                cmd.AddInParameter("@ShippingCost", DbType.Decimal, mShippingCost);
                cmd.AddInParameter("@ShippingPrice", DbType.Decimal, mShippingPrice);
                cmd.AddLargeStringInParameter("@Notes", mNotes);
                // Each date is converted to UTC before its DBValue is bound.
                cmd.AddInParameter("@DateSent", DbType.DateTime, DBUtil.ToUTC(mDateSent).DBValue);
                cmd.AddInParameter("@DateETA", DbType.DateTime, DBUtil.ToUTC(mDateETA).DBValue);
                cmd.AddInParameter("@DateReturned", DbType.DateTime, DBUtil.ToUTC(mDateReturned).DBValue);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // The modified stamp uses dtNow, taken once before the command is built. The same
            // value is copied into mModified after the write.
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            //Notification events: back from service once returned, otherwise overdue when the ETA passes
            if (mVendorSentToID != Guid.Empty)
            {
                // Example: with a vendor set and a returned date, the pending overdue event is
                // removed and a back-from-service event is added or updated. With no returned date
                // but an ETA, a pending overdue event is added or updated for the ETA. With no
                // vendor, or with neither date, no event calls are made.
                if (!mDateReturned.IsEmpty)
                {
                    NotifyEvent.RemoveSpecificEventForObject(mID, (int)WorkorderItemOutsideServiceEvent.UnitNotBackFromServiceByETA);
                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.WorkorderItemOutsideService, mID, (int)WorkorderItemOutsideServiceEvent.UnitBackFromService);
                }
                else if (!mDateETA.IsEmpty)
                    NotifyEvent.AddOrUpdatePendingEvent(RootObjectTypes.WorkorderItemOutsideService, mID, (int)WorkorderItemOutsideServiceEvent.UnitNotBackFromServiceByETA, Guid.Empty, mDateETA, Guid.Empty);
            }

            // MarkOld comes first, then mModified takes the stamp just written, so the next
            // concurrency check compares against the saved time.
            MarkOld();
            mModified.Date = dtNow;
        }

        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            string woNumber = "";
            string clientName = "";
            string vendorName = "";
            SafeDataReader dr = null;
            try
            {
                // The number shown is always the service number, reached through the item's
                // workorder. The LEFT OUTER JOINs keep the row when the service, workorder, client
                // or vendor is missing.
                dr = DBUtil.GetReaderFromSQLString("SELECT AWORKORDERSERVICE.ASERVICENUMBER, ACLIENT.ANAME AS ACLIENTNAME, AVENDOR.ANAME AS AVENDORNAME FROM AWORKORDERITEMOUTSIDESERVICE INNER JOIN AWORKORDERITEM ON AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID = AWORKORDERITEM.AID LEFT OUTER JOIN AWORKORDERSERVICE ON AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID LEFT OUTER JOIN AWORKORDER ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID LEFT OUTER JOIN ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID LEFT OUTER JOIN AVENDOR ON AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID = AVENDOR.AID WHERE AWORKORDERITEMOUTSIDESERVICE.AID=@ID", d.RootObjectID);
                // If no row is found, the three strings stay empty and the message is still built.
                if (dr.Read())
                {
                    woNumber = dr.GetInt32("ASERVICENUMBER").ToString();
                    clientName = dr.GetString("ACLIENTNAME");
                    vendorName = dr.GetString("AVENDORNAME");
                }
            }
            finally
            {
                if (dr != null) dr.Close();
            }

            // Any event type other than back-from-service gets the overdue heading.
            string strHeader = LocalizedTextTable.GetLocalizedTextDirect((int)d.EventType == (int)WorkorderItemOutsideServiceEvent.UnitBackFromService
                ? "WorkorderItemOutsideService.Label.Event.UnitBackFromService"
                : "WorkorderItemOutsideService.Label.Event.UnitNotBackFromServiceByETA", d.Language);
            string strBody = LocalizedTextTable.GetLocalizedTextDirect("O.Vendor", d.Language) + ": " + vendorName;
            string strSubject = strHeader;
            string strNotice = strHeader;
            // The brief format puts everything on one line and returns it as the second
            // NotifyMessage argument, with an empty first argument. Example: with MaxCharacters 20
            // and a 35-character line, only the first 20 characters are kept. Zero or a negative
            // value means no limit.
            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                strSubject += " " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + woNumber + " " + clientName + " " + strBody;
                if (d.MaxCharacters > 0 && strSubject.Length > d.MaxCharacters)
                    return new NotifyMessage("", strSubject.Substring(0, d.MaxCharacters));
                return new NotifyMessage("", strSubject);
            }
            // The full format builds a short notice with the heading and number. It also builds a
            // multi-line text that adds the client and vendor on lines separated by CRLF.
            strNotice += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + woNumber;
            strSubject += ": " + LocalizedTextTable.GetLocalizedTextDirect("WorkorderService.Label.ServiceNumber", d.Language) + " " + woNumber + "\r\n" + LocalizedTextTable.GetLocalizedTextDirect("O.Client", d.Language) + ": " + clientName + "\r\n" + strBody;
            return new NotifyMessage(strNotice, strSubject);
        }

        #endregion
	}
}
