using System;
using System.Data;
using CSLA;
using CSLA.Data;
using System.Text;
using System.Security;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Dispatch zone, an editable child of DispatchZones (the pick list editor); written after the
	/// program's other name/description pick list items (ClientGroup).
	/// </summary>
	[Serializable()] public class DispatchZone : BusinessBase
	{

		#region Fields

		//performance establish class instance constants
		private bool bReadOnly;
		private Guid mID;
		private string mName;
		private string mDescription="";
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator;
		private Guid mModifier;
		#endregion

		#region Business Methods

		//required private constructor to enforce Factory method creation
		private DispatchZone()
		{
			//Mark us as a child
			MarkAsChild();
			//set the read/write style. 0=r/w and 1=readonly
			bReadOnly = false;
						//a new unique objectid is created for every new instance
			mID = Guid.NewGuid();				
			//set initial values for variables to be in a valid state
			Name="";
			
			Active=true;
			
			mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified=new SmartDate();	//new version always has modified = default(datetime) ie "" as it hasn't been modified, created is the only signifier that counts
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
   				if(bReadOnly)
   					ThrowSetError();
  			if (mName != value)
  			{
  				mName = value;
  				BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,DispatchZone.Label.Name", "Name", value.Length == 0); 
  				BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,DispatchZone.Label.Name", "Name", value.Length > 255);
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
					BrokenRules.Assert("DescriptionLength", "Error.Object.FieldLengthExceeded255,DispatchZone.Label.Description", "Description", value.Length > 255);
					MarkDirty();
  				}
  			
   			}
		}

		
		
		
		//Common Helpers
		private void ThrowSetError()
		{	throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),
			   LocalizedTextTable.GetLocalizedTextDirect("O.DispatchZone")));
		}
		
		
		public override string ToString()
		{
    		return "DispatchZone" + this.mID.ToString();
		}

		
		public override bool Equals(object obj)
		{
		  //2 objects of the same type with the same
          //primary key value are considered equal
		  if (obj == null)
		  	return false;
		  if (this.GetType() != obj.GetType())
		  	return false;
		    DispatchZone compare = (DispatchZone)obj;   
		    return mID == compare.mID;
		}

		public override int GetHashCode()
		{
		    const String objectName = "DispatchZone";
		    return (objectName + this.mID.ToString()).GetHashCode();
		}

		#endregion

		#region  Factory Methods
		
		internal static DispatchZone NewItem()
		{
			//authorize
			if(AyaBizUtils.Right("Object.DispatchZone")<3)
				throw new System.Security.SecurityException(String.Format(
			   LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.DispatchZone")));
			
			return new DispatchZone();
		}
		
		internal static DispatchZone GetItem(SafeDataReader dr)
		{
			//authorize
			if(AyaBizUtils.Right("Object.DispatchZone")<2)
				throw new System.Security.SecurityException(String.Format(
			   LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.DispatchZone")));
			   
			DispatchZone Item = new DispatchZone();
			Item.Fetch(dr);
			return Item;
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
			Name=dr.GetString("aName");
			mDescription=dr.GetString("aDescription");
			
			MarkOld();
			//Set read only switch prior to any possible business saves so that the exception is thrown if we're not authorized
			bReadOnly = AyaBizUtils.Right("Object.DispatchZone")<3;
			
		}
		#endregion
		
		#region Data Access
		
		
		internal void Update(IDbTransaction tr)
		{
			if (!this.IsDirty)
				return;
				
			//Concurrency checking
			if(!this.IsNew)
				DBUtil.CheckSafeToUpdate(mModified.Date,mID,"aDispatchZone");			

			if(this.IsDeleted)
			{
				if(!this.IsNew)
				{
					DBCommandWrapper cmd =DBUtil.GetCommandFromSQL("DELETE FROM aDispatchZone WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid,mID);
					DBUtil.DB.ExecuteNonQuery(cmd,tr);
					DBUtil.RemoveKeywords(tr,RootObjectTypes.DispatchZone,mID);
				}
				
				this.MarkNew();
			}
			else
			{
				DateTime ModifiedDate=DBUtil.CurrentWorkingDateTime;
				const string SQLup="UPDATE aDispatchZone SET aID=@ID, AACTIVE=@Active, aName=@Name, aDescription=@Description, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID";
				const string SQLin="INSERT INTO aDispatchZone (aID, AACTIVE, aName, aDescription, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Active, @Name,@Description,@Created,@Modified,@CurrentUserID,@CurrentUserID)";
				

                     DBCommandWrapper cmd=null;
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
				DBUtil.DB.ExecuteNonQuery(cmd,tr);				
				//now add to keywords table
				DBUtil.ProcessKeywords(tr,mID,RootObjectTypes.DispatchZone,this.IsNew,
							AyaBizUtils.Break(false,new string[]{mName,mDescription}));
			
				MarkOld();
				mModified.Date=ModifiedDate;
			}
		}
		#endregion
	}
}
