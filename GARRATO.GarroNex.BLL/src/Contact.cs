/*
 * Represents one contact attached to a parent record, identified by a root object ID and type, and
 * stores it as a row in aContact. A parent creates it with NewItem or loads it from its own reader
 * with GetItem, then saves it through Update inside the parent's transaction. Update also saves
 * the contact's phones collection and its keywords. When Fetch finds too few rights, every setter
 * throws. GetSearchResult is a standalone static lookup that turns one stored row into a ranked
 * search hit.
 */
using System;
using System.Web;
using System.Data;
using System.Security;
using System.Diagnostics;
using System.Text;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using CSLA.Core;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Contact (editable child object).<br/>
	/// This is a generated <see cref="Contact"/> business object.
	/// </summary>
	/// <remarks>
	/// This object holds a <see cref="ContactPhones"/> collection.
	/// </remarks>
	[Serializable]
		
	public class Contact : BusinessBase
	{
		#region Business Methods

		//needed to handle expand/collapse state in UI lists
		private bool bReadOnly;

		// private fields
		private Guid mID;
		private Guid mRootObjectID;
        private RootObjectTypes mRootObjectType;
        private Guid mCreator;
		private Guid mModifier;
		private SmartDate mCreated;
		private SmartDate mModified;
		/// <summary>
		/// Public callers can only read this flag; it changes only through the internal write-only
		/// internalPrimaryContact property.
		/// </summary>
		private bool mPrimaryContact;
		private Guid mContactTitleID;
		private string mEmailAddress = "";
		private string mFirstName = "";
		private string mLastName = "";
		private string mJobTitle = "";
		private string mDescription = "";
		private ContactPhones mContactPhones;

		/// <summary>
		/// Private so instances come only from NewItem or GetItem. Every new contact gets a fresh
		/// Guid, an empty phones collection, a created time of now and an empty modified date.
		/// Creator and modifier start empty and are filled in by Fetch.
		/// </summary>
		private Contact()
		{
			MarkAsChild();
			bReadOnly = false;
			RootObjectType = RootObjectTypes.Nothing;
			RootObjectID = Guid.Empty;
			mID = Guid.NewGuid();
			mContactPhones = ContactPhones.NewItems();
			mCreated = new SmartDate(DateTime.Now);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
		}

        /// <summary>
        /// Gets the ID.
        /// </summary>
        /// <value>The ID.</value>
		public Guid ID
		{
			get
			{
				return mID;
			}
		}

		public ContactPhones Phones
		{
			get
			{
				return mContactPhones;
			}
		}

		public RootObjectTypes RootObjectType
		{
			get
			{
				return mRootObjectType;
			}
			set
			{
				// Each setter follows the same pattern: ThrowSetError always throws, so the return
				// after it is never reached. The field changes, and the object is marked dirty,
				// only when the new value differs from the current one.
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mRootObjectType != value)
				{
					mRootObjectType = value;
					MarkDirty();
				}
			}
		}

		public Guid RootObjectID
		{
			get
			{
				return mRootObjectID;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mRootObjectID != value)
				{
					mRootObjectID = value;
					// The RootObjectIDRequired rule is recorded as broken while the new value is
					// Guid.Empty and cleared once a non-empty ID is set. It is evaluated only when
					// the value actually changes.
					BrokenRules.Assert("RootObjectIDRequired","Error.Object.RequiredFieldEmpty,Common.Label.RootObject","RootObjectID", value == Guid.Empty);
					MarkDirty();
				}
			}
		}

        public Guid Creator
        {
            get
            {
                return mCreator;
            }
        }

        /// <summary>
        /// Returns the SmartDate's string form: local time for a new object, and the value
        /// converted to local time by Fetch for a loaded one.
        /// </summary>
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }

        public Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }

        public string Modified
        {
            get
            {
                return mModified.ToString();
            }
        }

		public Guid ContactTitleID
		{
			get
			{
				return mContactTitleID;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mContactTitleID != value)
				{
					mContactTitleID = value;
					MarkDirty();
				}
			}
		}

		public bool PrimaryContact
		{
			get
			{
				return mPrimaryContact;
			}
		}

		/// <summary>
		/// Write-only and internal, so only code in this assembly can set or clear the
		/// primary-contact flag.
		/// </summary>
		internal bool internalPrimaryContact
		{
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mPrimaryContact != value)
				{
					mPrimaryContact = value;
					MarkDirty();
				}
			}
		}

        /// <summary>
        /// Gets and sets the EmailAddress property
        /// </summary>
        /// <value>The EmailAddress property value</value>
		public string EmailAddress
		{
			get
			{
				return mEmailAddress;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mEmailAddress != value)
				{
					mEmailAddress = value;
					MarkDirty();
				}
			}
		}
        /// <summary>
        /// Gets and sets the FirstName property
        /// </summary>
        /// <value>The FirstName property value</value>
		public string FirstName
		{
			get
			{
				return mFirstName;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mFirstName != value)
				{
					mFirstName = value;
					MarkDirty();
				}
			}
		}
        /// <summary>
        /// Gets and sets the LastName property
        /// </summary>
        /// <value>The LastName property value</value>
		public string LastName
		{
			get
			{
				return mLastName;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mLastName != value)
				{
					mLastName = value;
					MarkDirty();
				}
			}
		}

        /// <summary>
        /// Gets and sets the Description property
        /// </summary>
        /// <value>The Description property value</value>
		public string Description
		{
			get
			{
				return mDescription;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
					return;
				}
				if (mDescription != value)
				{
					mDescription = value;
					MarkDirty();
				}
			}
		}

        public string JobTitle
        {
            get
            {
                return mJobTitle;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mJobTitle != value)
                {
                    mJobTitle = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Builds the message by inserting the localized contact object name into the localized
        /// not-authorized-to-change template, then throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(
              String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Contact")));
        }

        /// <summary>
        /// Returns the concatenated string of the object class followed by the value of the ID Guid in string format
        /// </summary>
        public override string ToString()
        {
            // For example, an ID of all ones in the last digit would give "Contact" followed
            // directly by the hyphenated Guid text, with no separator.
            return "Contact" + mID.ToString();
        }

        /// <summary>
        /// Overrided system equals to compare if two types in the same object are equal
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            // Equality depends only on the ID. The exact type comparison means an instance of a
            // derived type never equals a Contact.
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }
            else
            {
                Contact d = (Contact)obj;
                return mID == d.ID;
            }
        }

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns>A hash code for the current <see cref="T:System.Object"></see>.</returns>
        public override int GetHashCode()
        {
            // Hashes the same "Contact"+ID string that ToString builds, so two contacts that are
            // Equal always produce the same hash code.
            return ("Contact" + mID.ToString()).GetHashCode();
        }

        /// <summary>
        /// Gets the search result.
        /// </summary>
        /// <param name="ID">The ID.</param>
        /// <param name="searchTerms">The search terms.</param>
        /// <returns></returns>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Reads the contact row by ID. If there is no row, an empty result is returned and no
            // rights check is made.
            SearchResult r = new SearchResult();
            StringBuilder sb = new StringBuilder();

            //Get details from this object
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aCreator, aCreated, aModified, aModifier, aRootObjectID,  aRootObjectType, aEmailAddress, aFirstName, aLastName,  aDescription FROM aContact WHERE (aID = @ID)",ID);
                if (!dr.Read())
                    return new SearchResult();

                // The result description has the form "LastName, FirstName". It is also reused
                // inside the text that gets searched.
                r.Description = dr.GetString("aLastName") + ", " + dr.GetString("aFirstName");

                // The searchable text is the email, the description line and the description field
                // joined by single spaces. It is trimmed before ranking, so empty leading or
                // trailing fields leave no spaces.
                sb.Append(dr.GetString("aEmailAddress"));
                sb.Append(" ");
                sb.Append(r.Description);
                sb.Append(" ");
                sb.Append(dr.GetString("aDescription"));

                r.AncestorRootObjectID = dr.GetGuid("aRootObjectID");
                r.AncestorRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                r.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                r.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                r.Creator = dr.GetGuid("aCreator");
                r.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                // The finally block closes the reader whether the read succeeded, returned early
                // or threw.
                if (dr != null)
                    dr.Close();
            }


            //check rights on the ancestor's object type and return an empty result if not allowed
            if (AyaBizUtils.Right("Object." + r.AncestorRootObjectType) < 2)
                return new SearchResult();

            // ExtractAndRank is given the combined text and the search terms; its Extract and
            // Ranking values are copied onto the result unchanged.
            ExtractAndRank ear = new ExtractAndRank();
            ear.Process(sb.ToString().Trim(), searchTerms);
            r.Extract = ear.Extract;
            r.Rank = ear.Ranking;

            return r;
        }

		#endregion

		#region Factory Methods
        /// <summary>
        /// Creation needs a right above 2 on the parent's object type. The root ID is set first and
        /// the type second, both through the setters, so the new item is marked dirty.
        /// </summary>
        internal static Contact NewItem(RootObjectTypes RootObjectType, Guid RootObjectID)
        {
            if (AyaBizUtils.Right(RootObjectType) > 2)
            {
                Contact item = new Contact();
                item.RootObjectID = RootObjectID;
                item.RootObjectType = RootObjectType;
                return item;
            }
            else
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Contact")));
        }

        /// <summary>
        /// Loading needs a right above 1. The caller owns the reader and must have it positioned on
        /// the row to load; Fetch only reads that row.
        /// </summary>
        internal static Contact GetItem(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            if (AyaBizUtils.Right(RootObjectType) > 1)
            {
                Contact item = new Contact();
                item.Fetch(dr, RootObjectType);
                return item;
            }
            else
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Contact")));
        }
		#endregion

		#region Child Persistence

		/// <summary>
		/// An existing contact saves its phones first, before the dirty check, so phone edits are
		/// written even when the contact itself is unchanged. A new contact saves its phones only
		/// after its own insert has run.
		/// </summary>
		internal void Update(Guid RootObjectID, RootObjectTypes RootObjectType, IDbTransaction tr)
		{
			if(!IsNew)
				mContactPhones.Update(this, tr);
			// if we're not dirty then don't update the database
			if (!this.IsDirty) return;

			//check to see if we can update this
            if (!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "ACONTACT", tr);

			// A deleted contact that was never saved has no rows to remove. Either way it is
			// marked new afterwards, so a later Update would insert it again.
			if (this.IsDeleted)
			{
				if (!this.IsNew)
					DeleteItems(mID, tr);
				// tell the business object that it's in a new state
				MarkNew();
				return;
			}

			DateTime dtMod = DateTime.Now;
			// An empty description is stored as NULL. The field itself is set to null, so the
			// Description getter returns null after an update.
			if (mDescription == "")
				mDescription = null;
            DBCommandWrapper cm = null;
            // if we're new then add the record, otherwise just update
            if (IsNew)
            {
                // The insert writes the current user as both creator and modifier. The update
                // leaves the created time and creator untouched.
                cm = DBUtil.GetCommandFromSQL(
                    "INSERT INTO aContact (aRootObjectID,aRootObjectType, aPrimaryContact, aID, aEmailAddress, aContactTitleID, aFirstName, aLastName, aJobTitle, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@RootObjectID,@RootObjectType,@PrimaryContact,@ID,@EmailAddress,@ContactTitleID, @FirstName,@LastName,@JobTitle,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)"
                    );
            }
            else
            {
                cm = DBUtil.GetCommandFromSQL(
                    "UPDATE aContact SET aRootObjectID=@RootObjectID, aRootObjectType=@RootObjectType, aPrimaryContact=@PrimaryContact, aID=@ID, aEmailAddress=@EmailAddress, aContactTitleID=@ContactTitleID, aFirstName=@FirstName, aLastName=@LastName, aJobTitle=@JobTitle, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID"
                    );
            }
            // The root ID and type written come from the method arguments, not from the fields.
            // The stored row therefore takes the values the caller passes, even if the fields
            // differ.
            cm.AddInParameter("@ID", DbType.Guid, mID);
            cm.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
            cm.AddInParameter("@RootObjectType", DbType.Int16, (int)RootObjectType);
            cm.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Times are stored as UTC; Fetch converts them back with DBUtil.ToLocal when loading.
            cm.AddInParameter("@Created", DbType.DateTime, mCreated.Date.ToUniversalTime());
            cm.AddInParameter("@Modified", DbType.DateTime, dtMod.ToUniversalTime());
            cm.AddInParameter("@ContactTitleID", DbType.Guid, mContactTitleID);
            cm.AddInParameter("@EmailAddress", DbType.String, mEmailAddress);
            cm.AddInParameter("@FirstName", DbType.String, mFirstName);
            cm.AddInParameter("@JobTitle", DbType.String, mJobTitle);
            cm.AddInParameter("@LastName", DbType.String, mLastName);
            cm.AddInParameter("@Description", DbType.String, mDescription);
            cm.AddInParameter("@PrimaryContact", DbType.Boolean, mPrimaryContact);
            DBUtil.DB.ExecuteNonQuery(cm, tr);


            //now update the phones of a new contact
            if (IsNew)
                mContactPhones.Update(this, tr);

            // IsNew is still true at this point for an inserted contact, because MarkOld runs
            // afterwards. The keywords are built from the email, first name, job title, last name
            // and description.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.Contact, IsNew, AyaBizUtils.Break(false, mEmailAddress, mFirstName, mJobTitle, mLastName, mDescription));
			
			// The in-memory modified time is set to the local dtMod, the same instant just written
			// as UTC. A later update's safety check is then compared against this new value.
			MarkOld();
			mModified.Date = dtMod;
		}

		/// <summary>
		/// Copies every column of the reader's current row into the fields, then loads the phones
		/// collection for this contact.
		/// </summary>
		private void Fetch(SafeDataReader dr, RootObjectTypes RootObjectType)
		{
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");

			mID = dr.GetGuid("aID");
			mRootObjectID = dr.GetGuid("aRootObjectID");
            mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
            mContactTitleID = dr.GetGuid("aContactTitleID");
			mEmailAddress = dr.GetString("aEmailAddress");
			mFirstName = dr.GetString("aFirstName");
			mJobTitle = dr.GetString("aJobTitle");
			mLastName = dr.GetString("aLastName");
			mDescription = dr.GetString("aDescription");
			mPrimaryContact = dr.GetBoolean("aPrimaryContact");
		    // Rights are checked against the RootObjectType argument, not the stored column. A
		    // right of exactly 2 allows loading but makes every setter throw.
		    mContactPhones = ContactPhones.GetItems(this);

            //check rights at this level
            bReadOnly = AyaBizUtils.Right(RootObjectType) < 3;
			
			// mark as old since we're representing a database record
			MarkOld();
		}
		
		/// <summary>
		/// Removes everything in the caller's transaction, in this order: the phones, then the
		/// keywords, then the contact row itself.
		/// </summary>
		internal static void DeleteItems(Guid ContactID, IDbTransaction transaction)
		{
			ContactPhones.DeleteItems(ContactID, transaction);
			
			//Remove keywords
			DBUtil.RemoveKeywords(transaction, RootObjectTypes.Contact, ContactID);
			
			//Remove from database
            DBCommandWrapper CM = DBUtil.GetCommandFromSQL("DELETE FROM aContact WHERE aID=@ID;");
            CM.AddInParameter("@ID", DbType.Guid, ContactID);
            DBUtil.DB.ExecuteNonQuery(CM, transaction);
		}

		#endregion
	}
}
