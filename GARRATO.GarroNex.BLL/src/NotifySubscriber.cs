/*
 * Represents one user's notification subscriber row in aNotifySubscriber, keyed by user ID,
 * together with a child NotifySubscriptions collection. GetItem checks the Object.Notification
 * right and fetches the row and its subscription rows. When no row exists, it returns a new active
 * subscriber tied to that user ID, so the first save inserts it. Saving writes the subscriber
 * insert or update and the child collection in one transaction, and deleting removes both tables'
 * rows for the user. After a fetch, Active is read-only for callers whose right is below 3, and
 * IsDirty and IsValid both take the children into account.
 */
using System;

using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    #region NotifySubscriber

    [Serializable]
    public class NotifySubscriber : BusinessBase
    {
        #region Private Fields
        /// <summary>
        /// Set after a fetch when the caller's Object.Notification right is below 3; while it is
        /// true, setting Active throws a SecurityException instead of changing state.
        /// </summary>
        private bool bReadOnly;

        private Guid mID;
        private Guid mUserID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private bool mActive;
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Child subscription collection; it is saved inside the subscriber's transaction and
        /// counted in IsDirty and IsValid.
        /// </summary>
        private NotifySubscriptions mSubscriptions;
        #endregion
        #region Constructors
        /// <summary>
        /// Serves both a brand-new subscriber built by GetItem and the instance DataPortal fills
        /// through DataPortal_Fetch, which overwrites the loaded fields; mUserID is left empty
        /// here.
        /// </summary>
        private NotifySubscriber()
        {
            bReadOnly = false;
            //Must have parameterless constructor for serialization and factory method/generic T 

            mID = System.Guid.NewGuid();
            //By default new subscribers are active, users must manually disable
            this.Active = true; //INTENTIONAL this.!

            // An empty child collection keeps Subscriptions, IsValid and IsDirty usable on a
            // subscriber that has no stored row.
            mSubscriptions = NotifySubscriptions.NewItems();

            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;


        }
        #endregion
        #region Public Properties
        public System.Guid ID { get { return mID; } }

        public Guid UserID { get { return mUserID; } }

        public string Created { get { return mCreated.ToString(); } }

        public string Modified { get { return mModified.ToString(); } }

        public Guid Creator { get { return mCreator; } }

        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Only a real change marks the object dirty, so assigning the current value leaves IsDirty
        /// untouched.
        /// </summary>
        public bool Active { get { return mActive; } set { if (bReadOnly) { ThrowSetError(); return; } if (mActive != value) { mActive = value; MarkDirty(); } } }


        public NotifySubscriptions Subscriptions { get { return mSubscriptions; } }

        private void ThrowSetError()
        {
            // The message is the localized "not authorized to change" format filled with the
            // localized name of the notification object.
            throw new System.Security.SecurityException(
                                   string.Format(GARRATO.GarroNex.BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
        }
        #endregion
        #region Utilities
        public override string ToString()
        {
            return "NotifySubscriber" + mID.ToString();
        }
        #endregion
        #region Comparison
        /// <summary>
        /// Compares mID, which only the constructor assigns as a new GUID and the fetch never
        /// loads, so two separately fetched instances for one user compare unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            //Override as reqd for .NET sorted collections etc..
            if (obj == null || GetType() != obj.GetType())
                return false;

            NotifySubscriber cObject = (NotifySubscriber)obj;

            return mID == cObject.mID;
        }

        public override int GetHashCode()
        {
            // The hash is built from the same text ToString returns, so instances that are equal
            // by mID hash alike.
            return (
                "NotifySubscriber" + mID.ToString()
                ).GetHashCode();
        }

        #endregion

        #region Factory Methods

        /// <summary>
        /// A right above 1 is needed to read. The fetch signals a missing row by leaving UserID
        /// empty; in that case a new subscriber for _UserID is returned, which is new, so the next
        /// save inserts it, and its bReadOnly stays false.
        /// </summary>
        public static NotifySubscriber GetItem(Guid _UserID)
        {
            if (AyaBizUtils.Right("Object.Notification") > 1)
            {
                NotifySubscriber retval = (NotifySubscriber)DataPortal.Fetch(new Criteria(_UserID));
                if (retval.UserID != Guid.Empty)
                    return retval;

                retval = new NotifySubscriber();
                retval.mUserID = _UserID;
                return retval;
            }
            else
            {
                throw new System.Security.SecurityException(
                    string.Format(GARRATO.GarroNex.BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }
        }

        /// <summary>
        /// A right above 3 is needed to delete; the delete runs by user ID straight through
        /// DataPortal_Delete without loading the object.
        /// </summary>
        public static void DeleteItem(Guid _UserID)
        {
            //can delete?
            if (AyaBizUtils.Right("Object.Notification") > 3)
            {
                DataPortal.Delete(new Criteria(_UserID));
            }
            else
            {
                throw new System.Security.SecurityException(
                   string.Format(GARRATO.GarroNex.BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
            }

        }
        #endregion
        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Guid UserID;

            public Criteria(Guid _UserID)
            {
                UserID = _UserID;
            }

        }


        #endregion
        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            // Cleared first so the assignments below are not blocked; the caller's right decides
            // its final value at the end.
            bReadOnly = false;
            //Fetches the item for the passed UserID
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                // The single parameter is bound to @ID from the criteria's user ID.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifySubscriber WHERE aUserID=@ID;", crit.UserID);
                if (dr.Read())
                {
                    this.mUserID = crit.UserID;
                    this.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    this.mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                    this.mCreator = dr.GetGuid("aCreator");
                    this.mModifier = dr.GetGuid("aModifier");
                    this.mActive = dr.GetBoolean("AACTIVE");
                    // The subscriber reader is closed before the second query opens a new one; dr
                    // is reused, so the finally block closes whichever reader is still open.
                    if (dr != null) { dr.Close(); }
                    dr = null;
                    //Next get the subscriptions for this user
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aNotifySubscription WHERE aUserID=@ID;", crit.UserID);
                    // The child collection is built from the subscription rows for this user and
                    // replaces the empty one made by the constructor.
                    this.mSubscriptions = NotifySubscriptions.GetItems(dr);
                    if (dr != null) { dr.Close(); }
                    dr = null;
                }
                else
                {
                    //id not found, some kind of error, means this user has no subscriber record
                    //So we mark it empty so the caller can create one with this user ID
                    mUserID = Guid.Empty;
                }
            }
            finally
            {
                if (dr != null) { dr.Close(); }
                dr = null;
            }


            // MarkOld also runs when no row was found; GetItem discards that instance and returns
            // a new one.
            MarkOld();
            // With a right of 2 a caller can read the subscriber but gets a SecurityException on
            // setting Active; a right of 3 or more may change it.
            bReadOnly = (AyaBizUtils.Right("Object.Notification") < 3);
        }

        protected override void DataPortal_Update()
        {
            // A deleted object removes its stored rows only if it was saved before; either way it
            // is then marked new, so saving it again would insert.
            if (base.IsDeleted)
            {
                if (!base.IsNew)
                {
                    DBCommandWrapper cmdWrapper = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscriber WHERE aUserID = @UserID;");
                    cmdWrapper.AddInParameter("@UserID", DbType.Guid, mUserID);
                    DBCommandWrapper cmdWrapper2 = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscription WHERE aUserID = @UserID;");
                    cmdWrapper2.AddInParameter("@UserID", DbType.Guid, mUserID);

                    // Both deletes share one transaction, so the subscriber row and its
                    // subscription rows go together or not at all.
                    using (IDbConnection conn = DBUtil.DB.GetConnection())
                    {
                        conn.Open();
                        IDbTransaction tr = conn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cmdWrapper, tr);
                            DBUtil.DB.ExecuteNonQuery(cmdWrapper2, tr);
                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;
                        }
                        finally
                        {
                            conn.Close();
                        }
                    }
                }

                MarkNew();
                return;
            }
            else
            {
                //If it's not a delete then it's either a new or edited item, either way we're saving the current state so let's get the date now
                DateTime CurrentDate = DBUtil.CurrentWorkingDateTime;
                //Initialize empty dbcommand object
                DBCommandWrapper cmd = null;
                // IsNew picks INSERT or UPDATE; an insert records the current user as both creator
                // and modifier, while an update changes only Active, modifier and modified date.
                if (base.IsNew)
                {
                    //============================= NEW ITEM SO INSERT STATEMENT
                    //Get new database insert SQL command object for this item
                    cmd = DBUtil.GetCommandFromSQL("INSERT INTO aNotifySubscriber (aUserID,   AACTIVE,  aCreated,aModified,aCreator,aModifier) " +
                        "VALUES (@UserID,@Active,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {
                    //Edited item so update statement
                    cmd = DBUtil.GetCommandFromSQL("UPDATE aNotifySubscriber SET AACTIVE=@Active, aModifier=@CurrentUserID, aModified=@Modified " +
                                    "WHERE aUserID=@UserID");
                }
                //Where necessary bind parameters in SQL statement to properties in the object
                cmd.AddInParameter("@UserID", DbType.Guid, this.mUserID);
                cmd.AddInParameter("@Active", DbType.Boolean, this.mActive);
                //Common fields:
                cmd.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
                //Created is never changed
                cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(this.mCreated).DBValue);
                //Modified must always be saved as current timezones "position"
                cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(CurrentDate));

                // The subscriber command and the child update share one connection and one
                // transaction.
                using (IDbConnection conn = DBUtil.DB.GetConnection())
                {
                    conn.Open();
                    IDbTransaction tr = conn.BeginTransaction();
                    try
                    {
                        DBUtil.DB.ExecuteNonQuery(cmd, tr);

                        // The child subscriptions are written in the same transaction, so a
                        // failure there also rolls back the subscriber insert or update.
                        mSubscriptions.Update(this, tr);

                        // Marking the object old makes the next save of this instance issue an
                        // UPDATE rather than an INSERT.
                        base.MarkOld();
                        tr.Commit();
                    }
                    catch
                    {
                        tr.Rollback();
                        throw;
                    }
                    finally
                    {
                        conn.Close();
                    }
                }

                //Post save updates:

                //Set the modified date back in the object from our saved value, for GUI usage
                mModified.Date = CurrentDate;
            } //end of save block
        }


        /// <summary>
        /// Delete item with this user ID (given to Datportal_Delete as criteria object)
        /// </summary>
        /// <param name="Criteria"></param>
        protected override void DataPortal_Delete(object Criteria)
        {
            //Delete the item with the criteria ID in database
            Criteria crit = (Criteria)Criteria;

            DBCommandWrapper cmdWrapper = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscriber WHERE aUserID = @UserID;");
            cmdWrapper.AddInParameter("@UserID", DbType.Guid, crit.UserID);
            DBCommandWrapper cmdWrapper2 = DBUtil.GetCommandFromSQL("DELETE FROM aNotifySubscription WHERE aUserID = @UserID;");
            cmdWrapper2.AddInParameter("@UserID", DbType.Guid, crit.UserID);

            using (IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                IDbTransaction tr = conn.BeginTransaction();
                // The subscriber delete and the subscription delete share one transaction, so a
                // failure in either rolls back both.
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmdWrapper, tr);
                    // Subscription rows are removed through the child collection's own delete
                    // routine, using the same transaction.
                    NotifySubscriptions.DeleteItems(crit.UserID, tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    conn.Close();
                }
            }

        }

        public override bool IsValid
        {
            get
            {
                // Valid only when both the subscriber and its whole subscription collection are
                // valid.
                return base.IsValid && mSubscriptions.IsValid;
            }
        }

        public override bool IsDirty
        {
            // called to see whether whole tree is dirty & needs saving
            get
            {
                // A change to any subscription makes the subscriber dirty, so editing
                // subscriptions alone still triggers a save of the whole tree.
                return base.IsDirty || mSubscriptions.IsDirty;
            }
        }

        #endregion
    }
    #endregion
}
