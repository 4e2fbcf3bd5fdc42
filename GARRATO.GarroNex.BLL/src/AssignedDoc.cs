/*
 * Represents one URL and description attached to a parent record, identified by RootObjectID plus
 * RootObjectType, as a CSLA child object. Instances come only from NewItem (right above 2) or
 * GetItem (right above 1), and GetItem fills the object through Fetch. Fetch sets bReadOnly when
 * the right for the exact type is below 3, after which the guarded setters throw. Update writes
 * the row inside the caller's transaction, deleting, inserting or updating it and maintaining
 * keyword records. GetSearchResult is a separate static path that reads one row by ID, filters it
 * by region and right, and ranks the URL and description against the search terms.
 */
using System;
using System.Data;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Text;
using System.Security.Principal;
using System.Security.Cryptography;
using System.Net.NetworkInformation;//MAC ADDRESS MAGIC (not sure why it wants System.Net.Networkinformation not System.NetworkInformation)
using System.Net.Security;
using System.ComponentModel;
using System.Net.Mail;
using System.Xml.Schema;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// GarroNex AssignedDoc OBJECT
    /// Business rules, data access and validation code
    /// </summary>
    [Serializable()]
    public class AssignedDoc : BusinessBase
    {
        #region Business Methods
        //BizObjOnly:Start(GlobalMembers)
        private bool bReadOnly = false;
        /// <summary>
        /// Identity used by Equals and GetHashCode; the constructor gives it a fresh Guid, and
        /// Fetch overwrites it with the stored aID.
        /// </summary>
        private Guid mID;
        private Guid mRootObjectID;
        /// <summary>
        /// Persisted as Int16 in aRootObjectType and cast back on read.
        /// </summary>
        private RootObjectTypes mRootObjectType;
        
        private SmartDate mCreated = new SmartDate();
        private SmartDate mModified = new SmartDate();
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Null until the constructor assigns "" through the URL setter, so the Length checks in
        /// that setter never see null.
        /// </summary>
        private string mURL;
        private string mDescription = "";

        /// <summary>
        /// Type used for rights lookups, kept apart from mRootObjectType; it is never written to
        /// the table.
        /// </summary>
        private RootObjectTypes mExactObjectType = RootObjectTypes.Nothing;

        /// <summary>
        /// Private so that creation goes through NewItem or GetItem, where the rights checks
        /// happen; MarkAsChild means the object is saved by its owner calling Update with a
        /// transaction.
        /// </summary>
        private AssignedDoc()
        {
            /* require use of factory methods */

            MarkAsChild();

            //ASSIGN NEW ID
            bReadOnly = false;  //mis-ordering fix
            mID = System.Guid.NewGuid();

            //MAKE SURE STRINGS AREN"T NULL
            URL = "";

            //MAKE SURE MACHINE TIME AND TIME ON GarroNex SERVER DERIVED DATES ARE SAME
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            // Left empty for a new object; the timestamp check in Update runs only when the object
            // is not new, so this value is never compared.
            mModified = new SmartDate();
            // Both start as the current thread user; Update writes CurrentUserID as creator and
            // modifier on insert.
            mCreator = User.CurrentThreadUserID;
            mModifier = User.CurrentThreadUserID;

            mExactObjectType = RootObjectTypes.Nothing;

        }


        //ACCESSORS AND MUTATORS

        /// <summary>
        /// Id
        /// </summary>
        public Guid ID
        {
            get
            {
                return mID;
            }
        }//eoprop

        /// <summary>
        /// Type of parent entity this document is attached to (AssignedDoc is a member of a group of classes that are not derived from AyaType since their real type is different each time and there's not enough info to call a factory method on the actual classes, this is the only compromise I could find)
        /// </summary>
        public RootObjectTypes RootObjectType
        {
            get
            {
                return mRootObjectType;
            }
            set
            {
                // ThrowSetError always throws, so the return below it is never reached.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                // Only a real change marks the object dirty, so assigning the same value leaves
                // IsDirty as it was.
                if (mRootObjectType != value)
                {
                    mRootObjectType = value;
                    MarkDirty();
                }
            }
        }//eoprop


        /// <summary>
        /// ID of parent entity this document is attached to
        /// </summary>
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
                    MarkDirty();
                }
            }
        }//eoprop



        /// <summary>
        /// Caller by main object supply it's proper type for role checking
        /// </summary>
        public RootObjectTypes ExactRootObjectType
        {
            get
            {
                return mExactObjectType;
            }
            set
            {
                // Has no read-only guard and does not mark the object dirty, because the value is
                // not persisted.
                mExactObjectType = value;
            }
        }//eoprop



        /// <summary>
        /// Created
        /// </summary>
        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }//eoprop

        /// <summary>
        /// DateModified
        /// </summary>
        public string Modified
        {
            get
            {
                return mModified.ToString();
            }
        }//eoprop


        public Guid Creator
        {
            get
            {
                return mCreator;
            }

        }//eoprop

        public Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }//eoprop


        /// <summary>
        /// Description
        /// </summary>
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

                    // Asserting with a true condition breaks the rule and a false one clears it;
                    // for example, 256 characters breaks it and 255 passes.
                    BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,AssignedDoc.Label.Description", "Description", (mDescription.Length > 255));
                    MarkDirty();
                }
            }
        }//eoprop



        /// <summary>
        /// URL
        /// </summary>
        public string URL
        {
            get
            {
                return mURL;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                if (mURL != value)
                {
                    mURL = value;
                    // The first assignment of "" in the constructor breaks this rule, so a new
                    // item is invalid until a URL is set.
                    BrokenRules.Assert("URLRequired", "Error.Object.RequiredFieldEmpty,AssignedDoc.Label.URL", "URL", mURL.Length == 0);
                    // The upper bound is 3500 characters, so 3501 breaks the rule.
                    BrokenRules.Assert("URLLength", "Error.Object.FieldLengthExceeded,AssignedDoc.Label.URL,3500", "URL", (mURL.Length > 3500));
                    MarkDirty();
                }
            }
        }//eoprop


        private void ThrowSetError()
        {
            // Builds the message by formatting the localized object name into the localized
            // not-authorized text.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.AssignedDoc")));
        }//eofunc
        //BizObjOnly:End(GlobalMembers)

        /// <summary>
        /// Override ToString to show something meaningful
        /// </summary>
        public override string ToString()
        {
            //BizObjOnly:Start(ToString)
            //BizObjOnly:End(ToString)
            return "AssignedDoc" + mID.ToString();
        }

        public override bool Equals(object obj)
        {
            //BizObjOnly:Start(Equals)
            //BizObjOnly:End(Equals)

            if (obj == null || this.GetType() != obj.GetType())
                return false;

            //BizObjOnly:Start(Equals2)
            AssignedDoc compare = (AssignedDoc)obj;
            // Compares by ID only, so two instances loaded from the same row are equal even if one
            // has been edited.
            return (this.mID == compare.mID);
            //BizObjOnly:End(Equals2)

        }

        /// <summary>
        /// Hashes the same string that ToString returns, so the hash depends only on mID and stays
        /// consistent with Equals.
        /// </summary>
        public override int GetHashCode()
        {
            //BizObjOnly:Start(GetHashCode)
            //BizObjOnly:End(GetHashCode)
            return (("AssignedDoc" + mID.ToString()).GetHashCode());
        }

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            //BizObjOnly:Start(GetSearchResult)

            SearchResult s = new SearchResult();

            StringBuilder textSearch = new StringBuilder();
            SafeDataReader dr = null;
            try
            {
                // Reads at most one row, the one whose aID matches the argument.
                dr = DBUtil.GetReaderFromSQLString("SELECT aCreated, aModified, aCreator, aModifier, aRootObjectID, aRootObjectType, aURL, aDescription FROM AASSIGNEDDOC WHERE (aID = @ID)"
                   , ID);

                if (!dr.Read())
                {
                    // An unknown ID yields the default SearchResult rather than an exception.
                    return default(SearchResult);
                }

                s.Description = dr.GetString("aDescription");
                // The searchable text is the URL, a space, then the description; for example,
                // "a.htm" and "spec" give "a.htm spec".
                textSearch.Append(dr.GetString("aURL"));
		        textSearch.Append(" ");
		        textSearch.Append(s.Description);
		        s.AncestorRootObjectID = dr.GetGuid("aRootObjectID");
                s.AncestorRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                

                // Stored dates are converted to local time, mirroring the ToUTC conversion in
                // Update.
                s.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                s.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                s.Creator = dr.GetGuid("aCreator");
                s.Modifier = dr.GetGuid("aModifier");



            }
            finally
            {
                // Runs on early return and on exceptions alike, so the reader is closed on every
                // path.
                if (dr != null)
                    dr.Close();
            }


            //DETERMINE IF THIS TURKEY IS OP IN WITH THIS OBJECT

            if (!AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(s.AncestorRootObjectType, s.AncestorRootObjectID))))
            {
                // Region visibility is taken from the parent record's type and ID, so the document
                // is shown only if its parent is.
                return default(SearchResult);
            }
            
            // A right below 2 on the parent's object type hides the result; for example, a right
            // of 1 excludes it.
            if(AyaBizUtils.Right("Object."+(s.AncestorRootObjectType).ToString()) < 2)
            {
                return default(SearchResult);
            }


            ExtractAndRank sre = new ExtractAndRank();
            // The text is trimmed before ranking, so an empty description adds no trailing space.
            sre.Process(textSearch.ToString().Trim(), searchTerms);
            s.Extract = sre.Extract;
            s.Rank = sre.Ranking;

            return s;




            //BizObjOnly:End(GetSearchResult)
        }


        /// <summary>
        /// NewItem
        /// </summary>
        internal static AssignedDoc NewItem(RootObjectTypes ObjectType, RootObjectTypes ExactObjectType)
        {
            // Creation needs a right of at least 3 on the exact type; the parent collection sets
            // RootObjectID and RootObjectType after this returns.
            if (AyaBizUtils.Right(ExactObjectType) > 2)
            {
                AssignedDoc temp = new AssignedDoc();
                //BizObjOnly:Start(Newx)
                //BizObjOnly:End(Newx)
                return temp;
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.AssignedDoc")));
            }
        }//eofunc


        /// <summary>
        /// Load from data reader
        /// </summary>
        internal static AssignedDoc GetItem(SafeDataReader dr, RootObjectTypes ObjectType, RootObjectTypes ExactObjectType)
        {
            // Reading needs a right of at least 2; a right of exactly 2 loads the object but
            // leaves it read-only through Fetch.
            if (AyaBizUtils.Right(ExactObjectType) > 1)
            {
                AssignedDoc temp = new AssignedDoc();
                temp.Fetch(dr, ExactObjectType);
                //BizObjOnly:Start(Get)

                //BizObjOnly:End(Get)
                return temp;
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.AssignedDoc")));
            }
        }//eofunc




        /// <summary>
        /// Load from data reader
        /// </summary>
        private void Fetch(SafeDataReader dr, RootObjectTypes ExactObjectType)
        {
            // Dates are converted from stored UTC to local time, so mModified is in the same form
            // as the value written back after a save.
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");
            mRootObjectID = dr.GetGuid("aRootObjectID");
            mRootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");

            mExactObjectType = ExactObjectType;

            mDescription = dr.GetString("aDescription");
            // Goes through the setter so the URL rules are asserted; bReadOnly is still false here
            // from the constructor, which is why this must come before the read-only flag is set.
            URL = dr.GetString("aURL");

            // For example, a right of 2 gives a read-only object and 3 gives an editable one.
            bReadOnly = (AyaBizUtils.Right(ExactObjectType) < 3);

            //BizObjOnly:Start(Fetch)
            //BizObjOnly:End(Fetch)

            MarkOld();

        }//eofunc




        /// <summary>
        /// Save this object
        /// </summary>
        internal void Update(IDbTransaction tr)
        {

            // A clean object is skipped entirely, including the timestamp check.
            if (!IsDirty)
                return;

            //BizObjOnly:Start(PreUpdate)

            //BizObjOnly:End(PreUpdate)



            //GET TIME HERE SO IT CAN BE SET ON THIS OBJECT TOO
            System.DateTime Modified = DBUtil.CurrentWorkingDateTime;

            //CHECK TIMESTAMP
            if (!IsNew)
            {
                // Compares the mModified loaded at fetch time against the stored row within the
                // same transaction before any write.
                DBUtil.CheckSafeToUpdateInsideTransaction(mModified.Date, mID, "AASSIGNEDDOC", tr);
            }


            DBCommandWrapper cm = null;

            //HANLDE DELETE
            //----------------
            if (this.IsDeleted)
            {
                // A deleted object that was never saved has no row, so only its flags are reset.
                if (!IsNew)
                {
                    // zap the obj
                    cm = DBUtil.GetCommandFromSQL("DELETE FROM AASSIGNEDDOC WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid,mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);

                    //REMOVE ANY KEYWORD RECORDS
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.AssignedDocument, ID); 

                }
                // Resets the object to new after deletion, so a later save would insert it rather
                // than update a row that no longer exists.
                MarkNew();
                return; //BAIL OUT
            }



            //COMMAND OBJECT
            cm = null;
            // New objects are inserted with creator and modifier set; existing ones update every
            // column except aCreated and aCreator.
            if (this.IsNew)
                cm = DBUtil.GetCommandFromSQL("INSERT INTO AASSIGNEDDOC (aRootObjectID,aRootObjectType, aID, aURL, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@RootObjectID,@RootObjectType, @ID, @URL,@Description, @Created, @Modified, @CurrentUserID,@CurrentUserID)");
            else
                cm = DBUtil.GetCommandFromSQL("UPDATE AASSIGNEDDOC SET aRootObjectID=@RootObjectID, aRootObjectType=@RootObjectType, aID=@ID, aURL=@URL, aDescription=@Description,aModified=@Modified, aModifier=@CurrentUserID WHERE aID=@ID");


            //PARAMETERS
            cm.AddInParameter("@ID", DbType.Guid, mID);
            cm.AddInParameter("@RootObjectID", DbType.Guid, mRootObjectID);
            // The enum value is sent as Int16, matching the GetInt16 cast used in Fetch.
            cm.AddInParameter("@RootObjectType", DbType.Int16, mRootObjectType);
            cm.AddInParameter("@Description", DbType.String, mDescription);
            cm.AddInParameter("@URL", DbType.String, mURL);
            cm.AddInParameter("@CurrentUserID", DbType.Guid,  CurrentUserID);
            // Both dates are converted to UTC for storage; Modified is the single time captured
            // above, so the row and this object get the same value.
            cm.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(Modified));

            //EXECUTE
            DBUtil.DB.ExecuteNonQuery(cm, tr);

            //AUTOMATION MAGIC
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.AssignedDocument, IsNew, AyaBizUtils.Break(false, mDescription, mURL));

            //BizObjOnly:Start(PostUpdate)
            //BizObjOnly:End(PostUpdate)


            MarkOld();

            // Storing the written time lets a later Update on the same instance pass the timestamp
            // check against the row it just wrote.
            mModified.Date = Modified;

        }//eofunc







        //BizObjOnly:Code//

        //BizObjOnly:Start(Non-Interface)

        //BizObjOnly:End(Non-Interface)

        #endregion//eoregion Business Methods
    }//eoc

}//eons
