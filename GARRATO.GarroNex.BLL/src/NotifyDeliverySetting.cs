/*
 * Holds one user's means of receiving notifications as a child business object: method, address,
 * message format, character limit, and a set of event windows. A setting comes from NewItem or
 * from GetItem, which reads a data reader row through Fetch. It is saved when a parent calls
 * Update with a transaction. The event window set is stored as BinaryFormatter bytes with a
 * separate size column. Setters throw a SecurityException when the object is read-only, which
 * Fetch decides from the current user's rights. Validity and dirtiness also take the event window
 * set into account.
 */
using System;
using System.IO;
using System.Data;
using System.Security;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class NotifyDeliverySetting : BusinessBase
	{
        #region Constructor and instantiation
		/// <summary>
		/// False for new objects; only Fetch can set it to true.
		/// </summary>
		private bool bReadOnly;
        /// <summary>
        /// MarkAsChild means the setting is saved through its parent's transaction. Name is
        /// assigned through the property, so the name-required rule is broken at once: mName starts
        /// null, "" differs from it, and the length is 0. It stays broken until a name is given.
        /// </summary>
        private NotifyDeliverySetting()
		{ 
			MarkAsChild();
			bReadOnly = false;
			//Ensure valid state before setting values
            mID = Guid.NewGuid();
            Name = "";
            mDeliveryMethod = NotifyDeliveryMethods.Memo;
            mMessageFormat = NotifyDeliveryMessageFormats.Full;
            mUserID = User.CurrentThreadUserID;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            // Every factory path assigns a window set before returning, since IsValid and IsDirty
            // read it unguarded.
            mEventWindowSet = null;

		}
		#endregion

		#region Business Properties and Methods
        private Guid mID;
        public Guid ID
        {
            get { return mID; }
        }
        private SmartDate mCreated;
        /// <summary>
        /// Dates are exposed as SmartDate strings, so an empty date comes out as SmartDate's empty
        /// text.
        /// </summary>
        public string Created
        {
            get { return mCreated.ToString(); }
        }
        private SmartDate mModified;
        public string Modified
        {
            get { return mModified.ToString(); }
        }
        private Guid mCreator;
        public Guid Creator
        {
            get { return mCreator; }
        }
        private Guid mModifier;
        public Guid Modifier
        {
            get { return mModifier; }
        }

        private string mName;
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                if (mName != value)
                {
                    mName = value;
                    // Assert marks the rule broken while its condition is true. Example: a
                    // 300-character name breaks NameLength, and setting a shorter one clears it.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,NotifyDeliverySetting.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,NotifyDeliverySetting.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }
        private Guid mUserID;
        /// <summary>
        /// There is no setter; only NewItem and Fetch assign the user.
        /// </summary>
        internal Guid UserID
        {
            get { return mUserID; }
        }
        private NotifyDeliveryMethods mDeliveryMethod;
        public NotifyDeliveryMethods DeliveryMethod
        {
            get { return mDeliveryMethod; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                if (mDeliveryMethod != value)
                {
                    mDeliveryMethod = value;
                    MarkDirty();
                }
            }
        }
        private string mAddress = "";
        public string Address
        {
            get { return mAddress; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                if (mAddress != value)
                {
                    mAddress = value;
                    MarkDirty();
                }
            }
        }
        
        private NotifyDeliveryMessageFormats mMessageFormat;
        public NotifyDeliveryMessageFormats MessageFormat
        {
            get { return mMessageFormat; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                if (mMessageFormat != value)
                {
                    mMessageFormat = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// No range is enforced on the limit here.
        /// </summary>
        private int mMaxCharacters;
        public int MaxCharacters
        {
            get { return mMaxCharacters; }
            set 
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                }
                if (mMaxCharacters != value)
                {
                    mMaxCharacters = value;
                    MarkDirty();
                }
            }
        }
        
        
        
        private EventWindowSet mEventWindowSet;
        /// <summary>
        /// The set is returned directly. Changes made through it count toward IsDirty through the
        /// override below.
        /// </summary>
        public EventWindowSet EventWindows
        {
            get
            {
                return mEventWindowSet;
            }
        }

        private void ThrowSetError()
        {
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
        }

		public override string ToString()
		{
			return "NotifyDeliverySetting" + mID.ToString();
		}
		/// <summary>
		/// Identity is by ID alone, and only objects of the exact same runtime type compare equal.
		/// GetHashCode is built from the same ID, so it agrees with Equals.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null || !(this.GetType().Equals(obj.GetType()))) return false;
			NotifyDeliverySetting typed = obj as NotifyDeliverySetting;
			return (mID == typed.mID);
		}
		public override int GetHashCode()
		{
			return ("NotifyDeliverySetting" +	mID.ToString()).GetHashCode();
		}
		#endregion
		
		#region Factory Methods
		/// <summary>
		/// Creating needs notification rights above ReadOnly. The new item gets an empty window set
		/// and the given user ID.
		/// </summary>
		internal static NotifyDeliverySetting NewItem(Guid UserID)
		{			
            if (AyaBizUtils.Right("Object.Notification") > (int)AyaBizUtils.RightLevels.ReadOnly)
            {
                NotifyDeliverySetting newitem = new NotifyDeliverySetting();
                newitem.mEventWindowSet = new EventWindowSet();
                //Must have default user id so broken rule on save complains if not set
                //and db complains if set to empty
                newitem.mUserID = UserID;
                return newitem;
            }
            else
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
		}
        /// <summary>
        /// Retrieval needs rights above Forbidden, or the generator flag.
        /// </summary>
        internal static NotifyDeliverySetting GetItem(SafeDataReader dr)
		{ 
            if (AyaBizUtils.Right("Object.Notification") > (int)AyaBizUtils.RightLevels.Forbidden || AyaBizUtils.IsGenerator)
            {
                NotifyDeliverySetting item = new NotifyDeliverySetting();
                item.Fetch(dr);
                return item;
            }
            else
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
		}
		#endregion
        #region Save/Delete
        #region Fetch
        /// <summary>
        /// Name is set through its property while bReadOnly is still false, so the setter cannot
        /// throw and the name rules are evaluated on the loaded value. The read-only flag is
        /// decided only after all fields are loaded.
        /// </summary>
        private void Fetch(SafeDataReader dr)
		{
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mUserID = dr.GetGuid("aUserID");
            mDeliveryMethod = (NotifyDeliveryMethods) (dr.GetInt16("aNotifyDeliveryMethod"));
            mAddress = dr.GetString("AADDRESS");
            mMessageFormat = (NotifyDeliveryMessageFormats) (dr.GetInt16("aMessageFormat"));
            mMaxCharacters = dr.GetInt32("aMaxCharacters");
            Name = dr.GetString("aName");

            // The size column tells how many bytes of the blob are valid. A size of zero or less
            // gives an empty window set instead of deserializing.
            int iWindowsSize = dr.GetInt32("aEventWindowSetSize");
            if (iWindowsSize > 0)
            {
                BinaryFormatter bf = new BinaryFormatter();
                // Simple assembly style writes assembly names without version details, so stored
                // bytes don't bind to one exact assembly version.
                bf.AssemblyFormat = FormatterAssemblyStyle.Simple;
                byte[] b = new byte[iWindowsSize];
                dr.GetBytes("aEventWindowSet", 0, b, 0, iWindowsSize);
                MemoryStream ms = new MemoryStream(b);
                mEventWindowSet = (EventWindowSet)bf.Deserialize(ms);
            }
            else
            {
                mEventWindowSet = new EventWindowSet();
            }

			//read only unless the current user has write rights to notifications
            bReadOnly = AyaBizUtils.Right("Object.Notification") < (int)AyaBizUtils.RightLevels.ReadWrite;

            // Marks the object as not new and not dirty, so a freshly loaded setting is not saved
            // back.
            MarkOld();
		}
        #endregion Fetch
        #region Update
        /// <summary>
        /// Does nothing unless this setting or its window set is dirty. Existing rows get a
        /// concurrency check inside the transaction, against the modified date loaded or last
        /// saved.
        /// </summary>
        internal void Update(IDbTransaction tr)
		{
            if (!IsDirty)
                return;

            if (!IsNew)//don't do this check if this is a new record not saved yet
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aNotifyDeliverySetting", tr);

            DateTime setdate = DBUtil.CurrentWorkingDateTime;
			// Only a row already in the database is deleted. MarkNew afterwards means a later save
			// would insert it again.
			if (IsDeleted)
            {
                if (!IsNew)//Only need to delete if it's been saved to the database (belt and suspenders fashion)
                {
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aNotifyDeliverySetting WHERE aID = @ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);

                }
				//this line allows it to be saved again, although really it should just be disposed
				MarkNew();

            }
			else
			{
				DBCommandWrapper cmd = null;
                // A new row sets creator and modifier to the current user. An update changes only
                // the modifier and modified date and leaves the created columns alone.
                if (IsNew)
                    cmd = DBUtil.GetCommandFromSQL("INSERT INTO aNotifyDeliverySetting (aID, aName, aUserID, aNotifyDeliveryMethod,AADDRESS,aMessageFormat,aMaxCharacters, aEventWindowSetSize, aEventWindowSet,aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@UserID,@DeliveryMethod,@Address,@MessageFormat,@MaxCharacters, @EventWindowSetSize,@EventWindowSet,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
                else
                    cmd = DBUtil.GetCommandFromSQL("UPDATE aNotifyDeliverySetting SET aID=@ID, aName=@Name, aUserID=@UserID, aNotifyDeliveryMethod=@DeliveryMethod, AADDRESS=@Address, aMessageFormat=@MessageFormat, aMaxCharacters=@MaxCharacters, aEventWindowSetSize=@EventWindowSetSize,aEventWindowSet=@EventWindowSet,   aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                cmd.AddInParameter("@Name", DbType.String, mName);
                cmd.AddInParameter("@UserID", DbType.Guid, mUserID);
                cmd.AddInParameter("@DeliveryMethod", DbType.Int16, (int)mDeliveryMethod);
                cmd.AddInParameter("@Address", DbType.String, mAddress);
                cmd.AddInParameter("@MessageFormat", DbType.Int16, (int)mMessageFormat);
                cmd.AddInParameter("@MaxCharacters", DbType.Int32, mMaxCharacters);
                
                // GetBuffer can be longer than the written data, so ms.Length is stored as the
                // size. Fetch uses that size to read back exactly the serialized bytes.
                MemoryStream ms = new MemoryStream();
                BinaryFormatter bf = new BinaryFormatter();
                bf.AssemblyFormat = FormatterAssemblyStyle.Simple;
                bf.Serialize(ms, mEventWindowSet);
                cmd.AddInParameter("@EventWindowSetSize", DbType.Int32, ms.Length);
                cmd.AddInParameter("@EventWindowSet", DbType.Object, ms.GetBuffer());

                cmd.AddInParameter("@ID", DbType.Guid, mID);
			    cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
				cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
				cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(setdate));
				DBUtil.DB.ExecuteNonQuery(cmd, tr);

                // After saving, the in-memory modified date is set to the value just written. The
                // next concurrency check then compares against what is now stored.
                MarkOld();
                //reset time stamp after save
                mModified.Date = setdate;
            }
        }
        #endregion  #Update
        #region EventWindowSet validity overrides
        /// <summary>
        /// Valid only when both the setting's own rules and the event window set are valid.
        /// </summary>
        public override bool IsValid
        {
            get
            {
                if (base.IsValid && mEventWindowSet.IsValid)
                    return true;
                return false;
            }
        }
        /// <summary>
        /// Edits to the window set alone are enough for Update to save the setting.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                return (base.IsDirty || mEventWindowSet.IsDirty);
            }
        }
        
        #endregion  #EventWindowSet validity
        #endregion Save/Delete
	}
}
