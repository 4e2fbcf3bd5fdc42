/*
 * Represents one head-office record as an editable business object: its scalar fields, two owned
 * addresses and a list of assigned documents. Factory methods check a numeric right level before
 * creating, fetching or deleting, and hand work to DataPortal, which calls the DataPortal_Fetch,
 * DataPortal_Update and DataPortal_Delete overrides below. Property setters share one pattern:
 * refuse writes when bReadOnly is set, ignore unchanged values, re-check length or required rules
 * through BrokenRules, then MarkDirty. Saving writes the row, both addresses, the documents and
 * the search keywords inside one transaction, with dates converted to UTC on write and back to
 * local time on read. GetSearchResult builds a ranked search hit straight from the tables without
 * loading the object.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;
using System.Security;
using System.Text ;
using CSLA.Security;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Serializable so DataPortal can move the whole object graph, including the address and
	/// document children, between client and data layer. IsValid and IsDirty are widened to cover
	/// those children.
	/// </summary>
	[Serializable()]
	public class HeadOffice : BusinessBase    {

		////////////////////////////////////////////////////////
		// local vars that don't require special initialization
		////////////////////////////////////////////////////////
		private bool bReadOnly;
		/// <summary>
		/// Fixed by the constructor or by a fetch, and never changed through a property. Equals,
		/// GetHashCode, ToString and every SQL statement key on it.
		/// </summary>
		private Guid mID;
		private string mName;
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator;
		private Guid mModifier;
		private string mWebAddress="";
		private Address mGoToAddress;
		private Address mMailToAddress;
		private string mNotes="";
		private AssignedDocs mDocs;
		private string mAccountNumber="";
		private Guid mClientGroupID;
		private Guid mRegionID;
		private string mContactNotes="";
		private string mCustom1="";
		private string mCustom2="";
		private string mCustom3="";
		private string mCustom4="";
		private string mCustom5="";
		private string mCustom6="";
		private string mCustom7="";
		private string mCustom8="";
		private string mCustom9="";
		private string mCustom0="";
		private string mContact="";
		private string mPhone1="";
		private string mPhone2="";
		private string mPhone3="";
		private string mPhone4="";
		private string mPhone5="";
		private string mEmail="";
		private bool mUsesBanking;
		private Guid mContractID;
		private SmartDate mContractExpires;

		/// <summary>
		/// Nullable so that null means not yet asked; CanWiki fills it on first read and reuses it
		/// after that.
		/// </summary>
		private bool? bCanWiki;



		/// <summary>
		/// Shared by every setter when bReadOnly is true. It formats the localized
		/// not-authorized-to-change message with the localized object name and throws
		/// SecurityException, so the return that follows each call is never reached.
		/// </summary>
		private void ThrowSetError(){throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.HeadOffice")));}
		/// <summary>
		/// Gives the same text that GetHashCode hashes, for example "HeadOffice" followed by the
		/// Guid string.
		/// </summary>
		public override string ToString() {return "HeadOffice" + mID.ToString();}

		#region HeadOffice Specific


		//******************************************
		// Default constructor inits only
		//******************************************
		private HeadOffice()
		{
			// Must be cleared before the Name and Active setters below run, because every setter
			// throws while bReadOnly is true.
			bReadOnly=false;

			//initialize any list or child objects
			mID=System.Guid.NewGuid();
			// Goes through the setter on purpose: mName starts as null, so assigning "" counts as
			// a change, asserts the NameRequired rule as broken and marks the object dirty. A new
			// head office therefore reports invalid until a name is given.
			Name="";
			// Also runs through the setter, so the new object starts dirty even before Name is
			// touched.
			Active=true;
			// Set on the field directly, so the RegionIDRequired rule is not asserted here; the
			// setter only checks it when the value changes.
			mRegionID=Region.DefaultRegionID;
			// Creation stamp in working time; DataPortal_Update converts it to UTC when inserting.
			mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = System.Guid.Empty;
			mModifier = System.Guid.Empty;
			mUsesBanking=false;
			mContractID = System.Guid.Empty;
			mContractExpires = new SmartDate();

	
		}

		#endregion //HeadOffice Specific

		#region HeadOffice Properties


		/// <summary>
		/// Every string setter below follows this shape. A value equal to the current one does
		/// nothing at all: no rule check and no dirty mark.
		/// </summary>
		public string AccountNumber
		{
			get {return mAccountNumber; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mAccountNumber != value)
				{
					mAccountNumber = value;
					// The rule is asserted after the value is stored, so an over-long value is
					// kept but flagged broken. base.IsValid then stays false until a value of 255
					// characters or fewer replaces it. A null value would throw here on
					// value.Length.
					BrokenRules.Assert("AccountNumberLength", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.AccountNumber", "AccountNumber", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public Guid ClientGroupID
		{
			get {return mClientGroupID; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mClientGroupID != value)
				{
					mClientGroupID = value;
					MarkDirty();
				}
			}
		}

		public Guid RegionID
		{
			get {return mRegionID; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mRegionID != value)
				{
					mRegionID = value;
					// Only the empty Guid breaks this rule; any other Guid passes without a
					// lookup.
					BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", (value==Guid.Empty ));
					MarkDirty();
				}
			}
		}

		public System.Guid ID
		{
			get {return mID;}
		}

		/// <summary>
		/// Exposed as text through SmartDate.ToString rather than as a date. Created and Modified
		/// have no setters and change only on fetch or save.
		/// </summary>
		public string Created
		{
			get{return mCreated.ToString();}
		}

		public string Modified
		{
			get{return mModified.ToString();}
		}
		public System.Guid Creator
		{
			get {return mCreator; }
		}

		public System.Guid Modifier
		{
			get {return mModifier; }
		}

		public string Name
		{
			get {return mName; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mName != value)
				{
					mName = value;
					// Two separate rules on one field: length 0 breaks NameRequired and length
					// over 255 breaks NameLength. For example, 300 characters leaves NameLength
					// broken and NameRequired cleared.
					BrokenRules.Assert("NameRequired","Error.Object.RequiredFieldEmpty,HeadOffice.Label.Name" , "Name", (value.Length==0 ));
					BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Name", "Name", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public bool Active
		{
			get {return mActive; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mActive != value)
				{
					mActive = value;
					MarkDirty();
				}
			}
		}

		public GARRATO.GarroNex.BLL.Address GoToAddress {get {return mGoToAddress;}}

		public GARRATO.GarroNex.BLL.Address MailToAddress {get {return mMailToAddress;}}

		public string WebAddress
		{
			get {return mWebAddress; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mWebAddress != value)
				{
					mWebAddress = value;
					BrokenRules.Assert("WebAddressLength", "Error.Object.FieldLengthExceeded255,Common.Label.WebAddress", "WebAddress", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Notes
		{
			get {return mNotes; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mNotes != value)
				{
					mNotes = value;
					MarkDirty();
				}
			}
		}


		/// <summary>
		/// The assigned-document child list. It is saved inside the same transaction as the head
		/// office row.
		/// </summary>
		public GARRATO.GarroNex.BLL.AssignedDocs Docs {get {return mDocs;}}

		public string Contact
		{
			get {return mContact; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mContact != value)
				{
					mContact = value;
					// Contact allows 500 characters where the phone and email fields allow 255.
					// The limit sits in both the check and the message key.
					BrokenRules.Assert("ContactLength", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Contact", "Contact", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Phone1
		{
			get {return mPhone1; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mPhone1 != value)
				{
					mPhone1 = value;
					BrokenRules.Assert("Phone1Length", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Phone1", "Phone1", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Phone2
		{
			get {return mPhone2; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mPhone2 != value)
				{
					mPhone2 = value;
					BrokenRules.Assert("Phone2Length", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Phone2", "Phone2", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Phone3
		{
			get {return mPhone3; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mPhone3 != value)
				{
					mPhone3 = value;
					BrokenRules.Assert("Phone3Length", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Phone3", "Phone3", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Phone4
		{
			get {return mPhone4; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mPhone4 != value)
				{
					mPhone4 = value;
					BrokenRules.Assert("Phone4Length", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Phone4", "Phone4", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Phone5
		{
			get {return mPhone5; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mPhone5 != value)
				{
					mPhone5 = value;
					BrokenRules.Assert("Phone5Length", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Phone5", "Phone5", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string Email
		{
			get {return mEmail; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mEmail != value)
				{
					mEmail = value;
					BrokenRules.Assert("EmailLength", "Error.Object.FieldLengthExceeded255,HeadOffice.Label.Email", "Email", (value.Length > 255));
					MarkDirty();
				}
			}
		}

		public string ContactNotes
		{
			get {return mContactNotes; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mContactNotes != value)
				{
					mContactNotes = value;
					MarkDirty();
				}
			}
		}

		public string Custom1
		{
			get {return mCustom1; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom1 != value)
				{
					mCustom1 = value;
					// The ten custom fields all allow 500 characters. Each is saved with
					// AddLargeStringInParameter and is copied into the search text.
					BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom1", "Custom1", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom2
		{
			get {return mCustom2; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom2 != value)
				{
					mCustom2 = value;
					BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom2", "Custom2", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom3
		{
			get {return mCustom3; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom3 != value)
				{
					mCustom3 = value;
					BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom3", "Custom3", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom4
		{
			get {return mCustom4; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom4 != value)
				{
					mCustom4 = value;
					BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom4", "Custom4", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom5
		{
			get {return mCustom5; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom5 != value)
				{
					mCustom5 = value;
					BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom5", "Custom5", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom6
		{
			get {return mCustom6; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom6 != value)
				{
					mCustom6 = value;
					BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom6", "Custom6", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom7
		{
			get {return mCustom7; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom7 != value)
				{
					mCustom7 = value;
					BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom7", "Custom7", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom8
		{
			get {return mCustom8; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom8 != value)
				{
					mCustom8 = value;
					BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom8", "Custom8", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom9
		{
			get {return mCustom9; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom9 != value)
				{
					mCustom9 = value;
					BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom9", "Custom9", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		public string Custom0
		{
			get {return mCustom0; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mCustom0 != value)
				{
					mCustom0 = value;
					BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,HeadOffice.Label.Custom0", "Custom0", (value.Length > 500));
					MarkDirty();
				}
			}
		}


		public bool UsesBanking
		{
			get {return mUsesBanking; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mUsesBanking != value)
				{
					mUsesBanking = value;
					MarkDirty();
				}
			}
		}

		public Guid ContractID
		{
			get {return mContractID; }
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				if (mContractID != value)
				{
					mContractID = value;
					MarkDirty();
				}
			}
		}

		public object ContractExpires
		{
			// Returns SmartDate.DBValue as object, so callers may get a DateTime or a
			// database-null value instead of a typed date.
			get  {return (object)mContractExpires.DBValue;}
			set 
			{ 		
				if (bReadOnly){ThrowSetError();return;}
				
				/////////////////////////////////////////////////////////////////////////////////
				// marking dirty ONLY if smartdate is not the same as incomming value
				//NOTE: equality test is not an exact match since we're only testing the toLongDateString
				//for dirty test purposes
				/////////////////////////////////////////////////////////////////////////////////

				if (!AyaBizUtils.SmartDateEquals(mContractExpires, value))
				{
					// Assigning DBValue lets the SmartDate parse the incoming object. The object
					// is marked dirty only when the date-level comparison above finds a
					// difference.
					mContractExpires.DBValue=value;
					MarkDirty();
				}

			}
		}

		/// <summary>
		/// Evaluated in this order: no contract gives false, an empty expiry gives true, and
		/// otherwise the expiry must be later than the working time. With expiry 10 June and
		/// working time 9 June it returns true; at 11 June it returns false. After a save, an empty
		/// expiry has been replaced in memory by 1 Jan 2100, so this still reads true.
		/// </summary>
		public Boolean ContractInEffect
		{
			get
			{
				//no contract set
				if(mContractID==Guid.Empty)
					return false;

				//no expiry set, good till done
				if(mContractExpires.IsEmpty)
					return true;

				//contract is in the futuer
				if(mContractExpires.Date>DBUtil.CurrentWorkingDateTime)
					return true;
				
				//not in effect, expired
				return false;
			}
		}

		#endregion //HeadOffice Properties

		#region HeadOffice Methods


		/// <summary>
		/// Builds one block of text, phones 1 to 5 and then email. Each piece passes a localized
		/// label with ": ", the field value and a CRLF to AyaBizUtils.SS, and the results are
		/// appended in that order.
		/// </summary>
		public string GetPrimaryContactDefaultContactInfo()
		{
			StringBuilder sb=new StringBuilder();
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Phone1") + ": ",this.Phone1,"\r\n"));
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Phone2") + ": ",this.Phone2,"\r\n"));
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Phone3") + ": ",this.Phone3,"\r\n"));
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Phone4") + ": ",this.Phone4,"\r\n"));
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Phone5") + ": ",this.Phone5,"\r\n"));
			sb.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("HeadOffice.Label.Email") + ": ",this.Email,"\r\n"));
			return sb.ToString();
		}



		public Boolean CanWiki
		{
			get 
			{
				if (!bCanWiki.HasValue) {
					// Asked once per instance. Later reads return the cached answer even if wiki
					// state changes while the object is held.
					bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.HeadOffice, mID);
				}
				return (Boolean)bCanWiki.Value;
			}
		}


		#endregion //HeadOffice Methods

		#region System.object overrides

		public override bool IsValid
		{
			get
			{
				// Valid only when this object's own rules and both addresses and the document list
				// are valid. All three children are dereferenced, so they must have been set by
				// NewItem or by a fetch.
				return base.IsValid && mGoToAddress.IsValid && mMailToAddress.IsValid && mDocs.IsValid;
			}
		}

		public override bool IsDirty
		{
			get
			{
				// Dirty if this object or any child changed. Editing only an address therefore
				// still makes the head office save.
				return base.IsDirty || mGoToAddress.IsDirty || mMailToAddress.IsDirty || mDocs.IsDirty;
			}
		}

		#endregion //System.object overrides

		#region Equals and GetHashCode() overrides

		// Two objects are equal if they are the same type
		// and represent the same database row
		public override bool  Equals(object obj)
		{
			// Identity is the Guid alone. Two instances loaded separately for the same row compare
			// equal even if their fields differ.
			if (obj == null || GetType() != obj.GetType()) return false;
			HeadOffice tMy = (HeadOffice)obj;
			return (mID == tMy.mID);
		}

		// Two objects are equal if they are the same type
		// and represent the same database row
		// so the have to both return the same hashcode
		public override int GetHashCode()
		{	
			// Hashes the same Guid-based string that ToString returns, which keeps it in line with
			// Equals: equal IDs give equal hashes.
			return ("HeadOffice" + mID.ToString()).GetHashCode();
		}

		#endregion //Equals and GetHashCode overrides

		#region Factory Methods

        /// <summary>
        /// Retrieve a HeadOffice object based on search terms for eventual display in a search results list
        /// Should only ever be called by the relevant HeadOfficeList construction method which would have already checked security and region etc
        /// </summary>
        /// <param name="searchTerms"></param>
        /// <returns></returns>
        public static SearchResult GetSearchResult(Guid ID, String[] searchTerms)
        {


            // A right level below 2 yields an empty SearchResult rather than an exception. A
            // missing row and a row outside the caller's region give the same empty result.
            if (AyaBizUtils.Right("Object.HeadOffice") < 2)
                return new SearchResult();

            SearchResult result = new SearchResult();
            StringBuilder sbFullSearch = new StringBuilder();

            //Select test data
			SafeDataReader dr = null;
			try{
            // Reads only the columns needed for the hit text and the audit details, not the full
            // row as DataPortal_Fetch does.
            dr = DBUtil.GetReaderFromSQLString(@"SELECT aRegionID, aCreated, aModified, aCreator, aModifier, aName, aContactNotes,aContact,aPhone1,aPhone2,aPhone3,aPhone4,aPhone5,aEmail, aWebAddress, aNotes, AACCOUNTNUMBER, aCustom1, aCustom3,  aCustom4, aCustom2, aCustom5, aCustom6, aCustom7, aCustom8,  aCustom9, aCustom0 FROM aHeadOffice WHERE (aID = @ID)", ID);
            // The early returns here and below leave through the finally block, which closes the
            // reader.
            if (!dr.Read())
                return new SearchResult();


            //region security. Not returning anything if the data isn't in your region
            if (!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
                return new SearchResult();

            // The name serves both as the visible description and as the first piece of the
            // searchable text.
            result.Description = dr.GetString("aName");

            //hit the fields to search:
            sbFullSearch.Append(result.Description);
            sbFullSearch.Append(" ");

            // Fields are joined with single spaces into one string, which ExtractAndRank later
            // scans for the search terms.
            sbFullSearch.Append(dr.GetString("aWebAddress"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aNotes"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aContactNotes"));
            sbFullSearch.Append(" ");

            sbFullSearch.Append(dr.GetString("aContact"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aPhone1"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aPhone2"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aPhone3"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aPhone4"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aPhone5"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aEmail"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("AACCOUNTNUMBER"));

            sbFullSearch.Append(" ");
            // Custom0 is appended before Custom1 to Custom9. This order only affects where matches
            // fall inside the extract text.
            sbFullSearch.Append(dr.GetString("aCustom0"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom1"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom2"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom3"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom4"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom5"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom6"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom7"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom8"));
            sbFullSearch.Append(" ");
            sbFullSearch.Append(dr.GetString("aCustom9"));

            //set the other details
            result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            // Dates are converted to local time the same way DataPortal_Fetch converts them.
            result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            result.Creator = dr.GetGuid("aCreator");
            result.Modifier = dr.GetGuid("aModifier");

				}finally{
					// The reader variable is reused for the address query, so it has to be closed
					// here first.
					if(dr!=null)dr.Close();
				}

			// Address rows are matched on the root object ID only, with no type filter, so every
			// address linked to this ID adds to the searchable text.
			try{
            //also search for addresses and add that to the full text search string
            dr = DBUtil.GetReaderFromSQLString("SELECT adeliveryaddress, acity, astateprov, acountrycode, acountry, apostal from aaddress  where arootobjectid=@ID ", ID);
            // Zero rows is fine; the text then holds only the head office fields.
            while (dr.Read())
            {
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("adeliveryaddress"));
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("acity"));
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("astateprov"));
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("acountrycode"));
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("acountry"));
                sbFullSearch.Append(" ");
                sbFullSearch.Append(dr.GetString("apostal"));
            }
				}finally{
					if(dr!=null)dr.Close();
				}



            //Rank and get Extract
            ExtractAndRank extractAndRank = new ExtractAndRank();
            // Trim removes the leading space that an empty name would leave. Both the extract and
            // the rank come from this one processed string.
            extractAndRank.Process(sbFullSearch.ToString().Trim(), searchTerms);

            //Set the SearchResult
            result.Extract = extractAndRank.Extract;
            result.Rank = extractAndRank.Ranking;
            // Points the hit back at this head office so the result can be opened as that object.
            result.AncestorRootObjectID = ID;
            result.AncestorRootObjectType = RootObjectTypes.HeadOffice;

            return result;
        }




		/// <summary>
		/// Create a new HeadOffice object. 
		/// </summary>
		public static HeadOffice NewItem()
		{
			// Creating needs a right level above 2, a stricter test than fetching, which needs
			// above 1.
			if (AyaBizUtils.Right("Object.HeadOffice") > 2)
			{
				HeadOffice newz= new HeadOffice();
				// Both addresses are tied to the new object's Guid and typed, physical for
				// GoToAddress and postal for MailToAddress. They must exist because IsValid,
				// IsDirty and DataPortal_Update dereference them.
				newz.mGoToAddress = Address.NewItem();
				newz.mGoToAddress.RootObjectID = newz.mID;
                newz.mGoToAddress.RootObjectType = RootObjectTypes.HeadOffice;
                newz.mGoToAddress.AddressType = AddressTypes.Physical;
				newz.mMailToAddress = Address.NewItem();
				newz.mMailToAddress.RootObjectID = newz.mID;
                newz.mMailToAddress.RootObjectType = RootObjectTypes.HeadOffice;
                newz.mMailToAddress.AddressType = AddressTypes.Postal;
				// An empty document list, so later checks and saves have a list to call into.
				newz.mDocs = AssignedDocs.NewItems();

			return newz;
			}
			else
				throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.HeadOffice")));
		}

		/// <summary>
		/// Retrieves and places the object on the MRU list
		/// </summary>
		public static HeadOffice GetItem(Guid _ID)
		{
			// Same as GetItemMRU with tracking on, so a successful fetch can be added to the
			// most-recently-used list.
			return HeadOffice.GetItemMRU(_ID,true);
		}

		/// <summary>
		/// Retrieves without MRU, used by ourselves mostly
		/// </summary>
		public static HeadOffice GetItemNoMRU(Guid _ID)
		{
			// Same fetch with MRU tracking off, for loads that should leave the list unchanged.
			return HeadOffice.GetItemMRU(_ID,false);
		}

		/// <summary>
		/// Retrieves
		/// </summary>
		public static HeadOffice GetItemMRU(Guid _ID, Boolean TrackMRU)
		{
			// The special new-object Guid returns a fresh object instead of a fetch, so the create
			// right check in NewItem applies.
			if(_ID==AyaBizUtils.NewObjectGuid)
				return HeadOffice.NewItem();
			// A right level of 2 or more allows the fetch. DataPortal builds the object and runs
			// DataPortal_Fetch with this Criteria.
			if (AyaBizUtils.Right("Object.HeadOffice") > 1)
				return (HeadOffice) DataPortal.Fetch(new Criteria(_ID,TrackMRU));
			else
				throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.HeadOffice")));

		}


		public static void DeleteItem(Guid _ID)
		{
			// Deleting needs a right level above 3, the highest threshold used here. Its Criteria
			// sets TrackMRU to true, but DataPortal_Delete does not read that flag.
			if (AyaBizUtils.Right("Object.HeadOffice") > 3)
				DataPortal.Delete(new Criteria(_ID,true));
			else
				throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"),LocalizedTextTable.GetLocalizedTextDirect("O.HeadOffice")));
		}

		#endregion // HeadOffice Factory Methods

		#region Validation Methods

		/// <summary>
		/// Called by HeadOffice exist search.
		/// Returns false if another HeadOffice object exists with the same name
		/// </summary>
		public static Boolean Exists(Guid ID, string Name)
		{
			// Passes straight to HeadOfficeExistanceChecker. The ID is passed in with the name.
			return HeadOfficeExistanceChecker.HeadOfficeExists(ID, Name);
		}

		/// <summary>
		/// Called by HeadOffice exist search.
		/// Returns the GUID of the found object or empty guid if not found
		/// </summary>
		public static Guid IDFromName(string Name)
		{
			// Takes only the ID field from the checker's result.
			Guid id=HeadOfficeExistanceChecker.HeadOfficeExists(Name).mHeadOfficeID;
				return id;
		}


		/// <summary>
		/// Return the requested HeadOfficeID or empty ID if nothing was returned
		/// </summary>
		/// <param name="Name"></param>
		/// <returns></returns>
		public static Guid GetIDFromName(string Name)
		{

			// Looks up the ID by matching the name column of the head office table through
			// GuidFetcher, rather than through the checker used above.
			return GuidFetcher.GetItem("AHEADOFFICE", "ANAME", Name);
		}

		#endregion //Validation Methods

		#region Criteria

		/// <summary>
		/// Carries the ID and the MRU flag through DataPortal, so it has to be serializable.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public bool TrackMRU;
			public Criteria(Guid _ID, bool _TrackMRU)
			{
				ID=_ID;
				TrackMRU=_TrackMRU;
			}
		}

		#endregion //Criteria

		#region Data Access

		protected override void DataPortal_Fetch(object Criteria)
		{
			// Cleared first because the Name setter is used during loading and would throw if the
			// flag were still set.
			bReadOnly=false;
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				// Loads the full row. A missing row goes to ThrowFetchError, so the fields below
				// are read only when a row exists.
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM aHeadOffice WHERE aID=@ID;",crit.ID);
				if(!dr.Read())
					DBUtil.ThrowFetchError("HeadOffice ID: " + crit.ID.ToString());

				//Standard fields
				mID=dr.GetGuid("aID");
				mCreated=DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified=DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator=dr.GetGuid("aCreator");
				mModifier=dr.GetGuid("aModifier");

				//Custom fields
				mCustom1=dr.GetString("aCustom1");
				mCustom2=dr.GetString("aCustom2");
				mCustom3=dr.GetString("aCustom3");
				mCustom4=dr.GetString("aCustom4");
				mCustom5=dr.GetString("aCustom5");
				mCustom6=dr.GetString("aCustom6");
				mCustom7=dr.GetString("aCustom7");
				mCustom8=dr.GetString("aCustom8");
				mCustom9=dr.GetString("aCustom9");
				mCustom0=dr.GetString("aCustom0");

				//HeadOffice fields
				mActive=dr.GetBoolean("AACTIVE");
				// Name is set through its property so its rules are evaluated on the loaded value.
				// MarkOld later clears the dirty mark that this leaves.
				Name=dr.GetString("aName");
				mWebAddress=dr.GetString("aWebAddress");
				mContactNotes=dr.GetString("aContactNotes");
				mContact=dr.GetString("aContact");
				mPhone1=dr.GetString("aPhone1");
				mPhone2=dr.GetString("aPhone2");
				mPhone3=dr.GetString("aPhone3");
				mPhone4=dr.GetString("aPhone4");
				mPhone5=dr.GetString("aPhone5");
				mEmail=dr.GetString("aEmail");
				mClientGroupID=dr.GetGuid("aClientGroupID");
				mNotes=dr.GetString("aNotes");
				mRegionID=dr.GetGuid("aRegionID");
				mAccountNumber=dr.GetString("AACCOUNTNUMBER");
				mUsesBanking=dr.GetBoolean("aUsesBanking");
				mContractID=dr.GetGuid("aContractID");
				// Stored dates are UTC; this and the audit dates are turned into local time. An
				// expiry saved empty will come back as 1 Jan 2100.
				mContractExpires=DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
				// Closed before the reader variable is reused, because a new reader is opened on
				// the same variable after each query.
				if(dr!=null) dr.Close();

				//Physical address
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=5 AND AADDRESSTYPE=2",crit.ID);
				// If no matching row exists, mGoToAddress keeps its previous value and is not
				// created here.
				if(dr.Read())
					mGoToAddress=Address.GetItem(dr);
				if(dr!=null) dr.Close();

				//Postal address
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=5 AND AADDRESSTYPE=1",crit.ID);
				// The same rule applies to the second address query: no row means mMailToAddress
				// is not assigned.
				if(dr.Read())
					mMailToAddress=Address.GetItem(dr);
				if(dr!=null) dr.Close();

				//Assigned documents
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=5);",crit.ID);
				// AssignedDocs.GetItems consumes the open reader, so the reader is closed only
				// after the list is built.
				mDocs=AssignedDocs.GetItems(dr,RootObjectTypes.HeadOffice,RootObjectTypes.HeadOffice);
				if(dr!=null) dr.Close();
			}
			finally
			{
				// Covers the exception path; on success the reader was already closed above.
				if(dr!=null) dr.Close();
			}
			// Marks the loaded object as existing and clean, undoing the dirty mark the Name
			// setter left during loading.
			MarkOld();

			// Adds to the MRU list only when the caller asked for tracking and
			// AllowAutomaticMRUOnUpdate is on.
			if(crit.TrackMRU && AyaBizUtils.AllowAutomaticMRUOnUpdate)
				AyaBizUtils.MRU.Add(RootObjectTypes.HeadOffice,mID);

			// Set last so that loading itself could use the setters. Callers with a right level
			// under 3 get an object whose setters all throw.
			bReadOnly=AyaBizUtils.Right("Object.HeadOffice") < 3;
		}

		/// <summary>
		/// Called by DataPortal on save and covers three cases: delete, insert and update. Which
		/// one runs depends on IsDeleted and IsNew.
		/// </summary>
		protected override void DataPortal_Update()
		{
			//Concurrency check
			if(!this.IsNew)
				DBUtil.CheckSafeToUpdate(this.mModified.Date,this.mID,"aHeadOffice");

			// Delete branch. An object that was never saved has no rows, so it is only reset to
			// new.
			if(this.IsDeleted)
			{
				if(!this.IsNew)
				{
					// Children go first inside one transaction: keywords, documents, every address
					// row for this ID, then the head office row. A failure rolls back all of them.
					DBCommandWrapper cmDelete = DBUtil.GetCommandFromSQL("DELETE FROM aHeadOffice WHERE aID = @ID;");
					cmDelete.AddInParameter("@ID",DbType.Guid,this.mID);

					DBCommandWrapper cmDeleteAddress = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
					cmDeleteAddress.AddInParameter("@ID",DbType.Guid,this.mID);

					using(IDbConnection connection = DBUtil.DB.GetConnection())
					{
						connection.Open();
						IDbTransaction transaction = connection.BeginTransaction();
						try
						{
							DBUtil.RemoveKeywords(transaction,RootObjectTypes.HeadOffice,this.mID);
							DBUtil.RemoveDocs(transaction,RootObjectTypes.HeadOffice,this.mID);
							DBUtil.DB.ExecuteNonQuery(cmDeleteAddress,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDelete,transaction);
							transaction.Commit();
						}
						catch
						{
							transaction.Rollback();
							throw;
						}
						finally
						{
							connection.Close();
						}
					}
				}
				// After deletion the object is flagged new, so saving it again would insert rather
				// than update.
				MarkNew();
				return;
			}

			// One timestamp is captured and used both for the saved Modified column and for the
			// in-memory mModified after a successful commit.
			DateTime dtModified = DBUtil.CurrentWorkingDateTime;
			DBCommandWrapper cm = null;
			// Insert writes aCreated and sets both creator and modifier to the current user.
			if(this.IsNew)
			{
				cm=DBUtil.GetCommandFromSQL("INSERT INTO aHeadOffice (aID, AACTIVE, aName, aWebAddress, aClientGroupID, aNotes,  aRegionID, AACCOUNTNUMBER,  aCreated,aModified, aCreator,aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, aUsesBanking, aContractID, aContractExpires, aContactNotes, aContact, aPhone1, aPhone2, aPhone3, aPhone4, aPhone5, aEmail) VALUES (@ID,@Active,@Name,@WebAddress, @ClientGroupID,@Notes,@RegionID,@AccountNumber, @Created, @Modified, @CurrentUserID,@CurrentUserID, @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0, @UsesBanking, @ContractID, @ContractExpires, @ContactNotes, @Contact, @Phone1, @Phone2, @Phone3, @Phone4, @Phone5, @Email)");
			}
			else
			{
				// The UPDATE text leaves out aCreated and aCreator, so those columns keep their
				// stored values even though @Created is still added below.
				cm=DBUtil.GetCommandFromSQL("UPDATE aHeadOffice SET aID=@ID, AACTIVE=@Active, aName=@Name, aWebAddress=@WebAddress, aClientGroupID=@ClientGroupID, aNotes=@Notes, aRegionID=@RegionID, AACCOUNTNUMBER=@AccountNumber, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0, aUsesBanking=@UsesBanking, aContractID=@ContractID, aContractExpires=@ContractExpires, aContactNotes=@ContactNotes, aContact=@Contact, aPhone1=@Phone1, aPhone2=@Phone2, aPhone3=@Phone3, aPhone4=@Phone4, aPhone5=@Phone5, aEmail=@Email WHERE aID=@ID");
			}

			cm.AddInParameter("@ID",DbType.Guid,mID);
			cm.AddInParameter("@Active",DbType.Boolean,mActive);
			cm.AddLargeStringInParameter("@Notes",mNotes);
			cm.AddInParameter("@RegionID",DbType.Guid,mRegionID);
			cm.AddInParameter("@Name",DbType.String,mName);
			cm.AddInParameter("@WebAddress",DbType.String,mWebAddress);
			cm.AddInParameter("@ClientGroupID",DbType.Guid,mClientGroupID);
			cm.AddInParameter("@AccountNumber",DbType.String,mAccountNumber);
			cm.AddInParameter("@UsesBanking",DbType.Boolean,mUsesBanking);
			cm.AddInParameter("@ContractID",DbType.Guid,mContractID);

			//an empty expiry date is stored as far in the future
			if(mContractExpires.IsEmpty)
				mContractExpires.Date=new DateTime(2100,1,1);
			// The 2100 placeholder is written into mContractExpires itself, not only into the
			// parameter, so the in-memory value stops being empty after a save.
			cm.AddInParameter("@ContractExpires",DbType.DateTime,DBUtil.ToUTC(mContractExpires).DBValue);

			cm.AddLargeStringInParameter("@ContactNotes",mContactNotes);
			cm.AddInParameter("@Contact",DbType.String,mContact);
			cm.AddInParameter("@Phone1",DbType.String,mPhone1);
			cm.AddInParameter("@Phone2",DbType.String,mPhone2);
			cm.AddInParameter("@Phone3",DbType.String,mPhone3);
			cm.AddInParameter("@Phone4",DbType.String,mPhone4);
			cm.AddInParameter("@Phone5",DbType.String,mPhone5);
			cm.AddInParameter("@Email",DbType.String,mEmail);

			//Standard fields
			cm.AddInParameter("@CurrentUserID",DbType.Guid,CurrentUserID);
			// The saved dates are converted to UTC before writing, matching the ToLocal conversion
			// used when reading.
			cm.AddInParameter("@Created",DbType.DateTime,DBUtil.ToUTC(mCreated).DBValue);
			cm.AddInParameter("@Modified",DbType.DateTime,DBUtil.ToUTC(dtModified));

			//Custom fields
			cm.AddLargeStringInParameter("@Custom1",mCustom1);
			cm.AddLargeStringInParameter("@Custom2",mCustom2);
			cm.AddLargeStringInParameter("@Custom3",mCustom3);
			cm.AddLargeStringInParameter("@Custom4",mCustom4);
			cm.AddLargeStringInParameter("@Custom5",mCustom5);
			cm.AddLargeStringInParameter("@Custom6",mCustom6);
			cm.AddLargeStringInParameter("@Custom7",mCustom7);
			cm.AddLargeStringInParameter("@Custom8",mCustom8);
			cm.AddLargeStringInParameter("@Custom9",mCustom9);
			cm.AddLargeStringInParameter("@Custom0",mCustom0);

			using(IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction = connection.BeginTransaction();
				try
				{
					// The main row is written first, then both addresses and the documents on the
					// same transaction, so a child failure undoes the row change as well.
					DBUtil.DB.ExecuteNonQuery(cm,transaction);

					//Update child objects
					mGoToAddress.Update(RootObjectTypes.HeadOffice,mID,AddressTypes.Physical,transaction);
					// Each address is saved under this ID with its fixed type, physical or postal,
					// whatever it was set to before.
					mMailToAddress.Update(RootObjectTypes.HeadOffice,mID,AddressTypes.Postal,transaction);
					mDocs.Update(transaction);

					//Process keywords
					DBUtil.ProcessKeywords(transaction,this.mID,RootObjectTypes.HeadOffice,IsNew,AyaBizUtils.Break(false,
						new string[]{mAccountNumber,mGoToAddress.FullAddress,mMailToAddress.FullAddress,mName,mNotes,mContactNotes,mWebAddress,
										mContact,mPhone1,mPhone2,mPhone3,mPhone4,mPhone5,mEmail,
										mCustom1,mCustom2,mCustom3,mCustom4,mCustom5,mCustom6,mCustom7,mCustom8,mCustom9,mCustom0}));

					// ProcessKeywords above receives IsNew before this call clears it, so that
					// order has to stay. The keyword text is built from the account number, both
					// full addresses, name, notes, contact fields and all custom fields.
					MarkOld();
					transaction.Commit();
				}
				catch
				{
					transaction.Rollback();
					throw;
				}
				finally
				{
					connection.Close();
				}

				//Successful update so change modified date to match
				mModified.Date=dtModified;

				// The MRU is updated only after the commit and the timestamp refresh. The
				// concurrency check on the next save compares against the new mModified.
				if(AyaBizUtils.AllowAutomaticMRUOnUpdate)
					AyaBizUtils.MRU.Add(RootObjectTypes.HeadOffice,mID);
			}
		}

		/// <summary>
		/// Runs when DeleteItem is used and the object was never loaded. It uses only the ID from
		/// Criteria and repeats the child-first delete order from DataPortal_Update.
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;

			// The statements are prepared before the connection opens; they run only inside the
			// transaction below.
			DBCommandWrapper cmDelete = DBUtil.GetCommandFromSQL("DELETE FROM aHeadOffice WHERE aID = @ID;");
			cmDelete.AddInParameter("@ID",DbType.Guid,crit.ID);

			// Like the deleted-object branch in DataPortal_Update, this removes every address row
			// for the ID, with no type filter.
			DBCommandWrapper cmDeleteAddress = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
			cmDeleteAddress.AddInParameter("@ID",DbType.Guid,crit.ID);

			using(IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction = connection.BeginTransaction();
				try
				{
					// Keywords and documents are removed before the address and head office rows,
					// all in one transaction.
					DBUtil.RemoveKeywords(transaction,RootObjectTypes.HeadOffice,crit.ID);
					DBUtil.RemoveDocs(transaction,RootObjectTypes.HeadOffice,crit.ID);
					DBUtil.DB.ExecuteNonQuery(cmDeleteAddress,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDelete,transaction);
					transaction.Commit();
				}
				catch
				{
					transaction.Rollback();
					throw;
				}
				finally
				{
					// The MRU entry is removed only after the commit succeeds; a rollback rethrows
					// before reaching that step.
					connection.Close();
				}

				//Remove from the MRU list
				AyaBizUtils.MRU.Remove(RootObjectTypes.HeadOffice,crit.ID);
			}
		}

		#endregion //Data Access
	}  // class HeadOffice 
}  // namespace GARRATO.GarroNex.BLL
