/*
 * Business object for one project record, built on the CSLA BusinessBase: it holds the aProject
 * row's columns in private fields, and every setter is guarded by a read-only flag, records broken
 * rules and marks the object dirty only when a value really changes. Static factory methods check
 * the current user's "Object.Project" right before creating, fetching or deleting; fetch and
 * delete pass a private Criteria to DataPortal, which lands in DataPortal_Fetch or
 * DataPortal_Delete. DataPortal_Update inserts, updates or deletes the row together with its
 * assigned documents and keywords inside one transaction. Dates are converted to UTC on write and
 * back to local time on read. GetSearchResult separately reads the searchable columns to build a
 * ranked search hit.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Text;
using CSLA.Core;
using CSLA;
using CSLA.Data;
using System.Security;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Serializable so the whole object, including its child document list, can be passed through
	/// DataPortal calls.
	/// </summary>
	[Serializable()]
	public class Project : BusinessBase
	{
		#region Fields

		/// <summary>
		/// Read-only flag checked by every setter. The constructor and the start of
		/// DataPortal_Fetch clear it so that internal setter calls do not throw; DataPortal_Fetch
		/// sets it again at the end when the user's right is below ReadWrite.
		/// </summary>
		private bool bReadOnly;

		private string mNotes = "";
		/// <summary>
		/// Primary key. The constructor generates it and DataPortal_Fetch loads it; Equals,
		/// GetHashCode and ToString are all built from it.
		/// </summary>
		private Guid mID;
        /// <summary>
        /// Local-time stamps. DataPortal_Update converts them to UTC before writing, and
        /// DataPortal_Fetch converts the stored values back with ToLocal.
        /// </summary>
        private SmartDate mCreated;
        /// <summary>
        /// Besides being displayed, this stamp is passed to DBUtil.CheckSafeToUpdate before any
        /// write to an existing row. It is only advanced after a successful commit.
        /// </summary>
        private SmartDate mModified;
		private bool mActive;
        private Guid mCreator;
        private Guid mModifier;
		/// <summary>
		/// Child collection of assigned documents. It is saved in the same transaction as the
		/// project row, and its IsValid and IsDirty feed into this object's overrides at the bottom
		/// of the class.
		/// </summary>
		private AssignedDocs mDocs;

        private string mName;
        private SmartDate mDateStarted;
        private SmartDate mDateCompleted;
        private Guid mProjectOverseerID;
        private string mAccountNumber = "";
        private Guid mRegionID;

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
		#endregion

		#region Properties

		public Guid ID
		{
            get { return mID; }
		}
		/// <summary>
		/// Exposed as text through SmartDate.ToString, so callers get a formatted value rather than
		/// a date they can set.
		/// </summary>
		public string Created
		{
            get { return mCreated.ToString(); }
		}
        public string Modified
		{
			get{return mModified.ToString();}
		}
		public Guid Creator
		{
            get { return mCreator; }
		}
		public Guid Modifier
		{
            get { return mModifier; }
		}
        /// <summary>
        /// Same guard pattern as the other editable properties: throw while read-only, and
        /// otherwise assign and MarkDirty only on a real change, so assigning an equal value leaves
        /// IsDirty untouched.
        /// </summary>
        public bool Active
        {
            get { return mActive; }
            set 
            {
                if (bReadOnly) ThrowSetError();
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }
		public string Notes
		{
			get{return mNotes;}
			set 
            { 
                if (bReadOnly) ThrowSetError();
                if(mNotes != value)
                {
                    mNotes = value;
                    MarkDirty();
                }
            }
        }
        public AssignedDocs Docs { get { return mDocs; } }
		/// <summary>
		/// Changing the name re-evaluates two rules: an empty string breaks NameRequired and
		/// anything over 255 characters breaks NameLength. For example, a 256-character name is
		/// stored but leaves the object invalid until it is shortened. The second comma-separated
		/// part of each message key names the field label.
		/// </summary>
		public string Name
		{
			get{return mName;}
			set
			{
                if (bReadOnly) ThrowSetError();
                if (mName != value)
                {
                    mName = value; 
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Project.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Project.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
			}
		}
        /// <summary>
        /// Exposed as object through SmartDate.DBValue so a database-style value can be read or
        /// assigned. AyaBizUtils.SmartDateEquals decides whether the incoming value differs, so an
        /// equal date does not dirty the object.
        /// </summary>
        public object DateCompleted
        {
            get { return mDateCompleted.DBValue; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mDateCompleted, value))
                {
                    mDateCompleted.DBValue = value;
                    MarkDirty();
                }
            }
        }
        public string AccountNumber
        {
            get { return mAccountNumber; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mAccountNumber != value)
                {
                    mAccountNumber = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Works like DateCompleted. Note that the constructor seeds this one with the current
        /// working date, while DateCompleted starts as an unset SmartDate.
        /// </summary>
        public object DateStarted
        {
            get { return mDateStarted.DBValue; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (!AyaBizUtils.SmartDateEquals(mDateStarted, value))
                {
                    mDateStarted.DBValue = value;
                    MarkDirty();
                }
            }
        }
        public Guid ProjectOverseerID
        {
            get { return mProjectOverseerID; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mProjectOverseerID != value)
                {
                    mProjectOverseerID = value;
                    MarkDirty();
                }
            }
        }
        /// <summary>
        /// Setting Guid.Empty breaks RegionIDRequired. The constructor writes the default region
        /// straight into the field, so this rule is only evaluated on later assignments.
        /// </summary>
        public Guid RegionID
        {
            get { return mRegionID; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mRegionID != value)
                {
                    mRegionID = value;
                    BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", value == Guid.Empty);
                    MarkDirty();
                }
            }

        }
		/// <summary>
		/// Custom1 through Custom0 share one pattern: each is capped at 500 characters by its own
		/// length rule. Each is also stored, searched and split into keywords alongside the
		/// standard fields.
		/// </summary>
		public string Custom1
		{
			get{return mCustom1;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom1 != value)
				{
					mCustom1 = value;
					BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom1", "Custom1", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom2
		{
			get{return mCustom2;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom2 != value)
				{
					mCustom2 = value;
					BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom2", "Custom2", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom3
		{
			get{return mCustom3;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom3 != value)
				{
					mCustom3 = value;
					BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom3", "Custom3", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom4
		{
			get{return mCustom4;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom4 != value)
				{
					mCustom4 = value;
					BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom4", "Custom4", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom5
		{
			get{return mCustom5;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom5 != value)
				{
					mCustom5 = value;
					BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom5", "Custom5", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom6
		{
			get{return mCustom6;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom6 != value)
				{
					mCustom6 = value;
					BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom6", "Custom6", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom7
		{
			get{return mCustom7;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom7 != value)
				{
					mCustom7 = value;
					BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom7", "Custom7", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom8
		{
			get{return mCustom8;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom8 != value)
				{
					mCustom8 = value;
					BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom8", "Custom8", value.Length > 500);
					MarkDirty();
				}
			}
		}
		public string Custom9
		{
			get{return mCustom9;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom9 != value)
				{
					mCustom9 = value;
					BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom9", "Custom9", value.Length > 500);
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Custom0 is numbered last but is treated like the others. GetSearchResult appends it
		/// before Custom1 when building the search text.
		/// </summary>
		public string Custom0
		{
			get{return mCustom0;}
			set
			{
				if(bReadOnly)ThrowSetError();
				if(mCustom0 != value)
				{
					mCustom0 = value;
					BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Project.Label.Custom0", "Custom0", value.Length > 500);
					MarkDirty();
				}
			}
		}
        /// <summary>
        /// Lazily cached answer for CanWiki. Null means WikiPage.ShowWikiLink has not been asked
        /// yet for this instance, so the lookup runs at most once per object.
        /// </summary>
        private bool? bCanWiki;
        public bool CanWiki
        {
            get
            {
                if (!bCanWiki.HasValue)
                    bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.Project, mID);
                return bCanWiki.Value;
            }
        }

		#endregion
	
        /// <summary>
        /// Shared by all setters. It formats the localized "not authorized to change" message with
        /// the localized object name and throws it as a SecurityException.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Project")));
        }
        //************************************************
        #region constructor
        private Project()
        {
            // Must be cleared before the Active and Name setters run below, because those setters
            // throw while the flag is set.
            bReadOnly = false;
            mID = Guid.NewGuid();
            // Goes through the setter rather than the field, so the new object is marked dirty
            // from the start.
            Active = true;
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mDocs = AssignedDocs.NewItems();

            mDateStarted = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mDateCompleted = new SmartDate();
            mProjectOverseerID = Guid.Empty;
            // Because mName starts as null, assigning "" counts as a change and runs the rules.
            // The empty name breaks NameRequired, so a brand-new project is invalid until a name
            // is set.
            Name = "";
            // Assigned directly to the field, so no RegionIDRequired check happens here.
            mRegionID = Region.DefaultRegionID;
        }

        #endregion
        #region ToString Equals GetHashCode Construct
        public override string ToString()
        {
            return "Project" + mID.ToString();
        }
        /// <summary>
        /// Two projects are equal only when they are of exactly the same runtime type and share an
        /// ID. Field values are not compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }
            Project comparitor = (Project)obj;

            return mID == comparitor.mID;
        }
        /// <summary>
        /// Hashes the same "Project" + ID string that ToString returns, which keeps the hash
        /// consistent with Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return ("Project" + mID.ToString()).GetHashCode();
        }
        #endregion
        #region SearchResult
        //*************************************************************
        /// <summary>
        /// This method executes a simple SQL statement for the object in a SearchResult structure
        /// The SearchResult structure provides a normalized view into searchable fields
        /// 
        /// THIS RETURNS JUST THE BAREBONES INTERNAL SEARCH RESULT, THE WRAPPER
        /// LIFTS THIS INTO THE APPROPRIATE OBJECT
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="searchTerms"></param>
        /// <returns></returns>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Users below ReadOnly get an empty SearchResult instead of an exception, so search
            // listings simply omit the project.
            if (AyaBizUtils.Right("Object.Project") < (int)SecurityLevelTypes.ReadOnly)
                return new SearchResult();

            SearchResult result = new SearchResult();
            StringBuilder searchCorpus = new StringBuilder();
            // Declared outside the try so the finally block can close the reader on every path,
            // including the early empty returns below.
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aRegionID, aCreated, aModified, aCreator, "
                    + "aModifier, aName,  aNotes, AACCOUNTNUMBER, aCustom1, aCustom2, aCustom3,  "
                    + "aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9,  "
                + "aCustom0 "
                + "FROM aProject WHERE (aID = @ID)", ID);

                // A missing row also yields an empty result rather than an error.
                if (!dr.Read())
                    return new SearchResult();

                //check that the parent is available to this user
                if (!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
                    return new SearchResult();


                // The name becomes the hit's description and also starts the search text. Each
                // later field is appended with a single space as separator.
                result.Description = dr.GetString("aName");
                searchCorpus.Append(result.Description);
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aNotes"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("AACCOUNTNUMBER"));
                searchCorpus.Append(" ");

                //custom fields
                searchCorpus.Append(dr.GetString("aCustom0"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom1"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom2"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom3"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom4"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom5"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom6"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom7"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom8"));
                searchCorpus.Append(" ");
                searchCorpus.Append(dr.GetString("aCustom9"));

                // Stored dates are converted to local time, as in DataPortal_Fetch.
                result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                result.Creator = dr.GetGuid("aCreator");
                result.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                if (dr != null) dr.Close();
            }
            // Create and invoke the extraction ranking utility
            ExtractAndRank ExRank = new ExtractAndRank();
            // The joined text is trimmed and handed with the search terms to ExtractAndRank, which
            // supplies both the extract snippet and the ranking copied into the result.
            ExRank.Process(searchCorpus.ToString().Trim(), searchTerms);
            result.Extract = ExRank.Extract;
            result.Rank = ExRank.Ranking;
            // The project is its own ancestor root object, so the hit points back to this
            // project's ID and type.
            result.AncestorRootObjectID = ID;
            result.AncestorRootObjectType = RootObjectTypes.Project;
            return result;
        }

        #endregion
        //************************************************
        #region Business Rules
		#endregion 
		//************************************************
		#region Factory Methods

        public static Project DuplicateItem(Guid ProjectID)
        {
            return null;
        }

        public static Project NewItem()
		{
            // Creating requires a right strictly above ReadOnly. Anything lower throws a localized
            // "not authorized to create" SecurityException.
            if (AyaBizUtils.Right("Object.Project") > (int)SecurityLevelTypes.ReadOnly)
			    return new Project();

            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Project")));
		}
		
		/// <summary>
		/// The special NewObjectGuid short-circuits to NewItem, so creation rights apply instead of
		/// retrieval rights. Any other ID needs a right above NoAccess and is loaded through
		/// DataPortal_Fetch.
		/// </summary>
		public static Project GetItem(Guid _ID)
		{
			// return flat NewObject object
			if(_ID == AyaBizUtils.NewObjectGuid) return NewItem();

            if (AyaBizUtils.Right("Object.Project") > (int)SecurityLevelTypes.NoAccess)
                return (Project)DataPortal.Fetch(new Criteria(_ID));

            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Project")));
		}

        /// <summary>
        /// Deleting requires a right strictly above ReadWrite. The deletion itself runs in
        /// DataPortal_Delete by ID, without loading the object.
        /// </summary>
        public static void DeleteItem(Guid _ID)
        {
            if (AyaBizUtils.Right("Object.Project") > (int)SecurityLevelTypes.ReadWrite)
                DataPortal.Delete(new Criteria(_ID));
            else
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Project")));
        }
        /// <summary>
        /// Looks up the ID of the row whose name column matches Name, delegating entirely to
        /// GuidFetcher with the table and column names.
        /// </summary>
        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem("APROJECT", "ANAME", Name);
        }

		#endregion
		//************************************************
		#region DataPortal methods


        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Carries only the project ID into DataPortal_Fetch and DataPortal_Delete, which cast
            /// the incoming object back to this type.
            /// </summary>
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }




        protected override void DataPortal_Fetch(object Criteria)
        {
            // Cleared before loading so that the Name setter call below does not throw for a
            // reused instance.
            bReadOnly = false;
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aProject WHERE aID=@ID;", crit.ID);
                // No matching row is reported through DBUtil.ThrowFetchError, with the requested
                // ID in the message.
                if (!(dr.Read())) DBUtil.ThrowFetchError("Project ID: " + crit.ID.ToString());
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

                //Ok!
                mActive = dr.GetBoolean("AACTIVE");
                mNotes = dr.GetString("aNotes");
                // Name is the only loaded value routed through its setter, so the name rules are
                // evaluated against the stored value. The dirty mark this may set is cleared by
                // MarkOld after loading.
                Name = dr.GetString("aName");
                mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                mDateStarted = DBUtil.ToLocal(dr.GetSmartDate("aDateStarted"));
                mDateCompleted = DBUtil.ToLocal(dr.GetSmartDate("aDateCompleted"));
                mProjectOverseerID = dr.GetGuid("aProjectOverseerID");
                mRegionID = dr.GetGuid("aRegionID");

                // The first reader is closed before the same variable is reused for the
                // assigned-document query. The finally block then closes whatever reader is
                // current.
                if (dr != null) dr.Close();

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=19);", crit.ID);
                // The document reader is handed to AssignedDocs.GetItems, which builds the child
                // list from it.
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Project, RootObjectTypes.Project);

                if (dr != null) dr.Close();
            }
            finally
            {
                if (dr != null) dr.Close();
            }

            // Marks the object as existing and clean, undoing the dirty flag set by the Name
            // setter during loading.
            MarkOld();
            // The read-only flag is set only after loading, so users below ReadWrite can view the
            // project but any setter throws.
            bReadOnly = AyaBizUtils.Right("Object.Project") < (int)SecurityLevelTypes.ReadWrite;
        }






        protected override void DataPortal_Update()
        {
            // Every path for an existing row, delete or save, first runs DBUtil.CheckSafeToUpdate
            // with the modified stamp loaded earlier. New objects skip it because they have no
            // stored row yet.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aProject");

            if (IsDeleted)
            {
                // An object that was never stored needs no SQL, so deleting it only resets state.
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aProject WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        // The row delete, keyword removal and document removal share one
                        // transaction, so a failure in any step rolls back all three before the
                        // exception is rethrown.
                        IDbTransaction tr = cn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cm, tr);
                            DBUtil.RemoveKeywords(tr, RootObjectTypes.Project, mID);
                            DBUtil.RemoveDocs(tr, RootObjectTypes.Project, mID);

                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;// will ultimately be handled by the client (server exception)
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                }
                // After a deletion the object is marked new again, so a later save of this
                // instance would insert rather than update.
                MarkNew();
            }
            else
            {
                // A single timestamp is taken up front. It is written as the modified date and
                // only copied into mModified after the commit succeeds.
                System.DateTime dt = DBUtil.CurrentWorkingDateTime;
                string SQL = "";
                DBCommandWrapper cm = null;

                if (IsNew)
                {
                    SQL = "INSERT INTO aProject ("
                        + "aID, "
                        + "aName, "
                        + "aDateCompleted, "
                        + "aNotes, "
                        + "aProjectOverseerID, "
                        + "AACCOUNTNUMBER, "
                        + "aDateStarted, "
                        + "AACTIVE, "
                        + "aCreated, "
                        + "aModified, "
                        + "aCreator, "
                        + "aModifier, "
                        + "aRegionID, "
                        + "aCustom1, "
                        + "aCustom2, "
                        + "aCustom3, "
                        + "aCustom4, "
                        + "aCustom5, "
                        + "aCustom6, "
                        + "aCustom7, "
                        + "aCustom8, "
                        + "aCustom9, "
                        + "aCustom0 "
                        + ") VALUES ("
                        + "@ID,"
                        + "@Name,"
                        + "@DateCompleted,"
                        + "@Notes,"
                        + "@ProjectOverseerID,"
                        + "@AccountNumber,"
                        + "@DateStarted,"
                        + "@Active,"
                        + "@Created,"
                        + "@Modified,"
                        + "@CurrentUserID,"
                        + "@CurrentUserID,"
                        + "@RegionID,"
                        + "@Custom1,"
                        + "@Custom2,"
                        + "@Custom3,"
                        + "@Custom4,"
                        + "@Custom5,"
                        + "@Custom6,"
                        + "@Custom7,"
                        + "@Custom8,"
                        + "@Custom9,"
                        + "@Custom0)";
                }
                else
                {
                    // The update leaves aCreated and aCreator untouched and records the current
                    // user only as modifier. The @Created parameter added below is used by the
                    // INSERT alone.
                    SQL = "UPDATE aProject SET "
                    + "aID=@ID, "
                    + "aName=@Name, "
                    + "aDateCompleted=@DateCompleted, "
                    + "aNotes=@Notes, "
                    + "aProjectOverseerID=@ProjectOverseerID, "
                    + "AACCOUNTNUMBER=@AccountNumber, "
                    + "aDateStarted=@DateStarted, "
                    + "AACTIVE=@Active, "
                    + "aModifier=@CurrentUserID, "
                    + "aModified=@Modified, "
                    + "aRegionID=@RegionID, "
                    + "aCustom1=@Custom1, "
                    + "aCustom2=@Custom2, "
                    + "aCustom3=@Custom3, "
                    + "aCustom4=@Custom4, "
                    + "aCustom5=@Custom5, "
                    + "aCustom6=@Custom6, "
                    + "aCustom7=@Custom7, "
                    + "aCustom8=@Custom8, "
                    + "aCustom9=@Custom9, "
                    + "aCustom0=@Custom0 "
                    + "WHERE aID=@ID";
                }
                cm = DBUtil.GetCommandFromSQL(SQL);
                // Always insert these
                cm.AddInParameter("@ID", DbType.Guid, mID);
                cm.AddInParameter("@Active", DbType.Boolean, mActive);
                cm.AddLargeStringInParameter("@Notes", mNotes);
                cm.AddInParameter("@Name", DbType.String, mName);
                cm.AddInParameter("@AccountNumber", DbType.String, mAccountNumber);
                // Local dates are converted to UTC before they are written. An unset SmartDate
                // passes through as its DBValue rather than as a real date.
                cm.AddInParameter("@DateStarted", DbType.DateTime, DBUtil.ToUTC(mDateStarted).DBValue);
                cm.AddInParameter("@DateCompleted", DbType.DateTime, DBUtil.ToUTC(mDateCompleted).DBValue);
                cm.AddInParameter("@ProjectOverseerID", DbType.Guid, mProjectOverseerID);
                cm.AddInParameter("@RegionID", DbType.Guid, mRegionID);
                cm.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue); ;
                cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dt));
                cm.AddLargeStringInParameter("@Custom1", mCustom1);
                cm.AddLargeStringInParameter("@Custom2", mCustom2);
                cm.AddLargeStringInParameter("@Custom3", mCustom3);
                cm.AddLargeStringInParameter("@Custom4", mCustom4);
                cm.AddLargeStringInParameter("@Custom5", mCustom5);
                cm.AddLargeStringInParameter("@Custom6", mCustom6);
                cm.AddLargeStringInParameter("@Custom7", mCustom7);
                cm.AddLargeStringInParameter("@Custom8", mCustom8);
                cm.AddLargeStringInParameter("@Custom9", mCustom9);
                cm.AddLargeStringInParameter("@Custom0", mCustom0);

                using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
                {
                    cn.Open();
                    IDbTransaction tr = cn.BeginTransaction();
                    try
                    {
                        DBUtil.DB.ExecuteNonQuery(cm, tr);
                        // Child documents are saved within the same transaction, so a failure
                        // there also rolls back the project row.
                        mDocs.Update(tr);

                        // Keywords are rebuilt from the notes, name, account number and all ten
                        // custom fields, split by AyaBizUtils.Break. IsNew is passed because it is
                        // still true at this point; MarkOld only runs afterwards.
                        DBUtil.ProcessKeywords(tr,mID, RootObjectTypes.Project, IsNew, AyaBizUtils.Break(false, mNotes, mName, mAccountNumber, mCustom1, mCustom2, mCustom3, mCustom4, mCustom5, mCustom6, mCustom7, mCustom8, mCustom9,mCustom0));


                        MarkOld();

                        tr.Commit();
                        // The in-memory stamp is advanced only after the commit, so the next
                        // CheckSafeToUpdate compares against the value just written.
                        mModified.Date = dt;
                    }
                    catch
                    {
                        tr.Rollback();
                        throw;// will ultimately be handled by the client (server exception)
                    }
                    finally
                    {
                        cn.Close();
                    }
                }

            }
        }
		/// <summary>
		/// Deletes by ID alone, without loading the object or checking the modified stamp. Row,
		/// keywords and documents are removed in one transaction, as in the deletion branch of
		/// DataPortal_Update.
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;

            DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aProject WHERE aID = @ID;");
			cm.AddInParameter("@ID", DbType.Guid, crit.ID);
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cm,tr);
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.Project, crit.ID);
                    DBUtil.RemoveDocs(tr, RootObjectTypes.Project, crit.ID);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;// will ultimately be handled by the client (server exception)
                }
                finally
                {
                    cn.Close();
                }
            }

		}
        #endregion

        #region validation/dirty
        /// <summary>
        /// The project counts as valid only if both its own broken rules and the assigned-document
        /// collection are valid.
        /// </summary>
        public override bool IsValid
        {
            get { return base.IsValid && mDocs.IsValid; }
        }
        /// <summary>
        /// Changes made only to child documents also make the project dirty, so such edits still
        /// lead to a save.
        /// </summary>
        public override bool IsDirty
        {
            get { return base.IsDirty || mDocs.IsDirty; }
        }
        #endregion
    }
}
