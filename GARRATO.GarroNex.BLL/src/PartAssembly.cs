using System;
using System.Text;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// PartAssembly (editable child object).<br/>
	/// This is a generated <see cref="PartAssembly"/> business object.
	/// </summary>
	/// <remarks>
	/// This class is an item of <see cref="PartAssemblies"/> collection.
	/// </remarks>
	[Serializable]
	public class PartAssembly : BusinessBase
	{
        bool bReadOnly = false;

        public Guid ID
        {
            get { return mID; }
        }
        public string Created
        {
            get { return mCreated.ToString(); }
        }
        public string Modified
        {
            get { return mModified.ToString(); }
        }
        public Guid Creator
        {
            get { return mCreator; }
        }
        public Guid Modifier
        {
            get { return mModifier; }
        }



		#region Business Methods
        private Guid mID;


		/// <summary>
		/// Maintains metadata about <see cref="Name"/> property.
		/// </summary>
		private string mName;
        
        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mName != value)
                {
                    mName = value;
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,PartAssembly.Label.Name", "Name", mName.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,PartAssembly.Label.Name", "Name", mName.Length > 255);
                    MarkDirty();
                }
            }
        }

        // Metadata - DB tracking fields
        private SmartDate mCreated;
        private SmartDate mModified;
        // Database audit trail ID values
        private Guid mCreator;
        private Guid mModifier;



		/// <summary>
		/// Maintains metadata about <see cref="Active"/> property.
		/// </summary>
		private bool mActive;
        
        public bool Active
        {
            get { return mActive; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mActive != value)
                {
                    mActive = value;

                    MarkDirty();
                }
            }
        }



		/// <summary>
		/// Maintains metadata about <see cref="Description"/> property.
		/// </summary>
		private string mDescription = "";
        
        public string Description
        {
            get { return mDescription; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                if (mDescription != value)
                {
                    mDescription = value;

                    MarkDirty();
                }
            }
        }

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PartAssembly")));
        }
		#endregion


		#region Validation Rules

		/// <summary>
		/// No direct creation, this class is a child of the owner
		/// </summary>
		private PartAssembly() 
		{
			/* require use of factory methods */
			MarkAsChild();
            bReadOnly = false;

            //SET PK TO NEW GUID (so client knows it right away without reresh from server or worry over passing around temporary id's while client is manipulating the object or object tree)
            mID = System.Guid.NewGuid();
			
			Name = "";
            Active = true;

            

            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }

		#region Object methods
		
		public override string ToString()
		{
            return "PartAssembly" + mID.ToString();
		}
		public override bool Equals(object obj)
		{
			if (obj == null || this.GetType() != obj.GetType())
				return false;

            PartAssembly p = (PartAssembly) obj;
            return (mID == p.mID);
		}

        public override int GetHashCode()
        {
            return ("PartAssembly" + mID.ToString()).GetHashCode();
        }
		#endregion
		#endregion

        #region Search

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {//Search snippet
            if (AyaBizUtils.Right("Object.PartAssembly") < (long)SecurityLevelTypes.ReadOnly) return new SearchResult();

            //IN: ID and search terms array
            //OUT: extract and ranking

            SearchResult ret = new SearchResult();

            //Build text for parsing
            StringBuilder srcText = new StringBuilder();
			SafeDataReader dr = null;

			try
			{
				//Create the reader with a single record
                dr = DBUtil.GetReaderFromSQLString(@"SELECT aCreated, aModified, aCreator, aModifier, aName, aDescription FROM aPartAssembly WHERE (aID = @ID)", ID);
                if (!dr.Read()) return new SearchResult();
                //Get description text
                ret.Description = dr.GetString("aName");
                srcText.Append(ret.Description);
                srcText.Append(" ");
                srcText.Append(dr.GetString("aDescription"));
                //Get audit values
                ret.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                ret.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                ret.Creator = dr.GetGuid("aCreator");
                ret.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                if (dr != null) dr.Close();
            }

            //Get Extract and Rank
            ExtractAndRank ExRank = new ExtractAndRank();
            ExRank.Process(srcText.ToString().Trim(), searchTerms);
            ret.Extract = ExRank.Extract;
            ret.Rank = ExRank.Ranking;

            ret.AncestorRootObjectID = ID;
            ret.AncestorRootObjectType = RootObjectTypes.PartAssembly;

            return ret;

        }
        #endregion

		#region Factory Methods
        /// <summary>
        /// Factory method. Creates a new PartAssembly object.
        /// </summary>
        /// <returns>A reference to the created <see cref="PartAssembly"/> object.</returns>
        internal static PartAssembly NewItem()
        {
            if(AyaBizUtils.Right("Object.PartAssembly") > (long)SecurityLevelTypes.ReadOnly)
                return new PartAssembly();
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.PartAssembly")));
        }

        /// <summary>
        /// Factory method. Loads a PartAssembly object from the given SafeDataReader.
        /// </summary>
        /// <param name="dr">The SafeDataReader to use.</param>
        /// <returns>A reference to the fetched <see cref="PartAssembly"/> object.</returns>
        internal static PartAssembly GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.PartAssembly") > (long)SecurityLevelTypes.NoAccess)
            {
                PartAssembly obj = new PartAssembly();
                obj.Fetch(dr);
                return obj;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PartAssembly")));

        }
        #endregion


        #region Get ID From Name
        public static Guid GetIDFromName(string Name)
        {
            return GuidFetcher.GetItem( "APARTASSEMBLY", "ANAME",Name);
        }
        #endregion

		#region Data Access

        #region From SQL
        /// <summary>
        /// Loads a <see cref="PartAssembly"/> object from the given SafeDataReader.
        /// </summary>
        /// <param name="dr">The SafeDataReader to use.</param>
        private void Fetch(SafeDataReader dr)
        {
            // value properties
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Active = dr.GetBoolean("AACTIVE");
            Name = dr.GetString("aName");
			Description = dr.GetString("aDescription");
            MarkOld();

            bReadOnly = AyaBizUtils.Right("Object.PartAssembly") < (long)SecurityLevelTypes.ReadWrite;
        }

        /// <summary>
        /// Inserts, updates or deletes this <see cref="PartAssembly"/> object in the database.
        /// </summary>
        /// <param name="tr">The SqlTransaction to use.</param>
        internal void Update(System.Data.IDbTransaction tr)
        {
            if (!IsDirty)
                return;
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPartAssembly");

            if (IsDeleted)
            {
                
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL(
                        @"DELETE FROM aPartAssembly WHERE aID = @ID;");
                    cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);

                    //delete keyword associations
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.PartAssembly, mID);
                }
                

                MarkNew();

            }
            else
            {
                DateTime thisDate = DBUtil.CurrentWorkingDateTime;
                DBCommandWrapper cm = null;
                
                
                if (IsNew)
                {   //INSERT
                    cm = DBUtil.GetCommandFromSQL(@"INSERT INTO aPartAssembly (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Active, @Name,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {//UPDATE
                    cm = DBUtil.GetCommandFromSQL(
                        @"UPDATE aPartAssembly SET aID=@ID, AACTIVE=@Active, aName=@Name, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                }
                //Value properties
                cm.AddInParameter("@Active", System.Data.DbType.Boolean, mActive);
                cm.AddLargeStringInParameter("@Description", mDescription);
                
                cm.AddInParameter("@Name", System.Data.DbType.String, mName);
                cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);

                cm.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, base.CurrentUserID);
                cm.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
                cm.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(thisDate));

                
                    DBUtil.DB.ExecuteNonQuery(cm, tr);

                DBUtil.ProcessKeywords(
                    tr, mID, RootObjectTypes.PartAssembly, IsNew,
                    AyaBizUtils.Break(false, mName, mDescription));
                
                MarkOld();
                mModified.Date = thisDate;
            }
        }
        #endregion


        #endregion

    }
}
