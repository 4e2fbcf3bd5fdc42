/*
 * Holds the phone numbers that belong to a contact as CSLA child objects and stores them in the
 * aContactPhone table. ContactPhones is created empty by NewItems, or filled by GetItems, which
 * reads every row for a contact and builds each ContactPhone through GetItem and Fetch. Edits go
 * through property setters that mark the item dirty. The collection keeps a phone flagged as
 * default by calling EnsureThereIsADefaultPhone after Add and Remove and before saving. Update on
 * the collection runs inside the caller's transaction: it first writes out removed items, then
 * inserts or updates the rest, and each item also refreshes its search keywords.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Security;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	#region "ContactPhone Class"
	[Serializable]
	public class ContactPhone : BusinessBase
    {
        #region Member Variables
        /// <summary>
        /// Fetch sets this from the caller's rights. While it is true, every setter throws a
        /// SecurityException instead of changing the value.
        /// </summary>
        private bool bReadOnly = false;
        /// <summary>
        /// Identity of the phone. Equals, GetHashCode, the collection lookups and the database key
        /// all use it.
        /// </summary>
        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        /// <summary>
        /// Starts empty for a new phone and is set to the save time after each Update. The check at
        /// the start of Update reads its Date.
        /// </summary>
        private SmartDate mModified;
        private Guid mContactID;
        
        /// <summary>
        /// Only the collection changes this flag, through internalPhoneDefault.
        /// </summary>
        private bool mPhoneDefault;
        private ContactPhoneTypes mContactPhoneType;
        /// <summary>
        /// The string fields start empty rather than null, so a new phone can be formatted before
        /// any value is set.
        /// </summary>
        private string mPhoneNumber = "";
        private string mPhoneAreaCode = "";
        private string mPhoneCountryCode = "";
        private string mPhoneExtension = "";

        #endregion

        #region Constructor
        /// <summary>
        /// Private, so phones are made only through NewItem or GetItem. A fresh phone gets a new
        /// Guid, a creation time of now and empty creator and modifier Guids. MarkAsChild makes it
        /// save through its parent rather than on its own.
        /// </summary>
        private ContactPhone()
		{

            bReadOnly = false;
            MarkAsChild();
            mID = System.Guid.NewGuid();
            mCreated = new SmartDate(DateTime.Now);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;

        }
        #endregion

        #region Properties
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }

        public Guid Creator
        {
            get
            {
                return mCreator;
            }
        }

        public string Modified
        {
            get
            {
                return mModified.ToString();
            }

        }

        public Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }

        public Guid ID
        {
            get
            {
                return mID;
            }
        }

        public ContactPhoneTypes ContactPhoneType
        {
            get
            {
                return mContactPhoneType;
            }

            set
            {
                // Every setter follows the same pattern: throw when read-only, otherwise assign
                // and call MarkDirty only if the value actually changes. Assigning the current
                // value therefore leaves IsDirty untouched.
                if (bReadOnly) ThrowSetError();
                else
                    if (mContactPhoneType != value)
                {
                    mContactPhoneType = value;
                    MarkDirty();
                }

            }
        }

        public string ContactPhoneTypeString
        {
            get
            {
                return GetContactPhoneTypeString(ContactPhoneType);
            }
        }

        /// <summary>
        /// Joins the type label, country code, area code, number and extension. Each part goes to
        /// AyaBizUtils.SS with its own prefix and suffix, for example "+" and " " around the
        /// country code and square brackets around the extension.
        /// </summary>
        public string FullPhoneRecord
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(AyaBizUtils.SS("", ContactPhoneTypeString, ": "));
                sb.Append(AyaBizUtils.SS("+", PhoneCountryCode, " "));
                sb.Append(AyaBizUtils.SS("(", PhoneAreaCode, ") "));
                sb.Append(AyaBizUtils.SS("", PhoneNumber, " "));
                sb.Append(AyaBizUtils.SS("[", PhoneExtension, "]"));
                return sb.ToString();
            }
        }

        /// <summary>
        /// Same layout as FullPhoneRecord without the leading type label. GetFax and GetAltPhone
        /// return this form.
        /// </summary>
        public string NumberOnlyFullPhoneRecord
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(AyaBizUtils.SS("+", PhoneCountryCode, " "));
                sb.Append(AyaBizUtils.SS("(", PhoneAreaCode, ") "));
                sb.Append(AyaBizUtils.SS("", PhoneNumber, " "));
                sb.Append(AyaBizUtils.SS("[", PhoneExtension, "]"));
                return sb.ToString();
            }
        }

        public string PhoneCountryCode
        {
            get
            {
                return mPhoneCountryCode;
            }

            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mPhoneCountryCode != value)
                {
                    mPhoneCountryCode = value;
                    MarkDirty();
                }

            }
        }

        public string PhoneExtension
        {
            get
            {
                return mPhoneExtension;
            }

            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mPhoneExtension != value)
                {
                    mPhoneExtension = value;
                    MarkDirty();
                }

            }
        }

        public Guid ContactID
        {
            get
            {
                return mContactID;
            }

            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mContactID != value)
                {
                    mContactID = value;
                    MarkDirty();
                }

            }
        }

        public string PhoneAreaCode
        {
            get
            {
                return mPhoneAreaCode;
            }

            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mPhoneAreaCode != value)
                {
                    mPhoneAreaCode = value;
                    MarkDirty();
                }

            }
        }

        public string PhoneNumber
        {
            get
            {
                return mPhoneNumber;
            }

            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mPhoneNumber != value)
                {
                    mPhoneNumber = value;
                    MarkDirty();
                }

            }
        }

        public bool PhoneDefault
        {
            get
            {
                return mPhoneDefault;
            }
        }

        /// <summary>
        /// Write-only and internal, so only ContactPhones can move the default flag. It still
        /// honours bReadOnly, so setting the default on a read-only phone throws.
        /// </summary>
        internal bool internalPhoneDefault
        {
            set
            {
                if (bReadOnly) ThrowSetError();
                else
                    if (mPhoneDefault != value)
                {
                    mPhoneDefault = value;
                    MarkDirty();
                }

            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// The message format and the object name are both looked up in LocalizedTextTable.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ContactPhone")));
        }
        #endregion

        #region ToString
        public override string ToString()
        {
            return "ContactPhone" + mID.ToString();
        }
        #endregion

        #region Equals
        //To allow checking if an object is already in a list
        public override bool Equals(object obj)
        {
            // Equality is by ID alone, so two instances loaded separately for the same row compare
            // equal. GetHashCode hashes the same ID to stay consistent with this.
            if (obj == null || this.GetType() != obj.GetType()) return false;
            ContactPhone t = (ContactPhone)obj;
            return (mID == t.mID);
        }
        #endregion

        #region GetHashCode
        public override int GetHashCode()
        {
            return ("ContactPhone" + mID).GetHashCode();
        }
        #endregion

        #region GetSearchResult
        /// <summary>
        /// Builds a search hit for one phone row, joined to its contact for the name and the
        /// ancestor root object. Returns an empty SearchResult when the row is missing, or when the
        /// current user's right on the ancestor's object type is below ReadOnly.
        /// </summary>
        public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
        {
            SearchResult sr = new SearchResult();
            StringBuilder searchText = new StringBuilder();
            SafeDataReader dr = null;
            try
            {
                // The left outer join keeps the phone row even when no matching contact row
                // exists.
                dr = DBUtil.GetReaderFromSQLString("SELECT aContactPhone.aCreator, aContactPhone.aModifier, " +
                                            " aContactPhone.aCreated, aContactPhone.aModified, " +
                                            " aContactPhone.aPhoneNumber, aContactPhone.aPhoneAreaCode, " +
                                            " aContactPhone.aPhoneCountryCode, " +
                                            " aContactPhone.aPhoneExtension, aContact.aRootObjectID, " +
                                            " aContact.aRootObjectType, aContact.aLastName, " +
                                            " aContact.aFirstName, aContactPhone.aContactPhoneType " +
                                            "FROM aContactPhone LEFT OUTER JOIN aContact ON aContactPhone.aContactID = aContact.aID " +
                                            " WHERE (aContactPhone.aID = @ID)", ID);

                if (dr.Read() == false) return new SearchResult();
                //description, goes in as title of ref object
                //
                sr.Description = GetContactPhoneTypeString((ContactPhoneTypes)dr.GetInt16("aContactPhoneType"));
                // The description reads as the type label, then "Last, First".
                sr.Description += " " + dr.GetString("aLastName") + ", " + dr.GetString("aFirstName");
                //

                //Standard field items
                searchText.Append(dr.GetString("aPhoneNumber"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aPhoneAreaCode"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aPhoneExtension"));
                searchText.Append(" ");
                searchText.Append(dr.GetString("aPhoneCountryCode"));
                // The ancestor fields name the root object that the contact belongs to. The rights
                // check below uses its type.
                sr.AncestorRootObjectID = dr.GetGuid("aRootObjectID");
                sr.AncestorRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");

                sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");
                sr.Modifier = dr.GetGuid("aModifier");
                //
            }
            finally
            {
                // The reader is closed before the rights check and ranking run, and also when a
                // read throws.
                if (dr != null) dr.Close();
            }

            //If user doesn't have enough right then bail, internal search can search needless info and reject it here
            if (AyaBizUtils.Right("Object." + sr.AncestorRootObjectType.ToString()) < (int)SecurityLevelTypes.ReadOnly)
                return new SearchResult();

            // The extract and rank come from the number, area code, extension and country code
            // joined with spaces and trimmed, then matched against searchTerms.
            ExtractAndRank er = new ExtractAndRank();
            er.Process(searchText.ToString().Trim(), searchTerms);
            sr.Extract = er.Extract;
            sr.Rank = er.Ranking;
            return sr;
        }
        #endregion GetSearchResult

        #region GetContactPhoneTypeString
        /// <summary>
        /// Maps each known type to its localized label. Any other value, such as an unrecognized
        /// number cast from the database, yields a fixed English text.
        /// </summary>
        public static string GetContactPhoneTypeString(ContactPhoneTypes pType)
        {
            switch (pType)
            {
                case ContactPhoneTypes.Business:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Business");
                case ContactPhoneTypes.Fax:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Fax");
                case ContactPhoneTypes.Home:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Home");
                case ContactPhoneTypes.Mobile:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Mobile");
                case ContactPhoneTypes.Pager:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Pager");
                default:
                    return "UNKNOWN CONTACT PHONE TYPE";
            }
        }
        #endregion GetContactPhoneTypeString

        #region NewItem, GetItem
        /// <summary>
        /// Creating a phone needs a right above ReadOnly on the contact's root object type;
        /// otherwise a SecurityException is thrown. The new phone is linked to the contact by
        /// writing its ID straight into the field, bypassing the setter.
        /// </summary>
        internal static ContactPhone NewItem(Contact obj)
        {
            if (AyaBizUtils.Right(obj.RootObjectType) > (int)SecurityLevelTypes.ReadOnly)
            {
                ContactPhone C = new ContactPhone();

                C.mContactID = obj.ID;
                return C;
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.ContactPhone")));
            }

        }

        /// <summary>
        /// Loading needs any right above NoAccess. A user with exactly ReadOnly gets the phone, but
        /// Fetch marks it read-only.
        /// </summary>
        internal static ContactPhone GetItem(SafeDataReader dr, RootObjectTypes RootObject)
        {

            if (AyaBizUtils.Right(RootObject) > (int)SecurityLevelTypes.NoAccess)
            {
                ContactPhone t = new ContactPhone();
                t.Fetch(dr, RootObject);
                return t;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.ContactPhone")));
        }


        /// <summary>
        /// Copies the current reader row into the fields. Stored times are converted with
        /// DBUtil.ToLocal, while Update writes them out as UTC.
        /// </summary>
        private void Fetch(SafeDataReader dr, RootObjectTypes RootObject)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mContactID = dr.GetGuid("aContactID");
            mContactPhoneType = (ContactPhoneTypes)dr.GetInt16("aContactPhoneType");
            mID = dr.GetGuid("aID");
            mPhoneAreaCode = dr.GetString("aPhoneAreaCode");
            mPhoneCountryCode = dr.GetString("aPhoneCountryCode");
            mPhoneDefault = dr.GetBoolean("aPhoneDefault");
            mPhoneExtension = dr.GetString("aPhoneExtension");
            mPhoneNumber = dr.GetString("aPhoneNumber");

            // Example: a right of ReadOnly is below ReadWrite, so bReadOnly becomes true and every
            // setter will throw.
            bReadOnly = (AyaBizUtils.Right(RootObject) < (int)SecurityLevelTypes.ReadWrite);
            // MarkOld flags the object as existing and clean, so a loaded phone left unchanged
            // returns early from Update without writing.
            MarkOld();
        }
        #endregion

        #region Update and DataPortal_xyz
        /// <summary>
        /// Saves this phone inside the caller's transaction. The collection calls it for deleted
        /// items first and then for live ones.
        /// </summary>
        internal void Update(Contact obj, System.Data.IDbTransaction tr)
        {
            if (!IsNew)
            {
                // This runs before the dirty check. Every existing phone, changed or not, is
                // passed to DBUtil.CheckSafeToUpdateInsideTransaction together with the modified
                // time held in memory.
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "aContactPhone", tr);
            }
            if (!IsDirty) return;

            // A deleted phone that was never saved has no row, so only existing ones issue the
            // DELETE and drop their keywords. MarkNew afterwards leaves the object flagged as
            // unsaved.
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    GARRATO.Data.DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aContactPhone WHERE aID=@ID;");
                    cmd.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);

                    DBUtil.RemoveKeywords(tr, RootObjectTypes.ContactPhone, mID);
                }
                MarkNew();
                return;
            }
            // One timestamp is used both for the row's aModified and for mModified afterwards, so
            // the next check compares against the value just written.
            DateTime nowDate = DateTime.Now;

            GARRATO.Data.DBCommandWrapper cmdContactPhone = null;
            if (IsNew)
            {
                // The insert records the current user as both creator and modifier.
                cmdContactPhone = DBUtil.GetCommandFromSQL("INSERT INTO aContactPhone (aID, aContactID, aPhoneDefault, " +
                    "aContactPhoneType, aPhoneNumber, aPhoneAreaCode, aPhoneCountryCode, aPhoneExtension, aCreated," +
                    "aModified,aCreator,aModifier) VALUES " +
                    "(@ID,@ContactID,@PhoneDefault,@ContactPhoneType,@PhoneNumber,@PhoneAreaCode, @PhoneCountryCode," +
                    "@PhoneExtension,@Created,@Modified,@CurrentUserID,@CurrentUserID);");
            }
            else
            {
                // The update leaves aCreated and aCreator unchanged.
                cmdContactPhone = DBUtil.GetCommandFromSQL(
                "UPDATE aContactPhone SET aID=@ID, aContactID=@ContactID, aPhoneDefault=@PhoneDefault, aContactPhoneType=@ContactPhoneType," +
                " aPhoneNumber=@PhoneNumber, aPhoneAreaCode=@PhoneAreaCode, aPhoneCountryCode=@PhoneCountryCode," +
                " aPhoneExtension=@PhoneExtension, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            // Both statements share one parameter list. Times are sent as UTC.
            cmdContactPhone.AddInParameter("@ID", DbType.Guid, mID);
            cmdContactPhone.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            cmdContactPhone.AddInParameter("@Created", DbType.DateTime, mCreated.Date.ToUniversalTime());
            cmdContactPhone.AddInParameter("@Modified", DbType.DateTime, nowDate.ToUniversalTime());
            cmdContactPhone.AddInParameter("@ContactID", DbType.Guid, mContactID);
            cmdContactPhone.AddInParameter("@ContactPhoneType", DbType.Int16, (int)mContactPhoneType);
            cmdContactPhone.AddInParameter("@PhoneAreaCode", DbType.String, mPhoneAreaCode);
            cmdContactPhone.AddInParameter("@PhoneCountryCode", DbType.String, mPhoneCountryCode);
            cmdContactPhone.AddInParameter("@PhoneDefault", DbType.Boolean, mPhoneDefault);
            cmdContactPhone.AddInParameter("@PhoneExtension", DbType.String, mPhoneExtension);
            cmdContactPhone.AddInParameter("@PhoneNumber", DbType.String, mPhoneNumber);

            DBUtil.DB.ExecuteNonQuery(cmdContactPhone, tr);


            // Keywords are built from the four phone fields. IsNew is read here, before MarkOld
            // clears it; reordering these lines would make a new phone's keywords be processed as
            // if it already existed.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.ContactPhone, IsNew, AyaBizUtils.Break(false, mPhoneCountryCode, mPhoneAreaCode, mPhoneExtension, mPhoneNumber));

            MarkOld();

            // Stored as local time, the same form Fetch produces after converting from the
            // database.
            mModified.Date = nowDate;

        }
        #endregion
    }
	#endregion

	#region ContactPhones Collection
	[Serializable]
	public class ContactPhones : BusinessCollectionBase
	{
        #region Item property
        public ContactPhone this[int Item]
		{
			get 
			{
				return (ContactPhone) List[Item];
			}
		}
        #endregion

        #region Constructor
		/// <summary>
		/// Private, so collections come only from NewItems or GetItems. Marked as a child so it
		/// saves through its owner.
		/// </summary>
		private ContactPhones()
		{
			// prevent direct creation
			MarkAsChild();
			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = true;
            AllowRemove = true;
		}
		#endregion
		#region Item by side note shortcuts


		/// <summary>
		/// The string is parsed as a Guid, so a malformed ID throws instead of returning null. An
		/// unknown but well-formed ID returns null.
		/// </summary>
		public ContactPhone this[string ContactPhoneID]
		{
			get
			{

				Guid _ID = new Guid(ContactPhoneID);
				foreach (ContactPhone currObj in List)
				{
					if (currObj.ID == _ID) return currObj;
				}
				return null;
			}
		}
		public ContactPhone this[Guid ContactPhoneGUID]
		{
			get
			{
				foreach (ContactPhone currObj in List)
				{
					if (currObj.ID == ContactPhoneGUID) return currObj;
				}
				return null;
			}
		}
		#endregion


		#region Remove
		/// <summary>
		/// The default is re-checked after removal. If the removed phone was the default and others
		/// remain, the first remaining phone becomes default. Example: with phones A (default), B
		/// and C, removing A makes B the default.
		/// </summary>
		public void Remove(ContactPhone obj)
		{
			List.Remove(obj);
            this.EnsureThereIsADefaultPhone();
        }

		public void Remove(string ContactPhoneID)
		{
			Guid _ID = new Guid(ContactPhoneID);
			Remove(_ID);
		}

		/// <summary>
		/// Unknown IDs are ignored. A match goes through Remove(ContactPhone), so the default is
		/// still re-checked.
		/// </summary>
		public void Remove(Guid ContactPhoneID)
		{
			ContactPhone _CurrObj = null;
			foreach (ContactPhone currObj in List)
			{
				if (currObj.ID == ContactPhoneID)
				{
					_CurrObj = currObj;
					break;
				}
			}
			if (_CurrObj != null) Remove(_CurrObj);
		}
		#endregion

        #region Add

        /// <summary>
        /// NewItem does the rights check and may throw before anything is added. The first phone
        /// added becomes default; later ones leave the existing default alone.
        /// </summary>
        public ContactPhone Add(Contact obj)
        {
            ContactPhone newItem = ContactPhone.NewItem(obj);
            List.Add(newItem);
            this.EnsureThereIsADefaultPhone();
            return newItem;
        }

        #endregion

        #region DefaultPhone stuff

        /// <summary>
        /// Sets the matching phone as default and clears every other one. If no phone has that ID,
        /// all flags end up cleared until EnsureThereIsADefaultPhone runs again, at the latest in
        /// Update. Phones whose flag is already correct stay clean.
        /// </summary>
        public void SetPhoneDefault(Guid ContactPhoneID)
        {
            foreach (ContactPhone Item in List)
            {
                if (Item.ID == ContactPhoneID) Item.internalPhoneDefault = true;
                else Item.internalPhoneDefault = false;
            }
        }

        /// <summary>
        /// Returns the first flagged phone in list order, or null if none is flagged.
        /// </summary>
        public ContactPhone GetDefaultPhone()
        {
            foreach (ContactPhone Item in List)
            {
                if (Item.PhoneDefault == true) return Item;
            }
            return null;
        }

        /// <summary>
        /// Returns the first Fax phone in list order as a number-only string, or an empty string
        /// when there is none.
        /// </summary>
        public string GetFax()
        {
            foreach(ContactPhone Item in List)
            {
                if (Item.ContactPhoneType == ContactPhoneTypes.Fax) return Item.NumberOnlyFullPhoneRecord;
            }
            return "";
        }

        /// <summary>
        /// Returns the first phone that is neither the default nor a fax, so a fax is never
        /// returned here even if it is not the default.
        /// </summary>
        public string GetAltPhone()
        {
            foreach (ContactPhone Item in List)
            {
                if (Item.PhoneDefault == false && Item.ContactPhoneType != ContactPhoneTypes.Fax)
                    return Item.NumberOnlyFullPhoneRecord;
            }
            return "";
        }



        /// <summary>
        /// Guarantees a default whenever the list is not empty. It never clears flags, so it leaves
        /// any extra defaults in place.
        /// </summary>
        private void EnsureThereIsADefaultPhone()
        {
            //no phones no action
            //so we always have a default phone
            if (List.Count == 0) return;
            //set a single one
            if (List.Count == 1)
            {
                ((ContactPhone)List[0]).internalPhoneDefault = true;
                return;
            }
            //multiple phones: keep an existing default if there is one
            foreach (ContactPhone Item in List)
            {
                if (Item.PhoneDefault == true) return;
            }
            //if we got here then it seems it doesn't exists so set first phone to be default
            ((ContactPhone)List[0]).internalPhoneDefault = true;
        }


        #endregion

        #region Contains
        /// <summary>
        /// Uses ContactPhone.Equals, so matching is by ID.
        /// </summary>
        public bool Contains(ContactPhone obj)
		{
			foreach (ContactPhone item in List)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}


		public bool Contains(string ContactPhoneID)
		{
			Guid _ID = new Guid(ContactPhoneID);
			foreach (ContactPhone item in List)
			{
				if (item.ID == _ID)
				{
					return true;
				}
			}
			return false;
		}


		/// <summary>
		/// Searches deletedList, which holds the removed phones that Update will still delete.
		/// </summary>
		public bool ContainsDeleted(ContactPhone obj)
		{
			foreach (ContactPhone item in deletedList)
			{
				if (item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}

		public bool ContainsDeleted(string ContactPhoneID)
		{
			Guid _ID = new Guid(ContactPhoneID);
			foreach (ContactPhone item in deletedList)
			{
				if (item.ID == _ID)
				{
					return true;
				}
			}
			return false;
		}
        #endregion

        #region NewItems, GetItems
        internal static ContactPhones NewItems()
        {
            return new ContactPhones();
        }

        /// <summary>
        /// Loads every phone row for the contact. Each row goes through GetItem, so a user without
        /// access to the contact's root object type gets a SecurityException on the first row.
        /// </summary>
        internal static ContactPhones GetItems(Contact obj)
        {
            ContactPhones t = new ContactPhones();
            t.Fetch(obj);
            return t;
        }

        private void Fetch(Contact obj)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aContactPhone.* FROM aContactPhone WHERE aContactID=@ID", obj.ID);
                while (dr.Read())
                {
                    List.Add(ContactPhone.GetItem(dr, obj.RootObjectType));
                }
            }
            finally
            {
                // The reader is closed whether loading finishes or throws.
                if (dr != null) dr.Close();
            }
        }
        #endregion


        #region Update
        /// <summary>
        /// Deleted phones are written first and deletedList is cleared. The default is then
        /// re-checked before the remaining phones are saved. For example, a list left with no
        /// default after SetPhoneDefault was given an unknown ID is saved with its first phone as
        /// default.
        /// </summary>
        internal void Update(Contact obj, System.Data.IDbTransaction tr)
        {
            #region delete
            foreach (ContactPhone child in deletedList)
                child.Update(obj, tr);

            deletedList.Clear();
            #endregion

            this.EnsureThereIsADefaultPhone();

            foreach (ContactPhone child in List)
            {
                child.Update(obj, tr);
            }
        }
        #endregion

        #region DeleteItems
        /// <summary>
        /// Removes all phones of one contact directly in the database without loading objects:
        /// first the keywords of each phone, then all the rows in one DELETE.
        /// </summary>
        internal static void DeleteItems(Guid ContactID, System.Data.IDbTransaction transaction)
        {
            ArrayList uids = new ArrayList();
            //Removes all keywords for ContactPhone objects
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aContactPhone WHERE aContactID=@ID", ContactID, transaction);
                while (dr.Read())
                {
                    uids.Add(dr.GetGuid("aID"));
                }
                // The IDs are collected and the reader closed before the keyword removals run on
                // the same transaction.
                dr.Close();
                foreach (Guid id in uids)
                {
                    DBUtil.RemoveKeywords(transaction, RootObjectTypes.ContactPhone, id);
                }
            }
            finally
            {

                if (dr != null) dr.Close();
            }


            GARRATO.Data.DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aContactPhone WHERE aContactID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, ContactID);
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);
            return;
        }
        #endregion
    }
	#endregion

}
