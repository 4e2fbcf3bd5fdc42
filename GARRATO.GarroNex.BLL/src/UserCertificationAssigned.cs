/*
 * Represents the link between a user and a certification, with an optional validity window, as a
 * child object owned by a User, plus the collection that holds those links. New links come from
 * UserCertificationAssignments.Add, which calls NewItem. Loaded links come from GetItems, which
 * reads a data reader row by row through GetItem and Fetch. Saving runs through the collection's
 * Update, which hands the parent's transaction to each child's Update to issue a DELETE, INSERT or
 * UPDATE against aUserCertificationAssigned. Permission checks use the level from
 * AyaBizUtils.Right: above 1 to load, and above 2 to create or edit.
 */
using System;
using System.Data;
using System.Data.Common;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable]
	public class UserCertificationAssigned : BusinessBase
	{
		#region Business Properties and Methods
		/// <summary>
		/// Set only in Fetch, when the caller's level is below 3; every setter then throws instead
		/// of changing the value. New items keep false.
		/// </summary>
		private bool bReadOnly=false;
		private Guid mID;
		private Guid mCreator;
		private Guid mModifier;
		/// <summary>
		/// Dates are held in local time; Update converts them to UTC for the database and Fetch
		/// converts them back.
		/// </summary>
		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mUserCertificationID;
		private Guid mUserID;
		private SmartDate mValidStartDate;
		private SmartDate mValidStopDate;
		#region Interface
		/// <summary>
		/// Private, so instances come only from NewItem or GetItem. The constructor assigns a fresh
		/// Guid and stamps the creation time, both of which Fetch overwrites for loaded rows.
		/// </summary>
		private UserCertificationAssigned()
		{
			MarkAsChild();
			mValidStartDate=new SmartDate();
			mValidStopDate=new SmartDate();
			mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified=new SmartDate();
			mCreator=Guid.Empty;
			mModifier=Guid.Empty;
			mID=Guid.NewGuid();
		}
		public string Created{get{return mCreated.ToString();}}
		public Guid Creator{get{return mCreator;}}
		public string Modified{get{return mModified.ToString();}}
		public Guid Modifier{get{return mModifier;}}
		public Guid ID{get{return mID;} }
		public Guid UserCertificationID
		{
			get{ return mUserCertificationID;}
			set { if(bReadOnly) ThrowSetError();
				// Only a real change marks the object dirty, so assigning the same Guid leaves
				// Update with nothing to write.
				if(mUserCertificationID!=value){  mUserCertificationID=value; MarkDirty();}}
		}
		public Guid UserID
		{
			get{ return mUserID;}
			set { if(bReadOnly) ThrowSetError();
				if(mUserID!=value){  mUserID=value; MarkDirty();}}
		}
		public Object ValidStartDate
		{
			get{ return mValidStartDate.DBValue;}
			set { if(bReadOnly) ThrowSetError();
				// SmartDateEquals decides whether the value changed, and only a change marks the
				// object dirty; callers read and write the date as DBValue rather than as a
				// SmartDate.
				if(!AyaBizUtils.SmartDateEquals(mValidStartDate,value)){  mValidStartDate.DBValue=value; MarkDirty();}}
		}
		public Object ValidStopDate
		{
			get{ return mValidStopDate.DBValue;}
			set { if(bReadOnly) ThrowSetError();
				if(!AyaBizUtils.SmartDateEquals(mValidStopDate,value)){  mValidStopDate.DBValue=value; MarkDirty();}}
		}
		private void ThrowSetError()
		{ throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.UserCertificationAssigned")));}
		/// <summary>
		/// The two Guids are joined with no separator, which is the same text GetHashCode hashes.
		/// </summary>
		public override string ToString(){return "UserCertificationAssigned" + mUserCertificationID.ToString()+mUserID.ToString();}
		/// <summary>
		/// Equality is by the certification and user pair, not by ID, so two distinct rows for the
		/// same pairing count as equal; Contains and ContainsDeleted rely on this.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null ||  base.GetType() != obj.GetType())  return false;
			UserCertificationAssigned eo= (UserCertificationAssigned)obj;
			return (mUserCertificationID==eo.UserCertificationID && mUserID==eo.UserID);
		}
		public override int GetHashCode(){return ("UserCertificationAssigned" + mUserCertificationID.ToString()+mUserID.ToString()).GetHashCode();}
		#endregion //Interface
		#region Factory Methods
		/// <summary>
		/// A level of 3 or more is needed; at 2 or lower a SecurityException with localized text is
		/// thrown. The certification starts as Guid.Empty for the caller to fill in, and the user
		/// ID comes from the owning User; both go through the setters, which mark the new item
		/// dirty.
		/// </summary>
		internal static UserCertificationAssigned NewItem(User obj)
		{
			if(AyaBizUtils.Right("Object.UserCertificationAssigned")>2)
			{
				UserCertificationAssigned child= new UserCertificationAssigned();
				child.UserCertificationID=Guid.Empty;
				child.UserID=obj.ID;
				return child;
			}
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.UserCertificationAssigned")));
		}
		internal static UserCertificationAssigned GetItem(SafeDataReader dr)
		{ UserCertificationAssigned child= new UserCertificationAssigned(); child.Fetch(dr); return child;}
		#endregion //Factory Methods
		#region Data Access
		/// <summary>
		/// Reads the row at the current reader position, and the caller advances the reader.
		/// MarkOld afterwards leaves the item clean and not new, so Update skips it until a setter
		/// changes something.
		/// </summary>
		private void Fetch(SafeDataReader dr)
		{
			mCreated=DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
			mCreator=dr.GetGuid("aCreator");
			mModified=DBUtil.ToLocal(dr.GetSmartDate("aModified"));
			mModifier=dr.GetGuid("aModifier");
			mUserCertificationID=dr.GetGuid("aUserCertificationID");
			mUserID=dr.GetGuid("aUserID");
			mValidStartDate=DBUtil.ToLocal(dr.GetSmartDate("aValidStartDate"));
			mValidStopDate=DBUtil.ToLocal(dr.GetSmartDate("aValidStopDate"));
			mID=dr.GetGuid("aID");
			// Example: a level of 2 lets the list load but makes each loaded item read-only,
			// matching the threshold NewItem uses.
			bReadOnly=AyaBizUtils.Right("Object.UserCertificationAssigned")<3;
			MarkOld();
		}
		/// <summary>
		/// Saves this child within the parent's transaction; the User argument isn't read here.
		/// </summary>
		internal void Update(User obj, IDbTransaction tr)
		{
			if(!IsDirty)return;
			// Existing rows are checked against the modification time held in mModified before any
			// change or delete.
			if(!IsNew)DBUtil.CheckSafeToUpdate(mModified.Date,mID,"aUserCertificationAssigned");
			if(IsDeleted)
			{
				if(!IsNew)
				{
					DBCommandWrapper cm=DBUtil.GetCommandFromSQL("DELETE FROM aUserCertificationAssigned WHERE aID = @ID;");
					cm.AddInParameter("@ID", DbType.Guid,mID);
					DBUtil.DB.ExecuteNonQuery(cm,tr);
				}
				// An item that was never saved needs no DELETE. Marking it new after deletion
				// means a repeated Update reaches this branch again but issues no second DELETE.
				MarkNew();
				return;
			}
			// A single timestamp is taken so that the stored modified time and the in-memory
			// mModified agree.
			DateTime timestamp=DBUtil.CurrentWorkingDateTime;
			DBCommandWrapper cmd=null;
			// INSERT writes both creator and modifier as the current user; UPDATE changes only the
			// modifier and leaves aCreated and aCreator untouched.
			if(IsNew){cmd=DBUtil.GetCommandFromSQL("INSERT INTO aUserCertificationAssigned (aUserID, aUserCertificationID, aID, aValidStartDate, aValidStopDate, aCreated, aModified, aCreator,aModifier) VALUES (@UserID,@UserCertificationID,@ID,@ValidStartDate,@ValidStopDate,@Created, @Modified, @CurrentUserID,@CurrentUserID)");}
			else{cmd=DBUtil.GetCommandFromSQL("UPDATE aUserCertificationAssigned SET aUserID=@UserID, aUserCertificationID=@UserCertificationID, aID=@ID, aValidStartDate=@ValidStartDate, aValidStopDate=@ValidStopDate, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");}
			// Every parameter is added for both statements; @Created goes unused in the UPDATE.
			cmd.AddInParameter("@ID", DbType.Guid,mID);
			cmd.AddInParameter("@UserID", DbType.Guid,mUserID);
			cmd.AddInParameter("@UserCertificationID", DbType.Guid,mUserCertificationID);
			cmd.AddInParameter("@ValidStartDate", DbType.DateTime,DBUtil.ToUTC(mValidStartDate).DBValue);
			cmd.AddInParameter("@ValidStopDate", DbType.DateTime,DBUtil.ToUTC(mValidStopDate).DBValue);
			cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
			cmd.AddInParameter("@Created",DbType.DateTime,DBUtil.ToUTC(mCreated).DBValue);
			cmd.AddInParameter("@Modified",DbType.DateTime,DBUtil.ToUTC(timestamp));
			DBUtil.DB.ExecuteNonQuery(cmd,tr);
			MarkOld();
			// Set only after the statement succeeds, so a failure leaves the previous time for the
			// next concurrency check. The local time is kept here, while the database received its
			// UTC form.
			mModified.Date=timestamp;
		}
		#endregion //Data Access
		#endregion //Business Properties and Methods
	}
	/// <summary>
	/// A child collection of one user's assignments; MarkAsChild means it is saved through the
	/// owning User rather than on its own.
	/// </summary>
	[Serializable]
	public class UserCertificationAssignments : BusinessCollectionBase
	{
		private UserCertificationAssignments()
		{
			MarkAsChild();
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}
		public UserCertificationAssigned this[int Item]
		{
			get {return (UserCertificationAssigned)List[Item];}
		}
		/// <summary>
		/// Looks up by the assignment's own ID given as text. A string that isn't a valid Guid
		/// makes the Guid constructor throw, while no match returns null.
		/// </summary>
		public UserCertificationAssigned this[String UserCertificationAssignedID]
		{
			get
			{
				Guid id=new Guid(UserCertificationAssignedID);
				foreach (UserCertificationAssigned userCertificationAssigned in List)
				{if (userCertificationAssigned.ID==id)  return userCertificationAssigned;}
				return null;
			}
		}
		/// <summary>
		/// Removing through List is what places a child in deletedList, which ContainsDeleted
		/// searches and Update turns into DELETE statements.
		/// </summary>
		public void Remove(UserCertificationAssigned obj){List.Remove(obj);}
		public void Remove(String UserCertificationAssignedID)
		{
			Guid id=new Guid(UserCertificationAssignedID);
			foreach (UserCertificationAssigned userCertificationAssigned in List)
			{if (userCertificationAssigned.ID==id) {List.Remove(userCertificationAssigned); break;}}
		}
		public void Remove(System.Guid UserCertificationAssignedID)
		{
			// Stops at the first match, and the break also keeps the loop from enumerating List
			// after it has changed.
			foreach (UserCertificationAssigned userCertificationAssigned in List){if (userCertificationAssigned.ID==UserCertificationAssignedID) {List.Remove(userCertificationAssigned); break;}}
		}
		/// <summary>
		/// NewItem throws SecurityException when the caller can't create, so nothing is added in
		/// that case.
		/// </summary>
		public UserCertificationAssigned Add(User obj){UserCertificationAssigned child= UserCertificationAssigned.NewItem(obj);List.Add(child); return child;}
		public bool Contains(UserCertificationAssigned obj)
		{ foreach (UserCertificationAssigned userCertificationAssigned in List){ if(userCertificationAssigned.Equals(obj))return true;} return false;}
		public bool Contains(String UserCertificationAssignedID)
		{
			Guid id=new Guid(UserCertificationAssignedID);
			foreach (UserCertificationAssigned userCertificationAssigned in List){ if(userCertificationAssigned.ID==id)return true;}
			return false;
		}
		/// <summary>
		/// Matches on the certification rather than the assignment ID, telling whether this user
		/// already holds that certification.
		/// </summary>
		public bool ContainsCertification(String UserCertificationID)
		{
			Guid id=new Guid(UserCertificationID);
			foreach (UserCertificationAssigned userCertificationAssigned in List){ if(userCertificationAssigned.UserCertificationID==id)return true;}
			return false;
		}
		public bool ContainsDeleted(UserCertificationAssigned obj)
		{ foreach (UserCertificationAssigned userCertificationAssigned in deletedList){ if(userCertificationAssigned.Equals(obj))return true;} return false;}
		public bool ContainsDeleted(String UserCertificationAssignedID)
		{
			Guid id=new Guid(UserCertificationAssignedID);
			foreach (UserCertificationAssigned userCertificationAssigned in deletedList){ if(userCertificationAssigned.ID==id)return true;}
			return false;
		}
		internal static UserCertificationAssignments NewItems(){ return new UserCertificationAssignments();}
		internal static UserCertificationAssignments GetItems(SafeDataReader dr){return GetItems(dr,false);}
		/// <summary>
		/// The login flag bypasses the level check; otherwise a level above 1 is required. For
		/// example, level 1 without login throws SecurityException.
		/// </summary>
		internal static UserCertificationAssignments GetItems(SafeDataReader dr,bool login)
		{if(login || AyaBizUtils.Right("Object.UserCertificationAssigned")>1)
			{UserCertificationAssignments list = new UserCertificationAssignments();list.Fetch(dr);return list;}
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.UserCertificationAssigned")));
		}
		/// <summary>
		/// Consumes the reader to its end, one child per row, and leaves the reader open for the
		/// caller.
		/// </summary>
		private void Fetch(SafeDataReader dr)
		{while(dr.Read())List.Add(UserCertificationAssigned.GetItem(dr));}
		/// <summary>
		/// Deleted children are saved first and the list is then cleared, so they aren't deleted
		/// again on the next save. The remaining children each decide in their own Update whether
		/// any SQL is needed.
		/// </summary>
		internal void Update(User obj, IDbTransaction tr)
		{
			foreach (UserCertificationAssigned item in deletedList)item.Update(obj,tr);
			deletedList.Clear();
			foreach (UserCertificationAssigned item in List)item.Update(obj,tr);
		}
	}
}
