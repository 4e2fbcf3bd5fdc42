/*
 * Defines a CSLA business object for one vendor record: name, type, contact details, notes,
 * account number and ten custom text fields, plus two owned Address children and an AssignedDocs
 * collection. Instances come only from the static factories. These check the current user's right
 * on "Object.Vendor", then either build a fresh object or go through DataPortal.Fetch, which loads
 * the aVendor row with its address and document rows. Property setters honour a per-object
 * read-only flag, record length and required rules in BrokenRules, and mark the object dirty.
 * Saving runs DataPortal_Update, which inserts, updates or deletes the row with its children and
 * keyword index inside one transaction. A static search helper builds ranked search text from the
 * stored row and its addresses.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Marked serializable because CSLA business objects and their criteria are passed through the
	/// DataPortal.
	/// </summary>
	[Serializable()]
	public class Vendor : BusinessBase
	{		
		//membervars    
		private bool bReadOnly; 		
		private Guid mID;
		/// <summary>
		/// Created is stamped with DBUtil.CurrentWorkingDateTime in the constructor. Modified stays
		/// an empty SmartDate on a new object and is replaced by the save timestamp after each
		/// successful update; that value is what CheckSafeToUpdate receives on the next save.
		/// </summary>
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		/// <summary>
		/// Both IDs are empty on a new object and are only filled from the database on fetch; saves
		/// write the current user, or the administrator, straight to the columns.
		/// </summary>
		private Guid mCreator;
		private Guid mModifier;
		private string mName;
		/// <summary>
		/// The two addresses and the document list are created in NewItem or loaded in
		/// DataPortal_Fetch. IsValid, IsDirty and DataPortal_Update all dereference them.
		/// </summary>
		private AssignedDocs mDocs;
		private Address mGoToAddress;
		private Address mMailToAddress;
		/// <summary>
		/// The text fields start as empty strings rather than null, so a new object's values can be
		/// compared, measured and saved as they are.
		/// </summary>
		private string mWebAddress = "";
		private VendorTypes mVendorType;
		private string mNotes = "";
		private string mContactNotes = "";
		private string mAccountNumber = "";
		private string mCustom1 = "";
		private string mCustom2 = "";
		private string mCustom3 = "";
		private string mCustom4 = "";
		private string mCustom5 = "";
		private string mCustom6 = "";
		private string mCustom7 = "";
		private string mCustom8 = "";
		private string mCustom9 = "";
		private string mCustom0 = "";
		private string mContact = "";
		private string mPhone1 = "";
		private string mPhone2 = "";
		private string mPhone3 = "";
		private string mPhone4 = "";
		private string mPhone5 = "";
		private string mEmail = "";
		//constructor   	
		private Vendor()
		{			
			bReadOnly = false;
			mID = Guid.NewGuid();
			Name = "";
			Active = true;
			// Type and dates are written to the fields directly, so they raise no rules and no
			// dirty mark of their own.
			mVendorType = VendorTypes.Wholesaler;
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
		}

        /// <summary>
        /// A change only marks the object dirty; no rule is asserted. DataPortal_Update saves the
        /// value as a 16-bit integer.
        /// </summary>
        public VendorTypes VendorType
        {
            get { return this.mVendorType; }
            set
            {

                if (this.mVendorType != value)
                {
                    this.mVendorType = value;
                    MarkDirty();
                }


            }
        }
		/// <summary>
		/// Maps the current type to its localized label through LocalizedTextTable. Any type not
		/// listed, including an unexpected integer read from the database, yields an empty string.
		/// </summary>
		public string VendorTypeString
		{
			get
			{
				switch (this.mVendorType)
				{
					case VendorTypes.Manufacturer:
						return LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.VendorType.Manufacturer");
					case VendorTypes.Wholesaler:
						return LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.VendorType.Wholesaler");
					case VendorTypes.SubContractor:
						return LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.VendorType.SubContractor");
					case VendorTypes.ThirdPartyRepair:
						return LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.VendorType.ThirdPartyRepair");
					case VendorTypes.Shipper:
						return LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.VendorType.Shipper");
					default:
						return "";
				}
			}
		}
		/// <summary>
		/// Follows the setter pattern shared by the text fields. It throws when read-only;
		/// otherwise, only when the value differs, it assigns, re-evaluates the 255-character rule
		/// and marks dirty. Setting an equal value does nothing. The value must not be null, since
		/// its Length is read. GetIDFromAccountNumber searches on the same column.
		/// </summary>
		public string AccountNumber
		{
			get { return this.mAccountNumber; }
			set
			{
				if (bReadOnly)
					ThrowSetError();

				if (this.mAccountNumber != value)
				{
					mAccountNumber = value;
					// BrokenRules.Assert marks the named rule broken when the last argument is
					// true and clears it when false. For example, a 256-character number breaks
					// AccountNumberLength, and a later 255-character value clears it again.
					BrokenRules.Assert("AccountNumberLength", "Error.Object.FieldLengthExceeded255,Vendor.Label.AccountNumber", "AccountNumber",mAccountNumber.Length>255);
					MarkDirty();
				}
			}
		}


	#region Properties		
		/// <summary>
		/// A new object gets Guid.NewGuid() and a fetched one takes aID. The address children,
		/// saves, Equals and the MRU list all key on this value.
		/// </summary>
		public Guid ID
		{get { return this.mID; }}

		/// <summary>
		/// Both dates are exposed as SmartDate text; Modified on an unsaved vendor is an empty
		/// SmartDate and shows as such.
		/// </summary>
		public string Created
		{get { return this.mCreated.ToString(); }}
		public string Modified
		{get { return this.mModified.ToString(); }}
		public Guid Creator
		{get { return this.mCreator; }}
		public Guid Modifier
		{get { return this.mModifier; }}

        /// <summary>
        /// Carries two rules: NameRequired for an empty string and NameLength above 255 characters.
        /// Both are re-asserted on every change, so a rule broken earlier clears as soon as a valid
        /// name arrives. GetIDFromName and Exists look vendors up by this value.
        /// </summary>
        public string Name
        {
            get { return this.mName; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (this.mName != value)
                {
                    this.mName = value;
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Vendor.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Vendor.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }


            }
        }

		/// <summary>
		/// A plain flag with the read-only guard and dirty marking but no rules.
		/// </summary>
		public bool Active
		{
			get { return this.mActive; }
			set
			{
				if (bReadOnly)
					ThrowSetError();

				if (this.mActive != value)
				{
					this.mActive = value;
					MarkDirty();
				}


			}
		}

		/// <summary>
		/// The addresses have no setters; callers edit the child Address objects in place. Their
		/// own dirty and valid state feed into this object's IsDirty and IsValid.
		/// </summary>
		public Address GoToAddress
		{
			get { return this.mGoToAddress; }
		}

		public Address MailToAddress
		{
			get { return this.mMailToAddress; }
		}

        /// <summary>
        /// Limited to 255 characters; its rule message uses a Common label key rather than a Vendor
        /// one.
        /// </summary>
        public string WebAddress
        {
            get { return this.mWebAddress; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (this.mWebAddress != value)
                {
                    this.mWebAddress = value;
                    BrokenRules.Assert("WebAddressLength", "Error.Object.FieldLengthExceeded255,Common.Label.WebAddress", "WebAddress", value.Length > 255);

                    MarkDirty();
                }


            }
        }

        /// <summary>
        /// Has no length rule and is saved as a large string parameter.
        /// </summary>
        public string Notes
        {
            get { return this.mNotes; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();

                if (this.mNotes != value)
                {
                    this.mNotes = value;
                    MarkDirty();
                }


            }
        }

        /// <summary>
        /// Read-only reference to the document list; changes made inside it are saved by
        /// DataPortal_Update through mDocs.Update.
        /// </summary>
        public AssignedDocs Docs
        {
            get { return this.mDocs; }
        }

		/// <summary>
		/// Limited to 500 characters, unlike the 255-character limit on the phone and email fields
		/// below.
		/// </summary>
		public string Contact
		{
			get { return mContact; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				if (mContact != value)
				{
					mContact = value;
					BrokenRules.Assert("ContactLength", "Error.Object.FieldLengthExceeded500,Vendor.Label.Contact", "Contact", mContact.Length > 500);
					MarkDirty();
				}

			}
		}

        /// <summary>
        /// Phone1 to Phone5 and Email share one pattern with a 255-character rule each. The rule
        /// names differ per field, so each field's broken state is tracked on its own.
        /// </summary>
        public string Phone1
        {
            get { return mPhone1; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mPhone1 != value)
                {
                    mPhone1 = value;
                    BrokenRules.Assert("Phone1Length", "Error.Object.FieldLengthExceeded255,Vendor.Label.Phone1", "Phone1", mPhone1.Length > 255);
                    MarkDirty();
                }

            }
        }

        public string Phone2
        {
            get { return mPhone2; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mPhone2 != value)
                {
                    mPhone2 = value;
                    BrokenRules.Assert("Phone2Length", "Error.Object.FieldLengthExceeded255,Vendor.Label.Phone2", "Phone2", mPhone2.Length > 255);
                    MarkDirty();
                }

            }
        }

        public string Phone3
        {
            get { return mPhone3; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mPhone3 != value)
                {
                    mPhone3 = value;
                    BrokenRules.Assert("Phone3Length", "Error.Object.FieldLengthExceeded255,Vendor.Label.Phone3", "Phone3", mPhone3.Length > 255);
                    MarkDirty();
                }

            }
        }

        public string Phone4
        {
            get { return mPhone4; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mPhone4 != value)
                {
                    mPhone4 = value;
                    BrokenRules.Assert("Phone4Length", "Error.Object.FieldLengthExceeded255,Vendor.Label.Phone4", "Phone4", mPhone4.Length > 255);
                    MarkDirty();
                }

            }
        }

        public string Phone5
        {
            get { return mPhone5; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mPhone5 != value)
                {
                    mPhone5 = value;
                    BrokenRules.Assert("Phone5Length", "Error.Object.FieldLengthExceeded255,Vendor.Label.Phone5", "Phone5", mPhone5.Length > 255);
                    MarkDirty();
                }

            }
        }

        public string Email
        {
            get { return mEmail; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mEmail != value)
                {
                    mEmail = value;
                    BrokenRules.Assert("EmailLength", "Error.Object.FieldLengthExceeded255,Vendor.Label.Email", "Email", mEmail.Length > 255);
                    MarkDirty();
                }

            }
        }

        /// <summary>
        /// Has no length rule, like Notes, and is saved as a large string parameter.
        /// </summary>
        public string ContactNotes
        {
            get { return mContactNotes; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mContactNotes != value)
                {
                    mContactNotes = value;
                    MarkDirty();
                }

            }
        }

        /// <summary>
        /// Custom1 to Custom9 and Custom0 each carry their own 500-character rule and are saved as
        /// large string parameters.
        /// </summary>
        public string Custom1
        {
            get { return mCustom1; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom1 != value)
                {
                    mCustom1 = value;
                    BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom1", "Custom1", mCustom1.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom2
        {
            get { return mCustom2; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom2 != value)
                {
                    mCustom2 = value;
                    BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom2", "Custom2", mCustom2.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom3
        {
            get { return mCustom3; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom3 != value)
                {
                    mCustom3 = value;
                    BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom3", "Custom3", mCustom3.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom4
        {
            get { return mCustom4; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom4 != value)
                {
                    mCustom4 = value;
                    BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom4", "Custom4", mCustom4.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom5
        {
            get { return mCustom5; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom5 != value)
                {
                    mCustom5 = value;
                    BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom5", "Custom5", mCustom5.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom6
        {
            get { return mCustom6; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom6 != value)
                {
                    mCustom6 = value;
                    BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom6", "Custom6", mCustom6.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom7
        {
            get { return mCustom7; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom7 != value)
                {
                    mCustom7 = value;
                    BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom7", "Custom7", mCustom7.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom8
        {
            get { return mCustom8; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom8 != value)
                {
                    mCustom8 = value;
                    BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom8", "Custom8", mCustom8.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom9
        {
            get { return mCustom9; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom9 != value)
                {
                    mCustom9 = value;
                    BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom9", "Custom9", mCustom9.Length > 500);
                    MarkDirty();
                }

            }
        }

        public string Custom0
        {
            get { return mCustom0; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mCustom0 != value)
                {
                    mCustom0 = value;
                    BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Vendor.Label.Custom0", "Custom0", mCustom0.Length > 500);
                    MarkDirty();
                }

            }
        }

        /// <summary>
        /// Returns formatted contact info for the primary contact
        /// </summary>
        public string GetPrimaryContactDefaultContactInfo()
        {
            // Covers the five phones and then the email, in that order. For each it hands
            // AyaBizUtils.SS the localized label plus ": ", the value and a CRLF, so SS decides
            // what an empty value contributes. The contact name is not part of the text.
            System.Text.StringBuilder tmpContact = new System.Text.StringBuilder();

            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Phone1") + ": ", this.Phone1, "\r\n"));
            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Phone2") + ": ", this.Phone2, "\r\n"));
            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Phone3") + ": ", this.Phone3, "\r\n"));
            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Phone4") + ": ", this.Phone4, "\r\n"));
            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Phone5") + ": ", this.Phone5, "\r\n"));
            tmpContact.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Vendor.Label.Email") + ": ", this.Email, "\r\n"));

            return tmpContact.ToString();

        }

        //lazy load flag
        private bool? bCanWiki=null;
        /// <summary>
        /// Can have wiki pages
        /// </summary>
        public bool CanWiki
        {
            // The first read asks WikiPage.ShowWikiLink for this vendor's ID and caches the answer
            // in the nullable field. Later reads return the cached value without asking again, so
            // the answer stays fixed for the object's lifetime.
            get
            {
                //lazy load check to see if this item is used in wiki as already
                if (bCanWiki == null)
                    bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.Vendor, mID);

                return (bool)bCanWiki;
            }
        }

    #endregion //Properties			

    #region Private Utils
		
		/// <summary>
		/// The message formats the localized not-authorized-to-change text with the localized
		/// object name. Setters call this before changing any field, so a rejected set leaves the
		/// object as it was.
		/// </summary>
		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Vendor")));
		}

	#endregion Private Utils

	#region ToString, Equals, GetHashCode

		/// <summary>
		/// Gives "Vendor" followed directly by the GUID text, with no separator.
		/// </summary>
		public override string ToString()
		{			
			return "Vendor" + mID.ToString();
		}
		/// <summary>
		/// Two instances are equal when both are exactly of type Vendor and share mID, whatever
		/// their other fields hold. A freshly fetched copy therefore equals an edited one.
		/// GetHashCode hashes the same ID-based string, so equal objects get equal hashes.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null || this.GetType() != obj.GetType())
			{return false;}

			Vendor obj2 = (Vendor)obj;
			return (this.mID == obj2.mID);
		}
		public override int GetHashCode()
		{return ("Vendor" + mID.ToString()).GetHashCode();}
	#endregion
	
	#region SearchResult
		/// <summary>
		/// A caller whose right is below ReadOnly gets an empty SearchResult rather than an
		/// exception. Otherwise the method reads the vendor row and joins its text columns with
		/// single spaces. It then appends every address row whose root ID matches, and
		/// ExtractAndRank scores the trimmed text against the search terms.
		/// </summary>
		public static SearchResult GetSearchResult(Guid ID, System.String[] searchTerms)
		{
			if (AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadOnly)
				return new SearchResult();
		
			//Create a Rank object and return it		
			SearchResult sr = new SearchResult();			
			System.Text.StringBuilder searchstring = new System.Text.StringBuilder();			
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT aCreated, aModified, aCreator, aModifier, aName, aContactNotes,aContact,aPhone1,aPhone2,aPhone3,aPhone4,aPhone5,aEmail,  aWebAddress, aNotes, AACCOUNTNUMBER, aCustom1, aCustom2,  aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8,  aCustom9, aCustom0 FROM aVendor WHERE (aID = @ID)", ID))
            {
                // A missing vendor row also yields an empty SearchResult, with no rank or extract.
                if (!dr.Read())
                {
                    return new SearchResult();
                }
                // The name serves as the result's description and also leads the search text.
                sr.Description = dr.GetString("aName");
                searchstring.Append(sr.Description);
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aWebAddress"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("AACCOUNTNUMBER"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aNotes"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aContactNotes"));
                
                //v 6.0 contacts 
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aContact"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aPhone1"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aPhone2"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aPhone3"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aPhone4"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aPhone5"));
                searchstring.Append(" ");                
                searchstring.Append(dr.GetString("aEmail"));
                searchstring.Append(" ");
                //custom
                searchstring.Append(dr.GetString("aCustom0"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom1"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom2"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom3"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom4"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom5"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom6"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom7"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom8"));
                searchstring.Append(" ");
                searchstring.Append(dr.GetString("aCustom9"));
                // Dates are converted to local time as in DataPortal_Fetch; the creator and
                // modifier IDs are copied unchanged.
                sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sr.Creator = dr.GetGuid("aCreator");
                sr.Modifier = dr.GetGuid("aModifier");
            }
            //add regular info as search text
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT adeliveryaddress, acity, astateprov, acountrycode, acountry, apostal from aaddress  where arootobjectid=@ID ", ID))
            {
                // This query has no address type filter, so every address row for the ID adds its
                // six fields. With no rows, the text simply ends after Custom9.
                while (dr.Read())
                {
                    //add the fields into the stringbuilder for searching
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("adeliveryaddress"));
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("acity"));
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("astateprov"));
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("acountrycode"));
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("acountry"));
                    searchstring.Append(" ");
                    searchstring.Append(dr.GetString("apostal"));
                }
            }

			ExtractAndRank ear = new ExtractAndRank();
			// Trim strips only the ends, so empty columns inside still leave runs of spaces; for
			// example, name "Acme" with an empty web address gives "Acme" followed by two spaces
			// before the account number.
			ear.Process(searchstring.ToString().Trim(), searchTerms);
			sr.Extract = ear.Extract;
			sr.Rank = ear.Ranking;
			//Container information
			sr.AncestorRootObjectID = ID;
			sr.AncestorRootObjectType = RootObjectTypes.Vendor;			
			return sr;
		
		}
		#endregion

		#region Factory Methods
		/// <summary>
		/// Requires a right strictly above ReadOnly. Both addresses are created, typed Physical and
		/// Postal, and tied to the new vendor's ID and root type before the object is returned with
		/// an empty document list.
		/// </summary>
		public static Vendor NewItem()
		{			
			if (AyaBizUtils.Right("Object.Vendor") > (int)SecurityLevelTypes.ReadOnly)
			{
				Vendor myObj = new Vendor();				
				//add address children
				myObj.mGoToAddress = Address.NewItem();
				myObj.mGoToAddress.AddressType = AddressTypes.Physical;
				myObj.mGoToAddress.RootObjectID = myObj.mID;
				myObj.mGoToAddress.RootObjectType = RootObjectTypes.Vendor;
				myObj.mMailToAddress = Address.NewItem();
				myObj.mMailToAddress.AddressType = AddressTypes.Postal;
				myObj.mMailToAddress.RootObjectID = myObj.mID;
				myObj.mMailToAddress.RootObjectType = RootObjectTypes.Vendor;
				myObj.mDocs = AssignedDocs.NewItems();
				return myObj;
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Vendor")));
			}
		}


		/// <summary>
		/// GetItem records the fetch in the MRU list and GetItemNoMRU does not; both go through
		/// GetItemMRU.
		/// </summary>
		public static Vendor GetItem(Guid _ID)
		{
			return Vendor.GetItemMRU(_ID, true);
		}
		public static Vendor GetItemNoMRU(Guid _ID)
		{
			return Vendor.GetItemMRU(_ID, false);
		}
		/// <summary>
		/// AyaBizUtils.NewObjectGuid is treated as a request for a new vendor, so that ID falls
		/// under the create right checked in NewItem rather than the retrieve right below. Any
		/// other ID needs a right above NoAccess and is loaded through DataPortal.Fetch, which runs
		/// DataPortal_Fetch.
		/// </summary>
		public static Vendor GetItemMRU(Guid _ID, bool TrackMRU)
		{
			//If requesting a new item, call newitem and return
			if (_ID == AyaBizUtils.NewObjectGuid)
			{
				return Vendor.NewItem();
			}
					
			if (AyaBizUtils.Right("Object.Vendor") > (int)SecurityLevelTypes.NoAccess)
			{							
				return (Vendor)DataPortal.Fetch(new Criteria(_ID, TrackMRU));			
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Vendor")));
			}				
		}


		/// <summary>
		/// Needs a right strictly above ReadWrite. DataPortal_Delete reads only the ID from the
		/// criteria, so the TrackMRU value passed here has no effect.
		/// </summary>
		public static void DeleteItem(Guid _ID)
		{						
			if (AyaBizUtils.Right("Object.Vendor") > (int)SecurityLevelTypes.ReadWrite)
			{			
				DataPortal.Delete(new Criteria(_ID, true));
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Vendor")));
			}
			
		}




		#endregion

		#region Business Methods					
			
		/// <summary>
		/// Delegates to VendorExistanceChecker with both the ID and the name.
		/// </summary>
		public static bool Exists(Guid ID, string Name)
		{
			return VendorExistanceChecker.VendorExists(ID, Name);
		}
		
		/// <summary>
		/// Looks up aID through GuidFetcher by the value in the ANAME column; the account number
		/// variant below works the same way on AACCOUNTNUMBER.
		/// </summary>
		public static Guid GetIDFromName(string Name)
		{
			return GuidFetcher.GetItem("AVENDOR", "ANAME", Name);
		}
		
		public static Guid GetIDFromAccountNumber(string AccountNumber)
		{
			return GuidFetcher.GetItem("AVENDOR", "AACCOUNTNUMBER", AccountNumber);
		}
		
		//end business methods
    #endregion	
    #region Data Access
    #region Data Structures
		[Serializable()]
		private class Criteria
		{   
			/// <summary>
			/// Carries the ID and whether a successful fetch should be added to the MRU list.
			/// </summary>
			public Guid ID;
			public bool TrackMRU;
			public Criteria(Guid _ID, bool _TrackMRU)
			{
				this.ID = _ID;
				this.TrackMRU = _TrackMRU;
			}
		}
    #endregion
    #region Data Access - Fetch
		/// <summary>
		/// bReadOnly is cleared first because Active, Name, WebAddress, Notes and ContactNotes are
		/// assigned through their setters, which would otherwise throw on a read-only instance.
		/// Those setters also re-run their rules, so a stored name over 255 characters arrives as a
		/// broken rule. They mark the object dirty as well, which the MarkOld call near the end of
		/// the method resets, so it must stay after them. The read-only flag is then set from the
		/// user's right last.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{		
			bReadOnly = false; 
			Criteria crit = (Criteria)Criteria;
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aVendor WHERE aID=@ID;", crit.ID))
            {
                if (!dr.Read())
                {
                    // Reached when no vendor row has the requested ID; the reads below assume a
                    // row is present.
                    DBUtil.ThrowFetchError("Vendor ID: " + crit.ID.ToString());
                }
                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                // The custom, contact, phone, email and account fields are set on the fields
                // directly, so none of their rules run on load.
                mCustom1 = dr.GetString("aCustom1");
                mCustom2 = dr.GetString("aCustom2");
                mCustom3 = dr.GetString("aCustom3");
                mCustom4 = dr.GetString("aCustom4");
                mCustom5 = dr.GetString("aCustom5");
                mCustom6 = dr.GetString("aCustom6");
                mCustom7 = dr.GetString("aCustom7");
                mCustom8 = dr.GetString("aCustom8");
                mCustom9 = dr.GetString("aCustom9");
                mCustom0 = dr.GetString("aCustom0");

                //Value properties				
                this.Active = dr.GetBoolean("AACTIVE");
                this.Name = dr.GetString("aName");
                this.WebAddress = dr.GetString("aWebAddress");
                this.Notes = dr.GetString("aNotes");
                this.ContactNotes = dr.GetString("aContactNotes");
                //6.0 contacts
                mContact = dr.GetString("aContact");
                mPhone1 = dr.GetString("aPhone1");
                mPhone2 = dr.GetString("aPhone2");
                mPhone3 = dr.GetString("aPhone3");
                mPhone4 = dr.GetString("aPhone4");
                mPhone5 = dr.GetString("aPhone5");
                mEmail = dr.GetString("aEmail");
                mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                
                // Read as a 16-bit integer and cast straight to the enum.
                mVendorType = (VendorTypes)dr.GetInt16("aVendorType");
                
            }            
			//Get GoToAddress			
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=4 AND AADDRESSTYPE=2", crit.ID))
            {
                if (dr.Read())
                {
                    mGoToAddress = Address.GetItem(dr);
                }
            }

			//Get PostalAddress
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=4 AND AADDRESSTYPE=1", crit.ID))
            {
                if (dr.Read())
                {
                    mMailToAddress = Address.GetItem(dr);
                }
            }

			//Get assigned docs
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=4);", crit.ID))
            {
                // AssignedDocs.GetItems reads the matching document rows from this reader.
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Vendor, RootObjectTypes.Vendor);
            }

			//set state to 'old' since we just created a valid object from existing data
			MarkOld();

			//MRU track the get and return object
			if (crit.TrackMRU == true && AyaBizUtils.AllowAutomaticMRUOnUpdate == true)
				AyaBizUtils.MRU.Add(RootObjectTypes.Vendor, crit.ID);

			//Update security settings for current user
			bReadOnly = (AyaBizUtils.Right("Object.Vendor") < (int)SecurityLevelTypes.ReadWrite);
		}
    #endregion
    #region Data Access - Insert / Update
		/// <summary>
		/// CSLA calls this on save. An object that is not new first passes its held modified date,
		/// ID and table name to CheckSafeToUpdate, and this check also runs when the object is
		/// marked deleted.
		/// </summary>
		protected override void DataPortal_Update()
		{
			if (!base.IsNew)
			DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aVendor");

			//Create command
			DBCommandWrapper cmd = null;

			// Keywords, documents, addresses and then the vendor row are removed in one
			// transaction; any failure rolls all of them back and rethrows. A deleted object that
			// was never saved skips the database. MarkNew then lets a later save insert it again.
			if (base.IsDeleted)
			{
				//Only delete if its in the db
				if (!base.IsNew)
				{
					//OBJECT
					cmd = DBUtil.GetCommandFromSQL("DELETE FROM aVendor WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid, mID);                    
					//ADDRESS (uses the same GUID)
					DBCommandWrapper cmdAddress = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
					cmdAddress.AddInParameter("@ID", DbType.Guid, mID);
					using (IDbConnection cn = DBUtil.DB.GetConnection())
					{
						cn.Open();
						IDbTransaction t = cn.BeginTransaction();
						try
						{
							DBUtil.RemoveKeywords(t, RootObjectTypes.Vendor, mID);
							DBUtil.RemoveDocs(t, RootObjectTypes.Vendor, mID);
							DBUtil.DB.ExecuteNonQuery(cmdAddress, t);
							DBUtil.DB.ExecuteNonQuery(cmd, t);
							t.Commit();
						}
						catch
						{
							t.Rollback();
							throw;
						}
						finally
						{
							cn.Close();
						}
					}
				}
				//Mark as new in case they save after deleting
				base.MarkNew();
				return;
			}
			// A single timestamp is written to the row as the modified value and, after commit,
			// becomes the new mModified, so the stored and in-memory dates agree.
			DateTime timestamp = DBUtil.CurrentWorkingDateTime;
			// An insert writes the current user as both creator and modifier. An update writes
			// only the modifier and modified date and leaves the creation columns as stored.
			if (base.IsNew)
			{
				//INSERT new object				
				cmd = DBUtil.GetCommandFromSQL(
				"INSERT INTO aVendor (aID, AACTIVE, aName, aWebAddress, aVendorType, aNotes, aContactNotes, aContact, aPhone1, aPhone2, aPhone3, aPhone4, aPhone5, aEmail, AACCOUNTNUMBER, aCreated, aModified,aCreator,aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0) VALUES (@ID,@Active,@Name,@WebAddress,@VendorType,@Notes, @ContactNotes, @Contact, @Phone1, @Phone2, @Phone3, @Phone4, @Phone5, @Email, @AccountNumber,@Created,@Modified,@CurrentUserID,@CurrentUserID, @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0)");
			}
			else
			{
				//UPDATE object
				cmd = DBUtil.GetCommandFromSQL(
					"UPDATE aVendor SET aID=@ID, AACTIVE=@Active, aName=@Name, aWebAddress=@WebAddress, aVendorType=@VendorType, aNotes=@Notes, AACCOUNTNUMBER=@AccountNumber, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0, aContactNotes=@ContactNotes, aContact=@Contact, aPhone1=@Phone1, aPhone2=@Phone2, aPhone3=@Phone3, aPhone4=@Phone4, aPhone5=@Phone5, aEmail=@Email WHERE aID=@ID");
			}
			//Parameters
			cmd.AddInParameter("@ID", DbType.Guid, mID);
			cmd.AddInParameter("@Active", DbType.Boolean, mActive);
			cmd.AddLargeStringInParameter("@Notes", mNotes);
			cmd.AddInParameter("@Name", DbType.String, mName);	
			cmd.AddInParameter("@WebAddress", DbType.String, mWebAddress);
			cmd.AddInParameter("@AccountNumber", DbType.String, mAccountNumber);
			cmd.AddInParameter("@VendorType", DbType.Int16, (int)mVendorType);			
			cmd.AddLargeStringInParameter("@ContactNotes", mContactNotes);
			cmd.AddInParameter("@Contact", DbType.String, mContact);
            cmd.AddInParameter("@Phone1", DbType.String, mPhone1);
            cmd.AddInParameter("@Phone2", DbType.String, mPhone2);
            cmd.AddInParameter("@Phone3", DbType.String, mPhone3);
            cmd.AddInParameter("@Phone4", DbType.String, mPhone4);
            cmd.AddInParameter("@Phone5", DbType.String, mPhone5);
            cmd.AddInParameter("@Email", DbType.String, mEmail);
            // When no current user ID is set, the administrator's ID is written in its place.
            if (this.CurrentUserID != Guid.Empty)
				cmd.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
			else
				cmd.AddInParameter("@CurrentUserID", DbType.Guid, User.AdministratorID);

			// Created is converted to UTC and passed as its SmartDate DBValue; Modified is the
			// fresh timestamp converted to UTC.
			cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
			cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(timestamp));

			cmd.AddLargeStringInParameter("@Custom1", mCustom1);
			cmd.AddLargeStringInParameter("@Custom2", mCustom2);
			cmd.AddLargeStringInParameter("@Custom3", mCustom3);
			cmd.AddLargeStringInParameter("@Custom4", mCustom4);
			cmd.AddLargeStringInParameter("@Custom5", mCustom5);
			cmd.AddLargeStringInParameter("@Custom6", mCustom6);
			cmd.AddLargeStringInParameter("@Custom7", mCustom7);
			cmd.AddLargeStringInParameter("@Custom8", mCustom8);
			cmd.AddLargeStringInParameter("@Custom9", mCustom9);
			cmd.AddLargeStringInParameter("@Custom0", mCustom0);

			// The vendor row, both addresses, the document list and the keyword index are written
			// in one transaction, so a failure in any of them rolls back the rest and rethrows.
			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction t = cn.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmd, t);
					//update addresses
					mGoToAddress.Update(RootObjectTypes.Vendor, mID, AddressTypes.Physical, t);
					mMailToAddress.Update(RootObjectTypes.Vendor, mID, AddressTypes.Postal, t);					
					mDocs.Update(t);
					
					// IsNew is passed before MarkOld runs, so ProcessKeywords still knows whether
					// this save was an insert. The keyword text covers all text fields plus both
					// full addresses.
					DBUtil.ProcessKeywords(t, mID, RootObjectTypes.Vendor, IsNew, AyaBizUtils.Break(false, mAccountNumber, mGoToAddress.FullAddress, mMailToAddress.FullAddress, 
						mName, mNotes, mContactNotes, mWebAddress,
						mContact, mPhone1, mPhone2, mPhone3, mPhone4, mPhone5, mEmail,
						mCustom1, mCustom2, mCustom3, mCustom4, mCustom5,
						mCustom6, mCustom7, mCustom8, mCustom9, mCustom0));
						
					//child objects marked old
					MarkOld();

					t.Commit();

				}
				catch
				{
					t.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}
				
				//update times on this object to match the db, (if its an ineffectual db update, the date never gets updated in db)
				this.mModified.Date = timestamp;
			}
			// Adding to the MRU list on save depends only on the global AllowAutomaticMRUOnUpdate
			// setting.
			if (AyaBizUtils.AllowAutomaticMRUOnUpdate == true)
				AyaBizUtils.MRU.Add(RootObjectTypes.Vendor, mID);
		}
    #endregion
    #region Data Access - Delete
		/// <summary>
		/// Removes keywords, documents, addresses and then the vendor row in one transaction, in
		/// the same order as the deleted branch of DataPortal_Update; any failure rolls back and
		/// rethrows.
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			
			Criteria crit = (Criteria)Criteria;
			DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aVendor WHERE aID = @ID;");
			cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
			
			DBCommandWrapper cmdAddresses = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
			cmdAddresses.AddInParameter("@ID", DbType.Guid, crit.ID);

			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction t = cn.BeginTransaction();
				try
				{
					DBUtil.RemoveKeywords(t, RootObjectTypes.Vendor, crit.ID);					
					DBUtil.RemoveDocs(t, RootObjectTypes.Vendor, crit.ID);					
					DBUtil.DB.ExecuteNonQuery(cmdAddresses, t);
					DBUtil.DB.ExecuteNonQuery(cmd, t);
					t.Commit();
				}
				catch
				{
					t.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}
				
				// Runs only after a successful commit, because a failure rethrows from the catch
				// above.
				AyaBizUtils.MRU.Remove(RootObjectTypes.Vendor, crit.ID);

			}
		}
	
    #endregion
    #region IsValid IsDirty Overrides
		/// <summary>
		/// The vendor is valid only when its own rules and both addresses and the document list are
		/// all valid, so a broken rule in any child makes the whole vendor invalid.
		/// </summary>
		override public bool IsValid 
		{
			get 
			{ 
			    return (base.IsValid && mGoToAddress.IsValid && mMailToAddress.IsValid && mDocs.IsValid); 
            }
		}

		/// <summary>
		/// A change in either address or in the documents makes the vendor dirty even when its own
		/// fields are unchanged; saving then rewrites the vendor row along with the children.
		/// </summary>
		override public bool IsDirty 
		{ 
			get 
			{ 
			    return (base.IsDirty || mGoToAddress.IsDirty || mMailToAddress.IsDirty || mDocs.IsDirty); 
            }
		}
    #endregion
    #endregion //Data Access

	} //END CLASS DEFINITION
} //END NAMESPACE
