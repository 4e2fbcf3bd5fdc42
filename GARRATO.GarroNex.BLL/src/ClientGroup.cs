/*
 * Business object for one client group row, used as a child inside the ClientGroups collection and
 * saved under that collection's transaction. NewItem builds a fresh instance with a new Guid and
 * the current working date as its creation time, and needs right level 3 or more. GetItem loads an
 * existing row through Fetch and makes the object read-only when the right is below 3. The Name,
 * Active and Description setters throw a SecurityException when read-only; otherwise they re-check
 * length rules and mark the object dirty on change. Update receives the collection's transaction
 * and deletes, inserts or updates the row while keeping keyword entries in step.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using System.Text;
using System.Security;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
	[Serializable()] public class ClientGroup : BusinessBase
	{

		#region Fields

		//performance establish class instance constants
		private bool bReadOnly;
		/// <summary>
		/// Primary key; Equals, GetHashCode, ToString and every SQL WHERE clause use only this
		/// value.
		/// </summary>
		private Guid mID;
		private string mName;
		/// <summary>
		/// The constructor never assigns Description, so this initialiser makes a new item hold an
		/// empty string rather than null.
		/// </summary>
		private string mDescription="";
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator;
		private Guid mModifier;
		#endregion

		#region Business Methods

		//required private constructor to enforce Factory method creation
		private ClientGroup()
		{
			//Mark us as a child
			MarkAsChild();
			//set the read/write style. 0=r/w and 1=readonly
			bReadOnly = false;
						//a new unique objectid is created for every new instance
			mID = Guid.NewGuid();				
			//set initial values for variables to be in a valid state
			Name="";
			
			// Both assignments go through the setters: mName starts null and mActive false, so
			// each differs. NameRequired is then asserted broken (length 0), so a new item stays
			// invalid until it is named.
			Active=true;
			
			mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified=new SmartDate();	//new version always has modified = default(datetime) ie "" as it hasn't been modified, created is the only signifier that counts
			// Update writes CurrentUserID to the database as creator and modifier, but does not
			// copy it back into these fields.
			mCreator=System.Guid.Empty;
			mModifier=System.Guid.Empty;
			
			
		}

		
			//readonly props
		public Guid ID { get { return mID; } }
		public string Created { get { return mCreated.ToString(); } }
		public string Modified { get { return mModified.ToString(); } }
		public Guid Creator { get { return mCreator; } }
		public Guid Modifier { get { return mModifier; } }
		
		
		//rw props
		
		public string Name
		{
			
    		get 
    		{
    			return mName;
    		}
    		set
    		{
   				// The read-only check runs before the comparison, so even assigning the current
   				// value throws on a read-only object.
   				if(bReadOnly)
   					ThrowSetError();
  			if (mName != value)
  			{
  				mName = value;
  				// Rules are re-evaluated only when the value actually changes. An empty string
  				// breaks NameRequired and 256 characters break NameLength. A null value throws on
  				// value.Length.
  				BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,ClientGroup.Label.Name", "Name", value.Length == 0); 
  				BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,ClientGroup.Label.Name", "Name", value.Length > 255);
  				MarkDirty();
  			}
  			
   		}
		}
	
		
		public bool Active
		{
			
    		get 
    		{
    			return mActive;
    		}
    		set
    		{
   				if(bReadOnly)
   					ThrowSetError();
  			if (mActive != value)
  			{
  				mActive = value;
  				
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
    		{	if(bReadOnly)
   					ThrowSetError();
  				if (mDescription != value)
  				{
  					mDescription = value;
					// Same pattern as Name: a 256-character description breaks DescriptionLength,
					// and an empty one is allowed.
					BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,ClientGroup.Label.Description", "Description", value.Length > 255);
					MarkDirty();
  				}
  			
   			}
		}

		
		
		
		//Common Helpers
		private void ThrowSetError()
		{	throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
			   LocalizedTextTable.GetLocalizedTextDirect("O.ClientGroup")));
		}
		
		
		public override string ToString()
		{
    		// Gives "ClientGroup" followed directly by the Guid text, with no separator.
    		return "ClientGroup" + this.mID.ToString();
		}

		
		public override bool Equals(object obj)
		{
		  //2 objects of the same type with the same
          //primary key value are considered equal
		  if (obj == null)
		  	return false;
		  // Exact type match, so an instance of a derived type with the same ID is not equal.
		  if (this.GetType() != obj.GetType())
		  	return false;
		    ClientGroup compare = (ClientGroup)obj;   
		    return mID == compare.mID;
		}

		public override int GetHashCode()
		{
		    const String objectName = "ClientGroup";
		    // The hash is built from the same type name and ID that Equals compares, so equal
		    // objects share a hash.
		    return (objectName + this.mID.ToString()).GetHashCode();
		}

		#endregion

		#region  Factory Methods
		
		/// <summary>
		/// internal use only, for search result creation
		/// </summary>
		/// <param name="ID"></param>
		/// <returns></returns>
		public static SearchResult GetSearchResult(Guid ID,string[] searchTerms)
		{
			// Below level 2, and also when no row matches, an empty SearchResult is returned
			// instead of an exception.
			if (AyaBizUtils.Right("Object.ClientGroup")<2)
				return new SearchResult();
				
			SearchResult result = new SearchResult();
			string stTxt=string.Empty;
        	System.Text.StringBuilder sbTxt= new System.Text.StringBuilder();
			using (SafeDataReader dr = DBUtil.GetReaderFromSQLString(
					@"SELECT aCreated, aModified, aCreator, aModifier, aName,  aDescription FROM aClientGroup WHERE (aID = @ID)", ID))
        	{
            	if (dr.Read())
            	{
					result.Description = dr.GetString("aName");
					// Name and description are joined with a space and trimmed, so an empty
					// description leaves just the name for ExtractAndRank.
					sbTxt.Append(result.Description);
					sbTxt.Append(" ");
					sbTxt.Append(dr.GetString ("aDescription"));
					
					result.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					result.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					result.Creator = dr.GetGuid ("aCreator");
					result.Modifier = dr.GetGuid ("aModifier");
				}
				else
					return new SearchResult();
			}
			ExtractAndRank extAndRank=new ExtractAndRank();
			extAndRank.Process(sbTxt.ToString().Trim(),searchTerms);
			result.Extract=extAndRank.Extract;
			result.Rank=extAndRank.Ranking;
			// A client group is its own root object, so the hit points back at this same ID.
			result.AncestorRootObjectID=ID;
			result.AncestorRootObjectType=RootObjectTypes.ClientGroup;
			return result;      	
		}
		
		
		
		internal static ClientGroup NewItem()
		{
			//authorize
			if(AyaBizUtils.Right("Object.ClientGroup")<3)
				throw new System.Security.SecurityException(String.Format(
			   LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.ClientGroup")));
			
			return new ClientGroup();
		}
		
		/// <summary>
		/// The reader must already be positioned on a row that has the columns Fetch reads.
		/// </summary>
		internal static ClientGroup GetItem(SafeDataReader dr)
		{
			//authorize
			if(AyaBizUtils.Right("Object.ClientGroup")<2)
				throw new System.Security.SecurityException(String.Format(
			   LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.ClientGroup")));
			   
			ClientGroup Item = new ClientGroup();
			Item.Fetch(dr);
			return Item;
		}

		//convenience methods
		public static Guid GetIDFromName(string Name)
		{
			return GuidFetcher.GetItem("ACLIENTGROUP","ANAME",Name);
		}
		
		/// <summary>
		/// Sets item values from protected db reader instance
		/// </summary>
		/// <param name="dr"></param>
		private void Fetch(SafeDataReader dr)
		{
			//Note that these are all set directly without marking the object dirty
			mID = dr.GetGuid("aID");
			mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mCreator = dr.GetGuid("aCreator");
			mModifier = dr.GetGuid("aModifier");
			mActive=dr.GetBoolean("AACTIVE");
			// The setter runs while bReadOnly is still false from the constructor, so it cannot
			// throw here. It evaluates the length rules on loaded data, and the dirty mark it sets
			// is cleared by MarkOld below.
			Name=dr.GetString("aName");
			mDescription=dr.GetString("aDescription");
			
			MarkOld();
			//Set read only switch prior to any possible business saves so that the exception is thrown if we're not authorized
			bReadOnly = AyaBizUtils.Right("Object.ClientGroup")<3;
			
		}
		#endregion
		
		#region Data Access
		
		
		internal void Update(IDbTransaction tr)
		{
			// Clean objects are skipped. Any object that is not new has its loaded modified date
			// passed to CheckSafeToUpdate, whether it is being deleted or saved.
			if (!this.IsDirty)
				return;
				
			//Concurrency checking
			if(!this.IsNew)
				DBUtil.CheckSafeToUpdate(mModified.Date,mID,"aClientGroup");			

			if(this.IsDeleted)
			{
				// A new item that was deleted never reached the database, so no DELETE is issued.
				if(!this.IsNew)
				{
					DBCommandWrapper cmd =DBUtil.GetCommandFromSQL("DELETE FROM aClientGroup WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid,mID);
					DBUtil.DB.ExecuteNonQuery(cmd,tr);
					DBUtil.RemoveKeywords(tr,RootObjectTypes.ClientGroup,mID);
				}
				
				this.MarkNew();
			}
			else
			{
				// One timestamp is written as UTC and, after success, stored locally in mModified,
				// so the next concurrency check compares against what was saved.
				DateTime ModifiedDate=DBUtil.CurrentWorkingDateTime;
				const string SQLup="UPDATE aClientGroup SET aID=@ID, AACTIVE=@Active, aName=@Name, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID";
				const string SQLin="INSERT INTO aClientGroup (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Active, @Name,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)";
				

                     DBCommandWrapper cmd=null;
                     // Both statements get the same parameters. SQLin uses @CurrentUserID for both
                     // creator and modifier; SQLup does not use @Created.
                     if(this.IsNew)
                            cmd = DBUtil.GetCommandFromSQL(SQLin);
                     else
                            cmd = DBUtil.GetCommandFromSQL(SQLup);
				
				cmd.AddInParameter("@Active", DbType.Boolean,mActive);
				cmd.AddLargeStringInParameter("@Description", mDescription);
				cmd.AddInParameter("@Name", DbType.String,mName);
				cmd.AddInParameter("@ID", DbType.Guid,mID);
				cmd.AddInParameter("@CurrentUserID", DbType.Guid,CurrentUserID);
				cmd.AddInParameter("@Created", DbType.DateTime,DBUtil.ToUTC(mCreated.Date));				
				cmd.AddInParameter("@Modified", DbType.DateTime,DBUtil.ToUTC(ModifiedDate));
				// IsNew is still read before MarkOld, so ProcessKeywords is told whether this was
				// an insert. Keywords come from the name and description.
				DBUtil.DB.ExecuteNonQuery(cmd,tr);				
				//now add to keywords table
				DBUtil.ProcessKeywords(tr,mID,RootObjectTypes.ClientGroup,this.IsNew,
							AyaBizUtils.Break(false,new string[]{mName,mDescription}));
			
				MarkOld();
				mModified.Date=ModifiedDate;
			}
		}
		#endregion
	}
}
