/*
 * Business object for a loan item. It holds the item's name, serial, notes, ten custom text
 * fields, six rental rates, region and assigned documents, and tracks edits through the CSLA dirty
 * and broken-rule mechanisms while reading and writing the aLoanItem table. Callers get instances
 * only through the static factories, which check the user's right level on "Object.LoanItem"
 * before creating, fetching or deleting; fetches and deletes then run through DataPortal into the
 * DataPortal_ methods. After a fetch, a right level below 3 makes every setter throw. Saves write
 * the row, update the document list and process keywords in one transaction, so all of them commit
 * or roll back together.
 */
using System;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Security;
using System.Data;
using DBUtil = GARRATO.GarroNex.BLL.DBUtil;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Cslatized AyaObject.AyaObject
	/// </summary>
	[Serializable()]
	public class LoanItem : BusinessBase
	{
		/// <summary>
		/// Set at the end of a fetch from the user's rights; while true every setter calls
		/// ThrowSetError instead of storing. It stays false on new objects, so their fields can be
		/// edited.
		/// </summary>
		private bool bReadOnly = false;
        //Figure out if the Item has a wiki page
        private bool? bCanWiki;

		#region Business Methods

		#region Attributes
		private Guid mID;
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator;
		private Guid mModifier;
        private AssignedDocs mDocs;
		private string mNotes = "";
		private string mName;
		private string mSerial = "";
		/// <summary>
		/// No public property exposes this; it starts as Guid.Empty on new items, is filled by a
		/// fetch and is written back unchanged on every insert or update.
		/// </summary>
		private Guid mCurrentWorkorderItemLoan;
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
		/// <summary>
		/// The six rates have no validation: any decimal, including zero or a negative value, is
		/// accepted and saved.
		/// </summary>
		private decimal mRateHour;
		private decimal mRateHalfDay;
		private decimal mRateDay;
		private decimal mRateWeek;
		private decimal mRateMonth;
		private decimal mRateYear;
		private Guid mRegionID;

		#endregion

		#region AyaObject Standard Business Rules

		/// <summary>
		/// Private so that outside code must go through the static factories. Active and Name are
		/// assigned through their setters, so their rules run: mName starts null, assigning ""
		/// counts as a change and breaks NameRequired, so a new item stays invalid until it gets a
		/// non-empty name.
		/// </summary>
		private LoanItem()
		{  //require use of factory methods

            // Setup initial default values	
			mID = Guid.NewGuid();
			Active = true;
			mCurrentWorkorderItemLoan = Guid.Empty;
            Name = "";
			// Created is stamped with the current working time; Modified stays empty until the
			// first save sets it.
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
            mDocs = AssignedDocs.NewItems();
            mRegionID = Region.DefaultRegionID;
		}
		/// <summary>
		/// 
		/// </summary>
		public Guid ID
		{
			get
			{
				return mID;
			}
		}
		/// <summary>
		/// DateTime this object was created
		/// </summary>
		public string Created
		{
			get
			{
				// Both dates are exposed only as text, so callers cannot get the raw date from
				// these properties.
				return mCreated.ToString();
			}
		}
		/// <summary>
		/// DateTime this object was last modified
		/// </summary>
		public string Modified
		{
			get
			{
				return mModified.ToString();
			}
		}
		/// <summary>
		/// Creator of this object
		/// </summary>
		public Guid Creator
		{
			get
			{
				return mCreator;
			}
		}
		/// <summary>
		/// Last person to modify this object
		/// </summary>
		public Guid Modifier
		{
			get
			{
				return mModifier;
			}
		}
		/// <summary>
		/// 
		/// Whether this item is active or not
		/// </summary>
		public bool Active
		{
			get
			{
				return mActive;
			}
			set
			{
				// Each editable property follows the same pattern: throw when read-only, otherwise
				// store, run any rules and mark dirty only when the value actually changes, so
				// assigning an equal value leaves IsDirty untouched.
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mActive != value)
					{
						mActive = value;
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Notes
		{
			get
			{
				return mNotes;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mNotes != value)
					{
						mNotes = value;
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Name
		{
			get
			{
				return mName;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mName != value)
					{
						mName = value;
						// Both rules are re-evaluated on every real change. For example, setting
						// "" breaks NameRequired, and a later 300-character name clears it but
						// breaks NameLength. The value must not be null, because Length is read
						// unconditionally here.
						BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,LoanItem.Label.Name", "Name", value.Length == 0);
						BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,LoanItem.Label.Name", "Name", (value.Length > 255));
						MarkDirty();
					}
				}
			}
		}
        /// <summary>
		/// 
		/// </summary>
		public AssignedDocs Docs
		{
			get
			{
				// The list is edited in place. Its own dirty and valid state feeds IsDirty and
				// IsValid at the end of the class, and it is saved inside the same transaction as
				// the row.
				return mDocs;
			}
        }
		/// <summary>
		/// 
		/// </summary>
		public string Serial
		{
			get
			{
				return mSerial;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mSerial != value)
					{
						mSerial = value;
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public Guid RegionID
		{
			get
			{
				return mRegionID;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mRegionID != value)
					{
						mRegionID = value;
						// Guid.Empty counts as no region and breaks RegionIDRequired. The
						// constructor sets mRegionID directly to Region.DefaultRegionID, so no
						// rule runs for new items.
						BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", value == Guid.Empty);
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom1
		{
			get
			{
				return mCustom1;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom1 != value)
					{
						mCustom1 = value;
						// The same pattern applies to Custom1 through Custom0: a 500-character
						// value passes and 501 characters breaks that field's length rule. The
						// rule is checked only when the value changes, and every custom field
						// defaults to an empty string.
						BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom1", "Custom1", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom2
		{
			get
			{
				return mCustom2;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom2 != value)
					{
						mCustom2 = value;
						BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom2", "Custom2", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom3
		{
			get
			{
				return mCustom3;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom3 != value)
					{
						mCustom3 = value;
						BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom3", "Custom3", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom4
		{
			get
			{
				return mCustom4;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom4 != value)
					{
						mCustom4 = value;
						BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom4", "Custom4", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom5
		{
			get
			{
				return mCustom5;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom5 != value)
					{
						mCustom5 = value;
						BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom5", "Custom5", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom6
		{
			get
			{
				return mCustom6;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom6 != value)
					{
						mCustom6 = value;
						BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom6", "Custom6", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom7
		{
			get
			{
				return mCustom7;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom7 != value)
					{
						mCustom7 = value;
						BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom7", "Custom7", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom8
		{
			get
			{
				return mCustom8;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom8 != value)
					{
						mCustom8 = value;
						BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom8", "Custom8", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom9
		{
			get
			{
				return mCustom9;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom9 != value)
					{
						mCustom9 = value;
						BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom9", "Custom9", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
		/// <summary>
		/// 
		/// </summary>
		public string Custom0
		{
			get
			{
				return mCustom0;
			}
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else
				{
					if (mCustom0 != value)
					{
						mCustom0 = value;
						BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,LoanItem.Label.Custom0", "Custom0", (value.Length > 500));
						MarkDirty();
					}
				}
			}
		}
        /// <summary>
        /// 
        /// </summary>
        public decimal RateHour
        {
            get
            {
                return mRateHour;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateHour != value)
                    {
                        mRateHour = value;
                        MarkDirty();
                    }
                }
            }
        }
        /// <summary>
        /// 
        /// </summary>
        public decimal RateHalfDay
        {
            get
            {
                return mRateHalfDay;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateHalfDay != value)
                    {
                        mRateHalfDay = value;
                        MarkDirty();
                    }
                }
            }
        }
        /// <summary>
        /// 
        /// </summary>
        public decimal RateDay
        {
            get
            {
                return mRateDay;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateDay != value)
                    {
                        mRateDay = value;
                        MarkDirty();
                    }
                }
            }
        }

        /// <summary>
        /// 
        /// </summary>
        public decimal RateWeek
        {
            get
            {
                return mRateWeek;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateWeek != value)
                    {
                        mRateWeek = value;
                        MarkDirty();
                    }
                }
            }
        }
        /// <summary>
        /// 
        /// </summary>
        public decimal RateMonth
        {
            get
            {
                return mRateMonth;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateMonth != value)
                    {
                        mRateMonth = value;
                        MarkDirty();
                    }
                }
            }
        }
        /// <summary>
        /// 
        /// </summary>
        public decimal RateYear
        {
            get
            {
                return mRateYear;
            }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else
                {
                    if (mRateYear != value)
                    {
                        mRateYear = value;
                        MarkDirty();
                    }
                }
            }
        }
        /// <summary>
        /// 
        /// </summary>
        public bool CanWiki
        {
            get
            {
                // Looked up once through WikiPage.ShowWikiLink for this type and ID, then reused.
                // A new unsaved item is checked with its freshly generated ID.
                if (bCanWiki == null)
                    bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.LoanItem, mID);
                return (bool)bCanWiki;
            }

        }
        /// <summary>
        /// 
        /// </summary>
        private void ThrowSetError()
		{
			// The message is the localized not-authorized text, formatted with the localized
			// object name.
			throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.LoanItem")));
		}

		public override string ToString()
		{
			// The type name is followed directly by the ID, with no separator.
			return "LoanItem" + mID.ToString();
		}

		//Standard Equals override 
		public override bool Equals(Object obj)
		{
			// Equality is by ID only, and only between objects of exactly the same runtime type,
			// so two separately fetched copies of one row are equal.
			if (obj == null || GetType() != obj.GetType())
				return false;
			LoanItem l = (LoanItem)obj;
			return mID == l.mID;
		}

		public override int GetHashCode()
		{
            // Hashes the same text that ToString produces, so equal IDs give equal hashes, which
            // keeps this consistent with Equals.
            return ("LoanItem" + mID.ToString()).GetHashCode();
		}
		#endregion

		#region AyaObject Custom Business Rules

		#endregion


		#region Factory Methods

        /// <summary>
        /// Get search extract info
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            //Check the security for this Guid object type
            if (AyaBizUtils.Right("Object.LoanItem") < 2)
                return new SearchResult();

            //Get the object
            SearchResult s = new SearchResult();
            // An empty SearchResult is returned instead of data in three cases: a right level
            // below 2, no row for the ID, or a row outside the user's region. The finally block
            // still closes the reader on those early returns.
            StringBuilder sb = new StringBuilder();
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aRegionID, aCreated, aModified, aCreator, aModifier, aSerial, "
                        + " aNotes, aName, aCustom2, "
                        + " aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, aCustom1"
                        + " FROM aLoanItem WHERE (aID = @ID)", ID);
                if (!dr.Read())
                    return new SearchResult();
                //region check, if not ok just return blank class
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
                    return new SearchResult();

                //Build the description
                s.Description = dr.GetString("aSerial");
                // The serial becomes the displayed description and also leads the searchable text.
                // The other fields follow, separated by single spaces, and Trim later drops the
                // space left at either end when an outer field is empty.
                sb.Append(s.Description);
                sb.Append(" ");
                sb.Append(dr.GetString("aName"));
                sb.Append(" ");
                sb.Append(dr.GetString("aNotes"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom0"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom1"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom2"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom3"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom4"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom5"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom6"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom7"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom8"));
                sb.Append(" ");
                sb.Append(dr.GetString("aCustom9"));

                // Dates are converted to local time the same way a fetch converts them.
                s.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                s.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                s.Creator = dr.GetGuid("aCreator");
                s.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                if (dr != null) dr.Close();
            }
            // Ranking runs after the reader is closed, over the combined text and the caller's
            // terms. The result then points back to this item as its own root.
            ExtractAndRank er = new ExtractAndRank();
            er.Process(sb.ToString().Trim(), searchTerms);
            s.Extract = er.Extract;
            s.Rank = er.Ranking;

            s.AncestorRootObjectID = ID;
            s.AncestorRootObjectType = RootObjectTypes.LoanItem;

            return s;
        }
		/// <summary>
		/// 
		/// Create new instance of this object type
		/// </summary>
		public static LoanItem NewItem()
		{
			//do security check before creating new object, throw an
			//exception if this user does not have authority to 
			//create a new object.
			if ((AyaBizUtils.Right("Object.LoanItem") > 2))
				return new LoanItem();
			else
				throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.LoanItem")));
		}
		/// <summary>
		/// 
		/// Retrieve existing Loans.LoanItem from database
		/// </summary>
		public static LoanItem GetItem(Guid _ID)
		{
			// AyaBizUtils.NewObjectGuid is a sentinel that means create, so it goes through
			// NewItem and its create-right check instead of the database. Any other ID needs a
			// right level above 1 and is loaded by DataPortal_Fetch.
			if (_ID == AyaBizUtils.NewObjectGuid)
				return NewItem();
			else
			{
				//this line checks to make sure you have at least read permission to this record
				if (AyaBizUtils.Right("Object.LoanItem") > 1)
					return (LoanItem)DataPortal.Fetch(new Criteria(_ID));
				else
					throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.LoanItem")));
			}
		}
		/// <summary>
		/// 
		/// Delete existing Loans.LoanItem from database
		/// </summary>
		public static void DeleteItem(Guid _ID)
		{
			// Deleting needs a right level above 3. This path removes the row by ID through
			// DataPortal_Delete without loading the object or checking its modified stamp.
			if (AyaBizUtils.Right("Object.LoanItem") > 3)
				DataPortal.Delete(new Criteria(_ID));
			else
				throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.LoanItem")));
		}
		/// <summary>
		/// 
		/// </summary>
		public static bool Exists(Guid ID, string SerialNumber)
		{
			// A non-empty serial decides the check by serial alone and ignores the ID; only a null
			// or empty serial leads to a lookup by ID.
			return LoanItemExistanceChecker.LoanItemExists(ID, SerialNumber);
		}
		/// <summary>
		/// 
		/// </summary>
		public static Guid GetIDFromName(string Name)
		{
			// Finds the ID in the loan item table by its name column through the shared
			// GuidFetcher.
			return GuidFetcher.GetItem("ALOANITEM", "ANAME", Name);
		}
		#endregion

		#endregion
		#region Data Access Portal

		/// <summary>
		/// Marked serializable so the data portal can pass the ID along.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
            public Guid ID;

			public Criteria(Guid _ID)
			{
				ID = _ID;
			}
		}

        /// <summary>
        /// 
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Cleared first because Active and Name are loaded through their setters, which throw
            // while this flag is set.
            bReadOnly = false;
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // A missing row goes to DBUtil.ThrowFetchError, with the ID in its message.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aLoanItem WHERE aID=@ID;", crit.ID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("LoanItem ID: " + crit.ID.ToString());
                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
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
                mRateHour = dr.GetDecimal("aRateHour");
                mRateHalfDay = dr.GetDecimal("aRateHalfDay");
                mRateDay = dr.GetDecimal("aRateDay");
                mRateWeek = dr.GetDecimal("aRateWeek");
                mRateMonth = dr.GetDecimal("aRateMonth");
                mRateYear = dr.GetDecimal("aRateYear");
                // Active and Name go through their setters, so their rules and MarkDirty run here.
                // MarkOld at the end clears the dirty state, but the name rules keep whatever the
                // loaded value gives; for example, an empty stored name leaves NameRequired
                // broken.
                Active = dr.GetBoolean("AACTIVE");
                Name = dr.GetString("aName");
                mNotes = dr.GetString("aNotes");
                mSerial = dr.GetString("aSerial");
                mCurrentWorkorderItemLoan = dr.GetGuid("aCurrentWorkorderItemLoan");
                mRegionID = dr.GetGuid("aRegionID");
                // The first reader is closed before the document query reuses the variable. If any
                // step throws, the finally block closes whichever reader is open.
                dr.Close();
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC "
                    + "WHERE (aRootObjectID=@ID and aRootObjectType=15);", crit.ID);
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.LoanItem, RootObjectTypes.LoanItem);
                dr.Close();
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            // MarkOld makes the loaded state the clean baseline. Write access is decided only
            // after loading: a right level below 3 makes the object read-only.
            MarkOld();
            //IF readonly flag hasn't been set to true then its safe to set it write access status
            bReadOnly = (AyaBizUtils.Right("Object.LoanItem") < 3);
        }


        /// <summary>
		/// 
		/// </summary>
		protected override void DataPortal_Update()
		{
			//if updating (this item already exists in the database) check the datestamp
			if (!IsNew) DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aLoanItem");

			// The stamp check above runs for every existing row before either branch writes
			// anything, using the modified date held since the fetch.
			if (IsDeleted)
			{
				// An item marked deleted that was never saved has no row, so for it only the
				// MarkNew below runs.
				if (!IsNew)
				{
					DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aLoanItem WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid, mID);
					using (IDbConnection connection = DBUtil.DB.GetConnection())
					{
						connection.Open();
						IDbTransaction transaction = connection.BeginTransaction();
						try
						{
							DBUtil.DB.ExecuteNonQuery(cmd, transaction);
							// Keywords and documents for this item are removed in the same
							// transaction as the row, so a failure leaves all three in place.
							DBUtil.RemoveKeywords(transaction, RootObjectTypes.LoanItem, mID);
							DBUtil.RemoveDocs(transaction, RootObjectTypes.LoanItem, mID);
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
				// After deletion the object counts as new again, so a later save would insert it.
				MarkNew();
			}
			else
			{
				// One timestamp is taken so that the stored aModified and the in-memory mModified
				// end up identical.
				DateTime modDate = DBUtil.CurrentWorkingDateTime;
				DBCommandWrapper cmd = null;
				//Do the actual DBMS Insert or update
				if (IsNew)									//Do insert
					cmd = DBUtil.GetCommandFromSQL("INSERT INTO aLoanItem (aID, AACTIVE, aSerial, aNotes, "
								+ "aName,aCurrentWorkorderItemLoan, aCreated,aModified,aCreator,aModifier, "
                                + " aRegionID, "
                                + "aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, "
                                + "aCustom7, aCustom8, aCustom9, aCustom0, "
                                + "aRateHour,aRateHalfDay,aRateDay,aRateWeek,aRateMonth,aRateYear "
                                + ") VALUES (@ID,@Active,@Serial,@Notes, @Name,@CurrentWorkorderItemLoan, "
								+ "@Created,@Modified,@CurrentUserID,@CurrentUserID, @RegionID, "
								+ "@Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6, "
                                + "@Custom7,@Custom8,@Custom9,@Custom0, "
                                + "@RateHour,@RateHalfDay,@RateDay,@RateWeek,@RateMonth,@RateYear)");
				else											//Do update
					cmd = DBUtil.GetCommandFromSQL("UPDATE aLoanItem SET aID=@ID, "
								+ "AACTIVE=@Active, aSerial=@Serial, "
								+ "aNotes=@Notes, aName=@Name, "
								+ "aCurrentWorkorderItemLoan=@CurrentWorkorderItemLoan, "
								+ "aModifier=@CurrentUserID, aModified=@Modified, "
                                + "aRegionID=@RegionID, "
                                + "aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, "
                                + "aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, "
                                + "aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, "
                                + "aCustom0=@Custom0, aRateHour=@RateHour,aRateHalfDay=@RateHalfDay, "
                                + "aRateDay=@RateDay, aRateWeek=@RateWeek, aRateMonth=@RateMonth, "
                                + "aRateYear=@RateYear WHERE aID=@ID");
				// Both statements share these parameters. @Created is used only by the insert, and
				// @CurrentUserID fills both creator and modifier on insert but only the modifier
				// on update.
				cmd.AddInParameter("@ID", DbType.Guid, mID);
				cmd.AddInParameter("@Active", DbType.Boolean, mActive);
				cmd.AddLargeStringInParameter("@Notes", mNotes);
				cmd.AddInParameter("@Serial", DbType.String, mSerial);
				cmd.AddInParameter("@CurrentWorkorderItemLoan", DbType.Guid, mCurrentWorkorderItemLoan);
				cmd.AddInParameter("@Name", DbType.String, mName);
                cmd.AddInParameter("@RegionID", DbType.Guid, mRegionID);
				cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
				cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);  //we do created because it may be new and created would then be empty
				cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(modDate));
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
                cmd.AddInParameter("@RateHour", DbType.Decimal, mRateHour);
                cmd.AddInParameter("@RateHalfDay", DbType.Decimal, mRateHalfDay);
                cmd.AddInParameter("@RateDay", DbType.Decimal, mRateDay);
                cmd.AddInParameter("@RateWeek", DbType.Decimal, mRateWeek);
                cmd.AddInParameter("@RateMonth", DbType.Decimal, mRateMonth);
                cmd.AddInParameter("@RateYear", DbType.Decimal, mRateYear);
				using (IDbConnection connection = DBUtil.DB.GetConnection())
				{
					connection.Open();
					IDbTransaction transaction = connection.BeginTransaction();
					try
					{
						DBUtil.DB.ExecuteNonQuery(cmd, transaction);
						mDocs.Update(transaction);
						// IsNew is read here, before MarkOld, so keyword processing knows whether
						// this save was an insert. The keyword text is built from the name, notes,
						// serial and all ten custom fields.
						DBUtil.ProcessKeywords(transaction, mID, RootObjectTypes.LoanItem, IsNew,
							AyaBizUtils.Break(false, mName, mNotes, mSerial, mCustom1, mCustom2, mCustom3, mCustom4, mCustom5, mCustom6, mCustom7, mCustom8, mCustom9, mCustom0));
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
				}
				// This is set only after the transaction has committed, so a failed save keeps the
				// old stamp and the next stamp check still compares against the fetched value.
				mModified.Date = modDate;
			}
		}


		/// <summary>
		/// 
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			// Works from the ID alone, with no loaded object and no stamp check, and removes
			// keywords and documents together with the row in one transaction.
			Criteria crit = (Criteria)Criteria;
			DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aLoanItem WHERE aID = @ID;");
			cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction = connection.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmd, transaction);
					DBUtil.RemoveKeywords(transaction, RootObjectTypes.LoanItem, crit.ID);
					DBUtil.RemoveDocs(transaction, RootObjectTypes.LoanItem, crit.ID);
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

        /// <summary>
        /// Both validity and dirtiness include the document list, so a change made only to
        /// documents still makes the item dirty, and an invalid document makes the item invalid.
        /// </summary>
        override public bool IsValid { get { return base.IsValid && mDocs.IsValid; } }
        override public bool IsDirty { get { return base.IsDirty || mDocs.IsDirty; } }
		#endregion
	}
}
