/*
 * Defines an editable work order item type record and the collection that loads and saves all of
 * them. The collection's GetItems fetches every row ordered by name, and each row becomes a child
 * object through GetItem. GetItem checks the user's right level and decides whether the child's
 * setters will throw. Edits mark children dirty. DataPortal_Update then writes the deleted list
 * and the live list in one transaction, calling each child's Update, which runs DELETE, INSERT or
 * UPDATE depending on the CSLA new, deleted and dirty flags. GetSearchResult separately reads one
 * row by ID and ranks its name and description against search terms.
 */
using System;
using System.ComponentModel;
using System.Text;

using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
	public class WorkorderItemType : BusinessBase
	{
		//local vars to hold our property values
        private System.Boolean bReadOnly;		
		/// <summary>
		/// The row key, used both for SQL and for identity in Equals, GetHashCode and the
		/// collection's Remove and Contains.
		/// </summary>
		private System.Guid mID;
        private string mName;
         /// <summary>
         /// Held in local time; Update converts it with DBUtil.ToUTC before writing, and Fetch
         /// converts stored values back with DBUtil.ToLocal.
         /// </summary>
         private CSLA.SmartDate mCreated;
        private CSLA.SmartDate mModified;
        private bool mActive;
        private string mDescription = "";
       	private System.Guid mCreator;
        private System.Guid mModifier;



		private WorkorderItemType()
		{
			/* require use of factory methods */						
            MarkAsChild();
            // Must be false before the property setters below run, or they would throw through
            // ThrowSetError.
            bReadOnly = false;
            mID = System.Guid.NewGuid();
            // Going through the setter rather than the field makes mName change from null to "",
            // so the NameRequired rule is recorded as broken until a non-empty name is set.
            this.Name = "";
            this.Active = true;
            mCreated = new CSLA.SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new CSLA.SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
		}



        #region Properties
        //Readonly properies

        public System.Guid ID { get { return mID; } }

        public string Created { get { return mCreated.ToString(); } }

        public string Modified { get { return mModified.ToString(); } }

        public System.Guid Creator { get { return mCreator; } }

        public System.Guid Modifier { get { return mModifier; } }





        public string Name
		{
            get { return mName; }

			set 
			{
                // Set by Fetch when the user's right level is below 3; a blocked assignment throws
                // a SecurityException rather than being ignored.
                if (bReadOnly) { ThrowSetError(); return; }
				if (mName != value)
				{
					mName = value;
                    // Assert records the rule as broken when the condition is true and clears it
                    // when false. For example, "" breaks NameRequired, a 256-character name breaks
                    // NameLength, and "Repair" clears both.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,WorkorderItemType.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,WorkorderItemType.Label.Name", "Name", value.Length > 255);
					MarkDirty ();
				}
			}
		}

        public System.Boolean Active
		{
            get { return mActive; }

			set 
			{
                if (bReadOnly) { ThrowSetError(); return; }
				if (mActive != value)
				{
					mActive = value;
					MarkDirty ();
				}
			}
		}

        public string Description
        {
            get { return mDescription; }

            set {  
                if (bReadOnly) { ThrowSetError(); return; }
				if (mDescription != value)
				{
					mDescription = value;
					MarkDirty ();
				}
			}
        }

        #endregion Properties

        private void ThrowSetError() { throw new System.Security.SecurityException((String.Format( BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemType")))); }


	    #region Standard Methods

		// override ToString() to mae debugging easier
		public override string ToString() {return "WorkorderItemType" + mID.ToString();}

		public override bool Equals(object obj)
		{
            // Requires the exact same runtime type, then compares only IDs, so two instances
            // loaded from the same row are equal.
            if ((obj == null) || (this.GetType() != obj.GetType())) return false;
            WorkorderItemType toComp = (WorkorderItemType)obj;
            return mID == toComp.mID;
        }

		public override int GetHashCode()
		{
			// Built only from mID, so objects that are equal under Equals always hash the same.
			return ("WorkorderItemType" + mID.ToString()).GetHashCode();
		}

#endregion

        #region SEARCH

        /// <summary>
        /// Reads a single row by ID and returns default(SearchResult) when no row matches.
        /// Otherwise it fills the dates and users and lets ExtractAndRank score the name and
        /// description against the terms.
        /// </summary>
        public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
        {
            SearchResult res = new SearchResult();
            StringBuilder extractSource = new StringBuilder();
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString(@"SELECT aCreated, aModified, aCreator, aModifier, aName,  aDescription FROM aWorkorderItemType WHERE (aID = @ID)", ID))
            {
                if (!dr.Read()){ return default(SearchResult); } 

                res.Description = dr.GetString("aName");   
                // Name and description are joined with a space and later trimmed. For example,
                // name "Repair" with an empty description gives "Repair " and then "Repair".
                extractSource.Append(res.Description);
                extractSource.Append(" ");
                extractSource.Append(dr.GetString("aDescription") );

                ///housekeeping
                res.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));

                res.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));

                res.Creator = dr.GetGuid("aCreator");

                res.Modifier = dr.GetGuid("aModifier");
            }
            ExtractAndRank extractAndRank = new ExtractAndRank();
            extractAndRank.Process(extractSource.ToString().Trim(), searchTerms);
            res.Extract = extractAndRank.Extract;
            res.Rank = extractAndRank.Ranking;
            // The record is its own root object, so the ancestor ID is the same ID that was
            // searched.
            res.AncestorRootObjectID = ID;
            res.AncestorRootObjectType = BLL.RootObjectTypes.WorkorderItemType;
            return res;
        }

        #endregion

        #region Factory Methods	
 
		internal static WorkorderItemType NewItem()
		{
            // Creation needs a right level of at least 3; anything lower throws instead of
            // returning an object.
            if (AyaBizUtils.Right("Object.WorkorderItemType") > 2) return new WorkorderItemType();
            else throw new System.Security.SecurityException(String.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemType")));
		
        }
		
		internal static WorkorderItemType GetItem(SafeDataReader dr)
		{
            // Loading needs a right level of at least 2. Level 2 loads but Fetch then makes the
            // object read-only, while level 3 and above leaves it editable.
            if (AyaBizUtils.Right("Object.WorkorderItemType") > 1)
            {
                WorkorderItemType child = new WorkorderItemType();
                child.Fetch(dr);
                return child;
            }
            else throw new System.Security.SecurityException(String.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.WorkorderItemType")));
		}
		private void Fetch(SafeDataReader dr)
		{
            mID = dr.GetGuid("aID");         
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            // These assignments go through the setters, which mark the object dirty and evaluate
            // the Name rules. This works only because bReadOnly is still false at this point.
            Active = dr.GetBoolean("AACTIVE");
            Name = dr.GetString("aName");
            Description = dr.GetString("aDescription");
        // Mark old
            MarkOld();
		    // Assigned last so that the setters used during loading do not throw.
		    bReadOnly = BLL.AyaBizUtils.Right("Object.WorkorderItemType") < 3;
        }


		#endregion
	    #region Data Access
	    internal void Update(IDbTransaction tr)
	    {
	        // Clean objects, including deleted ones that were never changed, produce no SQL.
	        if (!IsDirty) return;

	        // Runs before any write and only for rows already stored, passing the modification
	        // time this object last loaded or saved.
	        if (!IsNew)
	            DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aWorkorderItemType");
            #region DELETE
	        if (IsDeleted)
	        {

	            // A child that was created and deleted before saving was never inserted, so no
	            // DELETE is issued for it.
	            if (!IsNew)
	            {
	                DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(@"DELETE FROM aWorkorderItemType WHERE aID = @ID;");
	                cmd.AddInParameter("@ID", DbType.Guid, mID  );

	                DBUtil.DB.ExecuteNonQuery(cmd, tr);
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.WorkorderItemType, mID);
                }
	            // Resets the object as new after deletion, so a later Update would insert it
	            // rather than update it.
	            MarkNew();
	            return;
	        }
            #endregion DELETE
            #region INSERT
            // One timestamp is used for the stored aModified value (converted to UTC) and for the
            // local mModified set after the save.
            System.DateTime RightNow = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cmdI = null;
	        if (IsNew) 
            {
	            cmdI = DBUtil.GetCommandFromSQL( "INSERT INTO aWorkorderItemType (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) " +
                    "VALUES (@ID,@Active, @Name,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)" );
            }
            #endregion INSERT
            else
            #region UPDATE
            {
	            // aCreated and aCreator are not in this statement, so an update keeps the original
	            // creation data.
	            cmdI = DBUtil.GetCommandFromSQL( "UPDATE aWorkorderItemType SET aID=@ID, " + "AACTIVE=@Active, " + "aName=@Name, "
                       + "aDescription=@Description, " + "aModifier=@CurrentUserID, " + "aModified=@Modified "  + "WHERE aID=@ID" );
            }
            #endregion UPDATE

            // The same parameter set is added for both statements; the UPDATE text has no
            // @Created, so that value is used only by INSERT.
            cmdI.AddInParameter("@Active", DbType.Boolean, mActive);
            cmdI.AddLargeStringInParameter("@Description", mDescription);
            cmdI.AddInParameter("@Name", DbType.String, mName);
            cmdI.AddInParameter("@ID", DbType.Guid, mID);
            cmdI.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID );
            cmdI.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmdI.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(RightNow));

            DBUtil.DB.ExecuteNonQuery(cmdI, tr);
            // Must run before MarkOld, because IsNew still tells it whether the row was just
            // inserted. Keywords come from the name and description.
            DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.WorkorderItemType, IsNew, AyaBizUtils.Break(false, new string[] {mName, mDescription }));

            //Mark old after update to reset status flags.
            MarkOld();
            // Keeps the in-memory modification time equal to what was just written, so the next
            // Update's CheckSafeToUpdate compares against it.
            mModified.Date = RightNow;

	    }
	    #endregion
	} // WorkorderItemType 

    [Serializable()]
    public class WorkorderItemTypes : BusinessCollectionBase
    {
        #region Business Methods 

        private WorkorderItemTypes()
        {

            /* require use of factory methods */
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public string LocaleKey { get { return "WorkorderItemType.Label.List"; } }

        public WorkorderItemType this[int Item] { get { return (WorkorderItemType)List[Item]; } }

        #endregion 

        public void Remove(WorkorderItemType obj)
        {

            List.Remove(obj);
        }
        /// <summary>
        /// Finds the first child with a matching ID by linear scan and removes it; an unknown ID
        /// does nothing.
        /// </summary>
        public void Remove(System.Guid ID)
        {
            WorkorderItemType obj = null;
            foreach (WorkorderItemType child in List)
            {
                if (child.ID == ID)
                {
                    obj = child;
                    break;
                }

            }
            if (obj != null) { Remove(obj); }
        }
        /// <summary>
        /// Adds an WorkorderItemType object to the list.
        /// </summary>
        public WorkorderItemType Add()
        {
            WorkorderItemType obj = WorkorderItemType.NewItem();
            List.Add(obj);
            return obj;
        }

        public void Add(WorkorderItemType obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Used by the list's AddNew, so items added through data binding pass the same right check
        /// as Add().
        /// </summary>
        protected override object OnAddNew()
        {
            WorkorderItemType obj = WorkorderItemType.NewItem();
            List.Add(obj);
            return obj;
        }

        /// <summary>
        /// Determines whether a specific WorkorderItemType object is in the collection.
        /// </summary>
        /// <param name="obj">The WorkorderItemType object to locate.</param>
        /// <returns>true if found</returns>

        public bool Contains(WorkorderItemType obj)
        {
            foreach (object e in List)
            {
                if (((WorkorderItemType)e).Equals(obj)) { return true; }
            }
            return false;
        } // Contains

        /// <summary>
        /// Searches the children removed but not yet saved, which DataPortal_Update deletes on the
        /// next save.
        /// </summary>
        public bool ContainsDeleted(WorkorderItemType obj)
        {
            foreach (WorkorderItemType e in deletedList)
            {
                if (((WorkorderItemType)e).Equals(obj)) { return true; }
            }
            return false;
        } // Contains deleted

        public static WorkorderItemTypes GetItems()
        {
            WorkorderItemTypes list = new WorkorderItemTypes();
            Criteria crit = new Criteria();

            list = (WorkorderItemTypes)CSLA.DataPortal.Fetch(crit);

            return list;
        }
        [Serializable()]
        private class Criteria
        {
            public Criteria() { }

        } //private class criteria

        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;

            using (SafeDataReader dr = BLL.DBUtil.GetReaderFromSQLString("SELECT * FROM aWorkorderItemType ORDER BY ANAME;"))
            {
                while (dr.Read())
                {                    
                        // Each row passes through GetItem's right check. Without retrieve rights
                        // the first row throws, while an empty table returns an empty list with no
                        // check.
                        this.List.Add(BLL.WorkorderItemType.GetItem(dr));                    
                }
            }
        } // DataPortal_Fetch

        protected override void DataPortal_Update()
        {           
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    // Deleted children are written first and the list is cleared before the live
                    // children are saved. Everything shares one transaction, so any exception
                    // rolls back both deletes and saves.
                    foreach (WorkorderItemType child in deletedList)
                        child.Update(tr);

                    deletedList.Clear();

                    foreach (WorkorderItemType child in this)
                    {
                        child.Update(tr);
                    }

                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
            }
        } // DataPortal_Update
    } // WorkorderItemTypes

}
