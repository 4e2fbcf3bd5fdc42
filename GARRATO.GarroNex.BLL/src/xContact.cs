using System;
using System.Data;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
  [Serializable]
  internal class xContact : BusinessBase
  {
    #region Business methods
    //just in case we ever use the internal load/save methods
    //for a collection instead of letting csla do it
    private bool bReadOnly = false;

		private Guid mID;
		private Guid mRootObjectID;
		private RootObjectTypes mRootObjectType;
		private Guid mCreator;
		private Guid mModifier;
		private SmartDate mCreated;
		private SmartDate mModified;
	  private string mEmailAddress = "";
		private Guid mContactTitleID;
		private string mFirstName = "";
		private string mLastName = "";
		private string mJobTitle = "";
		private string mDescription = "";
		private xContactPhones mContactPhones;
	  private bool mPrimaryContact;

    /// <summary>
    /// In a collection this is used to keep only one as primary
    /// Only one can be primary in a collection but it's not enforced in the object outside of that context
    /// this is for that purpose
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

    public Guid ID
    {
      get
      {
        return mID;
      }
    }

    public xContactPhones Phones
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
                    BrokenRules.Assert("RootObjectIDRequired", "Error.Object.RequiredFieldEmpty,Common.Label.RootObject", "RootObjectID", value == Guid.Empty);//reverse logic, if it's false it contains stuff, if it's true it's blank and breaks rule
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

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.xContact")));
        }

        #endregion

        #region Constructors
        private xContact()
        {
            MarkAsChild();

            bReadOnly = false;
            this.RootObjectType = RootObjectTypes.Nothing;
            this.RootObjectID = Guid.Empty;
            mID = Guid.NewGuid();
			mContactPhones = xContactPhones.NewItems();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

	    #endregion

        #region Overrides


        public override string ToString()
        {
            return "Contact" + mID.ToString();
        }

        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;

            xContact c = (xContact)obj;
            return (mID == c.ID);
        }

        public override int GetHashCode()
        {
            return ("Contact" + mID.ToString()).GetHashCode();
        }

        #endregion

        #region Implementation of ISearchable
        public static SearchResult GetSearchResult(Guid ID, String[] searchTerms)
        {
            SearchResult sr = new SearchResult();
            return sr;
        }
        #endregion

		#region Factory Methods

        internal static xContact NewItem(RootObjectTypes RootObjectType, Guid RootObjectID)
        {
            //test security here cause no other way
            if (AyaBizUtils.Right(RootObjectType) > (byte)SecurityLevelTypes.ReadOnly)
            {
                xContact obj = new xContact();
                obj.RootObjectID = RootObjectID;
                obj.RootObjectType = RootObjectType;
                return obj;
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.xContact")));
            }
        }

        internal static xContact GetItem(SafeDataReader dr, RootObjectTypes RootObjectType)
        {
            //test security here cause no other way
            if (AyaBizUtils.Right(RootObjectType) > (byte)SecurityLevelTypes.NoAccess)
            {
                xContact obj = new xContact();
                obj.Fetch(dr, RootObjectType);
                return obj;
            }
            else
            {
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.xContact")));
            }
        }

		#endregion

        #region Data Access

        internal void Update(Guid RootObjectID, RootObjectTypes RootObjectType, IDbTransaction tr)
        {

            //update child objects even if no changes on the this object being saved
            if (!this.IsNew)
            {
                this.mContactPhones.Update(this, tr); 
            }

            //is it dirty?
            if (!this.IsDirty)
                return;
            //check for out of date before other ops
            if (!IsNew)
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, this.mID, "ACONTACT", tr);
            //If it's marked for deletion then delete it and return
            if (this.IsDeleted)
            {
                if (!IsNew) //not new so it's in the database already and needs to be deleted, if it is new then just forget it not in db yet
                {
                    //Here's where to remove any depdent children items, any tls objects and shared gzrc items for the children of this
                    DeleteItems(this.mID, tr);
                }
                base.MarkNew();//so it can be reused?
                return;
            }//if Delete
            System.DateTime dtutcnow = DBUtil.CurrentWorkingDateTime;
            //not dirty and not deleted then must be an object modified, created,
            if (mDescription == "")
                mDescription = null;

            //If it's new it needs to be added so, cool
            DBCommandWrapper cmd = null;
            if (IsNew)
            {
                //Insert this  new one and it's children if any
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aContact (aRootObjectID,aRootObjectType, aPrimaryContact, aID, aEmailAddress, aContactTitleID, aFirstName, aLastName, aJobTitle, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@RootObjectID,@RootObjectType,@PrimaryContact,@ID,@EmailAddress,@ContactTitleID, @FirstName,@LastName,@JobTitle,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL("UPDATE aContact SET aRootObjectID=@RootObjectID, aRootObjectType=@RootObjectType, aPrimaryContact=@PrimaryContact, aID=@ID, aEmailAddress=@EmailAddress, aContactTitleID=@ContactTitleID, aFirstName=@FirstName, aLastName=@LastName, aJobTitle=@JobTitle, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
            cmd.AddInParameter("@RootObjectType", DbType.Int16, (int)RootObjectType);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));//always update created to keep consistent with modified, won't hurt .time
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtutcnow));
            cmd.AddInParameter("@ContactTitleID", DbType.Guid, mContactTitleID);
            cmd.AddInParameter("@EmailAddress", DbType.String, mEmailAddress);
            cmd.AddInParameter("@FirstName", DbType.String, mFirstName);
            cmd.AddInParameter("@JobTitle", DbType.String, mJobTitle);
            cmd.AddInParameter("@LastName", DbType.String, mLastName);
            cmd.AddInParameter("@Description", DbType.String, mDescription);
            cmd.AddInParameter("@PrimaryContact", DbType.Boolean, mPrimaryContact);


            DBUtil.DB.ExecuteNonQuery(cmd, tr);


            //MUST go below here after save completes so KWobjectid is there already for the foriegn key constraint!
            if (IsNew) //PUT THIS BELOW HERE FOR KW ORIGINAL KW objectid foreign key constraint
                this.mContactPhones.Update(this, tr);




            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.Contact, IsNew, AyaBizUtils.Break(false, mEmailAddress, mFirstName, mJobTitle, mLastName, mDescription));

            //mark old
            this.MarkOld();
            this.mModified.Date = dtutcnow;
        }//update

        /// <summary>
        /// Fetch from database, called by GetItem Factory method and internally
        /// </summary>
        /// <param name="dr">open dr at correct record</param>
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
			
            //Children
            mContactPhones = xContactPhones.GetItems(this);

            //READONLY?
            //security setting for object
            //set readonly based on global security setting
            bReadOnly = (AyaBizUtils.Right(RootObjectType) < (byte)SecurityLevelTypes.ReadWrite);
            //mark old since we just got this from the database
            base.MarkOld();
        }

        #endregion

        #region Common

        /// <summary>
        /// Delete this item and children items
        /// </summary>
        /// <param name="ContactID"></param>
        internal static void DeleteItems(Guid ContactID, IDbTransaction transaction)
        {

            //Mop up any childrens items here
            xContactPhones.DeleteItems(ContactID, transaction);


            //Removing this item, so it's keywords must be removed, keep this here after any children are removed so their keywords are removed also
            DBUtil.RemoveKeywords(transaction, RootObjectTypes.Contact, ContactID);//safe even if no object existed already

            //lastly remove this stuff
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aContact WHERE aID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, ContactID);
            DBUtil.DB.ExecuteNonQuery(cmd, transaction);

        }//DeleteItems
        #endregion

    }//eoc
}//eons
