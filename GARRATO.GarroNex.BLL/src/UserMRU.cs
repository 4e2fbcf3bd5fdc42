/*
 * One most-recently-used entry for a user: the root object (type and ID) that was opened, when it
 * was opened, and a display name looked up through NameFetcher. It is a child business object,
 * created by NewItem for the current user or loaded from a data reader by GetItem. Update saves it
 * inside a transaction the caller supplies, inserting, updating or deleting the aUserMRU row
 * according to the IsNew, IsDeleted and IsDirty flags and then resetting those flags.
 */
using System;
using CSLA;
using System.Data;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// UserMRU business object (part of the MRU customer list), belongs to the USER, lists the last objects he opened
    /// </summary>
    [Serializable()]
    public class UserMRU : BusinessBase
    {
        #region Fields

        /// <summary>
        /// The row's own ID, and the only field that Equals and GetHashCode use.
        /// </summary>
        Guid mID;
        Guid mUserID;
        RootObjectTypes mObjectType;
        Guid mObjectID;
        /// <summary>
        /// Never saved. It is rebuilt from NameFetcher each time the item is created or fetched.
        /// </summary>
        string mDescription = "";
        DateTime mCreated;

        #endregion

        #region Properties

        public string Description { get { return this.mDescription; } }
        public Guid ID { get { return this.mID; } }
        public Guid UserID { get { return this.mUserID; } }
        public Guid ObjectID { get { return this.mObjectID; } }
        public RootObjectTypes ObjectType { get { return this.mObjectType; } }
        public DateTime Created
        {
            get { return this.mCreated; }
            // Marks the item dirty only on a real change, so Update skips items whose Created
            // value was set to the same value.
            set { if (this.mCreated != value) { this.mCreated = value; MarkDirty(); } }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Every instance starts as a child owned by the current user with a fresh ID. Fetch then
        /// overwrites both from the row.
        /// </summary>
        private UserMRU()
        {
            //prevent direct creation
            MarkAsChild();

            this.mUserID = CurrentUserID;
            this.mID = Guid.NewGuid();
        }
        #endregion

        #region Overrides
        public override string ToString()
        {
            return ("UserMRU" + this.mID.ToString());
        }


        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
                return false;

            UserMRU UserMRU = (UserMRU)obj;
            // Items are equal when their IDs match, whatever object they point to.
            return this.mID == UserMRU.mID;
        }
        public override int GetHashCode()
        {
            // Hashes the same string that ToString builds, so equal items hash alike.
            return ("UserMRU" + this.mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods

        internal static UserMRU NewItem(RootObjectTypes ObjectType, Guid ObjectID)
        {
            UserMRU tmp = new UserMRU();
            tmp.mObjectType = ObjectType;
            tmp.mObjectID = ObjectID;
            // The time comes from DBUtil.CurrentWorkingDateTime, not from the local clock.
            tmp.mCreated = DBUtil.CurrentWorkingDateTime;
            tmp.mDescription = NameFetcher.GetItem(new TypeAndID(ObjectType, ObjectID)).RecordName;
            return tmp;
        }
        internal static UserMRU GetItem(SafeDataReader dr)
        {
            UserMRU result = new UserMRU();
            result.Fetch(dr);
            return result;
        }
        private void Fetch(SafeDataReader dr)
        {
            this.mID = dr.GetGuid("aID");
            this.mObjectID = dr.GetGuid("aObjectID");
            this.mObjectType = ((RootObjectTypes)dr.GetInt16("aObjectType"));
            this.mCreated = dr.GetDateTime("aCreated");
            this.mUserID = dr.GetGuid("aUserID");
            this.mDescription = NameFetcher.GetItem(new TypeAndID(this.mObjectType, this.mObjectID)).RecordName;
            // Marked old so the next Update issues UPDATE instead of INSERT.
            this.MarkOld();
        }


        /// <summary>
        /// Update a UserMRU to the database.
        /// Must use tr transaction.
        /// </summary>
        internal void Update(IDbTransaction tr)
        {
            // Clean items cost no database call.
            if (!this.IsDirty)
                return;

            if (this.IsDeleted)
            {
                // An item that was never saved has no row, so only saved items need the DELETE.
                // Both kinds are then marked new.
                if (!this.IsNew)
                {
                    DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aUserMRU WHERE aID=@ID");
                    deleteCommand.AddInParameter("@ID", DbType.Guid, this.mID);
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, tr);
                }
                MarkNew();
                return;
            }

            DBCommandWrapper cmd = null;
            if (this.IsNew)
            {
                // The insert and update commands share the same parameters, which are added once
                // below.
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aUserMRU (aID, aObjectID, aObjectType, aCreated, aUserID) VALUES (@ID, @ObjectID, @ObjectType, @Created, @UserID)");
            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL("UPDATE aUserMRU SET aObjectID=@ObjectID, aUserID=@UserID, aObjectType=@ObjectType, aCreated=@Created WHERE aID=@ID");
            }
            cmd.AddInParameter("@ID", DbType.Guid, this.mID);
            cmd.AddInParameter("@UserID", DbType.Guid, this.mUserID);
            cmd.AddInParameter("@ObjectID", DbType.Guid, this.mObjectID);
            cmd.AddInParameter("@ObjectType", DbType.Int16, (int)this.mObjectType);
            cmd.AddInParameter("@Created", DbType.DateTime, this.mCreated);

            // A row with an empty user ID is not written, yet the item is still marked old and is
            // no longer dirty.
            if (this.mUserID != Guid.Empty)
                DBUtil.DB.ExecuteNonQuery(cmd, tr);

            this.MarkOld();
        }
        #endregion
    }
}
