/*
 * Models a schedule marker, a named and coloured time span with notes, as an editable business
 * object that checks its own fields, loads and saves itself through the data portal, and feeds
 * search results and notifications. The factory methods check the caller's right level before they
 * create, fetch or delete. After a fetch, the object sets a read-only flag that makes every setter
 * throw. Each setter re-runs its rules and marks the object dirty only when the value actually
 * changes. A save writes the row and its search keywords in one transaction. When notification is
 * enabled, the save then rebuilds the notification events for each user that the source type and
 * source ID select.
 */
using System;
using System.Text;
using System.Collections;
using System.Data;
using System.Security;
using System.ComponentModel;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
namespace GARRATO.GarroNex.BLL
{
	///<summary>
	/// ScheduleMarker Business Object .
	///</summary> 
	///<remarks>
	///</remarks>
	[Serializable()]
	public class ScheduleMarker : BusinessBase
	{
		//--------------------------------------------------------------------------
		//	PRIVATE VARS
		//--------------------------------------------------------------------------
		private bool bReadOnly=false;

		/// <summary>
		/// Construction goes only through NewItem or the data portal. Name is assigned through its
		/// setter rather than the field: mName starts null, so "" counts as a change, and
		/// NameRequired is asserted as broken. A fresh marker therefore stays invalid until it is
		/// given a name.
		/// </summary>
		private ScheduleMarker()
		{
			Name="";
		}
		//--------------------------------------------------------------------------
		//	PROPERTIES
		//--------------------------------------------------------------------------
		//	ID
		//--------------------------------------------------------------------------
		private Guid mID=Guid.NewGuid();
		/// <summary>
		/// Gets a new GUID at construction, which a fetch replaces with the stored aID. Equals,
		/// GetHashCode and ToString all key on this value alone.
		/// </summary>
		public Guid ID 
		{
			get{return mID;}
		}//ID
		//--------------------------------------------------------------------------
		//	Created
		//--------------------------------------------------------------------------
		private SmartDate mCreated=new SmartDate(DBUtil.CurrentWorkingDateTime);
		/// <summary>
		/// Gives the text form of the SmartDate. A new marker holds the working time at
		/// construction; a fetched one holds the stored value converted to local time.
		/// </summary>
		public string Created
		{
			get{return mCreated.ToString();}
		}//Get CreatedShortString
		//--------------------------------------------------------------------------
		//	Modified
		//--------------------------------------------------------------------------
		private SmartDate mModified=new SmartDate();
		/// <summary>
		/// Stays an empty SmartDate for a new marker until a save sets it to the save time.
		/// DataPortal_Update passes its Date to the concurrency check before any later write.
		/// </summary>
		public string Modified
		{
			get{return mModified.ToString();}
		}//Get ModifiedShortString
		//--------------------------------------------------------------------------
		//	Creator
		//--------------------------------------------------------------------------
		private Guid mCreator=Guid.Empty;
		public Guid Creator 
		{
			get{return mCreator;}
		}//Creator
		//--------------------------------------------------------------------------
		//	Modifier
		//--------------------------------------------------------------------------
		private Guid mModifier=Guid.Empty;
		public Guid Modifier 
		{
			get{return mModifier;}
		}//Modifier
		//--------------------------------------------------------------------------
		//	Name
		//--------------------------------------------------------------------------
		private string mName;
		///<summary>
		/// Name (string)
		///</summary> 
		public string Name 
		{
			get{return mName;}
			set
			{
				// bReadOnly is set after a fetch when the right level is below 3, and
				// ThrowSetError then raises a SecurityException, so no field changes.
				if(bReadOnly){ThrowSetError();return;}
				if(mName!=value)
				{
					mName=value;
					// Both rules are re-evaluated on each change. An empty name breaks
					// NameRequired and a name of 256 or more characters breaks NameLength;
					// asserting false clears a rule that was broken earlier.
					BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.Name", "Name", value.Length==0);
					BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,ScheduleMarker.Label.Name", "Name", value.Length>255);
					MarkDirty();
				}
			}
		}//Name
		//--------------------------------------------------------------------------
		//	Notes
		//--------------------------------------------------------------------------
		private string mNotes="";
		///<summary>
		/// Notes (string)
		///</summary> 
		public string Notes 
		{
			get{return mNotes;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mNotes!=value)
				{
					mNotes=value;
					MarkDirty();
				}
			}
		}//Notes
		//--------------------------------------------------------------------------
		//	StartDate
		//--------------------------------------------------------------------------
		private SmartDate mStartDate=new SmartDate(DBUtil.CurrentWorkingDateTime);
		/// <summary>
		/// Exposes the SmartDate's DBValue, so an empty date goes in and out as a database null
		/// value rather than as a DateTime.
		/// </summary>
		public object StartDate
		{
			get{return mStartDate.DBValue;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				// An unchanged value neither re-runs the rules nor marks the object dirty.
				if(!AyaBizUtils.SmartDateEquals(mStartDate,value))
				{
					mStartDate.DBValue=value;
					// StopDateRequired breaks when only the start is set, and StartDateRequired
					// breaks when only the stop is set. All four date setters assert the same
					// three rules, so they stay consistent whichever side changes.
					BrokenRules.Assert("StopDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StopDate","StartDate",((!mStartDate.IsEmpty)&&mStopDate.IsEmpty));
					BrokenRules.Assert("StartDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StartDate","StopDate",((!mStopDate.IsEmpty)&&mStartDate.IsEmpty));
					// Ordering is checked only when both dates are present. CompareTo greater than
					// -1 means the start is equal to or after the stop. For example, start 10:00
					// and stop 10:00 give 0, which breaks StartDateBeforeStopDate.
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
					{BrokenRules.Assert("StartDateBeforeStopDate","Error.Object.StartDateAfterEndDate","StartDate",mStartDate.CompareTo(mStopDate)>-1);}
					MarkDirty();
				}
			}
		}//StartDate
		/// <summary>
		/// DateTime view of the same field, used by Duplicate and by the notification text. It runs
		/// the same rules as the object-typed setter.
		/// </summary>
		public DateTime dtStartDate
		{
			get{return mStartDate.Date;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mStartDate.Date!=value)
				{
					mStartDate.Date=value;
					BrokenRules.Assert("StopDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StopDate","StartDate",((!mStartDate.IsEmpty)&&mStopDate.IsEmpty));
					BrokenRules.Assert("StartDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StartDate","StopDate",((!mStopDate.IsEmpty)&&mStartDate.IsEmpty));
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
					{BrokenRules.Assert("StartDateBeforeStopDate","Error.Object.StartDateAfterEndDate","StartDate",mStartDate.CompareTo(mStopDate)>-1);}
					MarkDirty();
				}
			}
		}//StartDate
		//--------------------------------------------------------------------------
		//	StopDate
		//--------------------------------------------------------------------------
		private SmartDate mStopDate=new SmartDate(DBUtil.CurrentWorkingDateTime.AddHours(1));
		/// <summary>
		/// Defaults to one hour after the working time, so a marker created at 09:00 starts as
		/// 09:00–10:00 and passes the ordering rule from the start.
		/// </summary>
		public object StopDate
		{
			get{return mStopDate.DBValue;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(!AyaBizUtils.SmartDateEquals(mStopDate,value))
				{
					mStopDate.DBValue=value;
					// The same rules as in the start setters, asserted in another order. The order
					// does not matter, because each rule depends only on the two current fields.
					BrokenRules.Assert("StartDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StartDate","StopDate",((!mStopDate.IsEmpty)&&mStartDate.IsEmpty));
					BrokenRules.Assert("StopDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StopDate","StartDate",((!mStartDate.IsEmpty)&&mStopDate.IsEmpty));	
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
					{BrokenRules.Assert("StartDateBeforeStopDate","Error.Object.StartDateAfterEndDate","StartDate",mStartDate.CompareTo(mStopDate)>-1);}
					MarkDirty();
				}
			}
		}//StopDate
		/// <summary>
		/// DateTime view of the stop field, with the same rule handling as dtStartDate.
		/// </summary>
		public DateTime dtStopDate
		{
			get{return mStopDate.Date;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mStopDate.Date!=value)
				{
					mStopDate.Date=value;
					BrokenRules.Assert("StartDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StartDate","StopDate",((!mStopDate.IsEmpty)&&mStartDate.IsEmpty));
					BrokenRules.Assert("StopDateRequired","Error.Object.RequiredFieldEmpty,ScheduleMarker.Label.StopDate","StartDate",((!mStartDate.IsEmpty)&&mStopDate.IsEmpty));
					if(!mStopDate.IsEmpty && !mStartDate.IsEmpty)
					{BrokenRules.Assert("StartDateBeforeStopDate","Error.Object.StartDateAfterEndDate","StartDate",mStartDate.CompareTo(mStopDate)>-1);}
					MarkDirty();
				}
			}
		}//StopDate
		//--------------------------------------------------------------------------
		//	ARGB
		//--------------------------------------------------------------------------
		private int mARGB=0;
		/// <summary>
		/// Stored as is in the AARGB integer column, with no range check.
		/// </summary>
		public int ARGB
		{
			get{return mARGB;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mARGB!=value)
				{
					mARGB=value;
					MarkDirty();
				}
			}
		}//ARGB
		//--------------------------------------------------------------------------
		//	SourceID
		//--------------------------------------------------------------------------
		private Guid mSourceID=ScheduleMarkerGlobalSourceID;//defaults to global
		/// <summary>
		/// What this means depends on ScheduleMarkerSourceType: it is matched as a user, region,
		/// dispatch zone or scheduleable user group ID in ScheduleableUsersMarkerAppliesTo. The
		/// Global case never reads it. Type and ID are set independently, so a caller that changes
		/// one must keep the other consistent.
		/// </summary>
		public Guid SourceID
		{
			get{return mSourceID;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mSourceID!=value)
				{
					mSourceID=value;
					MarkDirty();
				}
			}
		}//SourceID
		//--------------------------------------------------------------------------
		//	ScheduleMarkerSourceType
		//--------------------------------------------------------------------------
		private ScheduleMarkerSourceTypes mScheduleMarkerSourceType=ScheduleMarkerSourceTypes.Global; //defaults to system global
		/// <summary>
		/// Selects which branch ScheduleableUsersMarkerAppliesTo takes. It is stored as an Int16
		/// and cast back from that column on fetch.
		/// </summary>
		public ScheduleMarkerSourceTypes ScheduleMarkerSourceType
		{
			get{return mScheduleMarkerSourceType;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mScheduleMarkerSourceType!=value)
				{
					mScheduleMarkerSourceType=value;
					MarkDirty();
				}
			}
		}//ScheduleMarkerSourceType
		//--------------------------------------------------------------------------
		//	COMPLETED
		//--------------------------------------------------------------------------
		private bool mCompleted=false; 
		public bool Completed
		{
			get{return mCompleted;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mCompleted!=value)
				{
					mCompleted=value;
					MarkDirty();
				}
			}
		}//Completed
		//--------------------------------------------------------------------------
		//	ScheduleableUsersMarkerAppliesTo
		//--------------------------------------------------------------------------

		/// <summary>
		/// get an arraylist of users that should be displaying this marker based on marker type
		/// </summary>
		public System.Collections.ArrayList ScheduleableUsersMarkerAppliesTo 
		{
			// Builds a new list of user GUIDs on each read, so callers get a fresh result that
			// reflects the current user, region and group data.
			get {

				System.Collections.ArrayList retval=new System.Collections.ArrayList();

				//Get list of all scheduleable users that are not archived
				UserListScheduleable li=null;
				// Loads the scheduleable user list for every type except User, which needs no
				// lookup. An unrecognised type also loads it, even though it adds nobody.
				if (this.mScheduleMarkerSourceType!=ScheduleMarkerSourceTypes.User)
					li=UserListScheduleable.GetList();

				switch(this.mScheduleMarkerSourceType)
				{
					case ScheduleMarkerSourceTypes.User:
						// A user marker applies only to its source user, and that user's Active
						// flag is not checked here.
						retval.Add(this.mSourceID);
						break;
					case ScheduleMarkerSourceTypes.Regional:

						foreach(UserListScheduleable.UserListScheduleableInfo inf in li)
						{
							//user must be active to be in the marker list
							if(inf.Active && inf.RegionID==this.mSourceID)
								retval.Add(inf.ID);
						}
						break;
					case ScheduleMarkerSourceTypes.DispatchZone:

						foreach(UserListScheduleable.UserListScheduleableInfo inf in li)
						{
							//user must be active to be in the marker list
							if(inf.Active && inf.DispatchZoneID==this.mSourceID)
								retval.Add(inf.ID);
						}
						break;
					case ScheduleMarkerSourceTypes.ScheduleableUserGroup:

						// Group membership is fetched on each call and then crossed with the
						// active scheduleable users, so group members who are not in that list are
						// left out.
						ScheduleableUserGroupUsersList g=ScheduleableUserGroupUsersList.GetList(this.mSourceID);

						foreach(UserListScheduleable.UserListScheduleableInfo inf in li)
						{
							//user must be active to be in the marker list
							if(inf.Active && g.Contains(inf.ID))
								retval.Add(inf.ID);
						}	
						break;
					case ScheduleMarkerSourceTypes.Global:

						foreach(UserListScheduleable.UserListScheduleableInfo inf in li)
						{
							//user must be active to be in the marker list
							if(inf.Active)
								retval.Add(inf.ID);
						}
						break;
					// Any other source type gives an empty list, which means no users get
					// notification events.
					default:
						break;
				}

				// Entries are boxed Guid values, so callers cast each one back, as
				// DataPortal_Update does.
				return retval;
			}
		}
		//--------------------------------------------------------------------------
		//	FollowType
		//--------------------------------------------------------------------------
		private RootObjectTypes mFollowType=RootObjectTypes.Nothing;
		public RootObjectTypes FollowType
		{
			get{return mFollowType;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mFollowType!=value)
				{
					mFollowType=value;
					MarkDirty();
				}
			}
		}//FollowType
		//--------------------------------------------------------------------------
		//	FollowID
		//--------------------------------------------------------------------------
		private Guid mFollowID=Guid.Empty;
		public Guid FollowID
		{
			get{return mFollowID;}
			set
			{
				if(bReadOnly){ThrowSetError();return;}
				if(mFollowID!=value)
				{
					mFollowID=value;
					MarkDirty();
				}
			}
		}//FollowID
		//--------------------------------------------------------------------------
		//	CanDuplicate (bool)
		//--------------------------------------------------------------------------
		public bool CanDuplicate
		{
			// Needs the write right on schedule markers and a saved, unchanged and valid object. A
			// new marker, or one with unsaved edits, cannot be duplicated.
			get
			{
				//We can duplicate if we have read/write permission and object validates with no broken rules
				if(!AyaBizUtils.CanWrite(RootObjectTypes.ScheduleMarker))
					return false;
				if(this.IsDirty || this.IsNew || !IsValid)
					return false;
				return true;   
			}
		}//

		//--------------------------------------------------------------------------
		//	Methods
		//--------------------------------------------------------------------------
		public ScheduleMarker Duplicate() 
		{
			// NewItem throws unless the right level is above 2. The copy is a new, unsaved object
			// with a new ID, and the caller must save it.
			ScheduleMarker newobj = ScheduleMarker.NewItem();

			//use current timestamp to prevent duplicate entries
			newobj.Name = DBUtil.CurrentWorkingDateTime.ToString();
								
			// Values are copied through the setters, so the copy's rules run as if a user had
			// typed them. Completed, creator and modifier are not copied, so the copy starts out
			// not completed.
			newobj.ARGB=this.ARGB;
			// The start is set while the copy still holds its default stop. For example, defaults
			// 09:00–10:00 and copied 14:00–15:00: setting start to 14:00 breaks the ordering rule
			// against the 10:00 stop, and setting stop to 15:00 clears it again.
			newobj.dtStartDate=this.dtStartDate;
			newobj.dtStopDate=this.dtStopDate;
			newobj.FollowID=this.FollowID;
			newobj.FollowType=this.FollowType;
			newobj.ScheduleMarkerSourceType=this.ScheduleMarkerSourceType;
			newobj.SourceID=this.SourceID;
			newobj.Notes=this.Notes;
								

			return newobj;
		}//just end duplicate

		/// <summary>
		/// Is this marker a followup or parent
		/// </summary>
		public bool IsFollowUp{get{ return this.mFollowID!=Guid.Empty;}}
		//--------------------------------------------------------------------------
		//	INTERNAL UTILITY METHODS
		//--------------------------------------------------------------------------
		private void ThrowSetError()
		{
			// Uses a localised format string filled with the localised object name. Every setter
			// uses it when the object is read-only.
			throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.ScheduleMarker")));
		}//end ThrowSetError
		public override string ToString()
		{
			// The type name followed by the ID, which GetHashCode also hashes.
			return "ScheduleMarker"+mID.ToString();
		}//end to string
		//--------------------------------------------------------------------------
		//	EQUALS
		//--------------------------------------------------------------------------
		public override bool Equals(object obj)
		{
			// Requires the exact same runtime type, so a subclass instance never equals a
			// ScheduleMarker.
			if (obj == null || this.GetType() != obj.GetType()) 
			{
				return false;
			}
			ScheduleMarker tmp=(ScheduleMarker)obj;
			// Identity is the ID alone, so two loaded copies of the same row compare equal even if
			// their edits differ.
			return this.mID==tmp.mID;
		}//end equals
		//--------------------------------------------------------------------------
		//	GET HASH CODE
		//--------------------------------------------------------------------------
		public override int GetHashCode()
		{
			// Hashes the same string that ToString returns, which keeps equal IDs giving equal
			// hashes, as Equals needs.
			return (("ScheduleMarker"+mID.ToString()).GetHashCode());
		}
		//--------------------------------------------------------------------------
		//	OTHER METHODS (static)
		//--------------------------------------------------------------------------
		#region GetSearchResult

		///<summary>
		/// Return a SearchResult struct for this object and the current user
		///</summary> 
		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
		{
			// A right level below 2 gives the same empty result as a missing row, so callers
			// cannot tell the two apart.
			if(AyaBizUtils.Right("Object.ScheduleMarker") < 2)
				return new SearchResult();
			
			SearchResult retval=new SearchResult();
			StringBuilder sb=new StringBuilder();
			SafeDataReader SDR=null;
			
			try
			{
				// Reads only the columns that search needs for the single marker with this ID.
				SDR = DBUtil.GetReaderFromSQLString("SELECT aSourceID, aScheduleMarkerSourceType, aCreated, aModified, aCreator, aModifier, aName, aNotes FROM aScheduleMarker WHERE (aID = @ID)",ID);
				if(!SDR.Read())
                    //shouldn't disclose even existance to users that aren't allowed to see
                    return new SearchResult();

                //This value is critical for scheduling region logic
                //if it doesn't match the caller's then they can't see it
                //therefore:
                Guid RegionID=SDR.GetGuid("aSourceID");
                // aSourceID is treated as a region only when the stored type is Regional; markers
                // of other types pass whatever their source ID is.
                Int16 mScheduleMarkerSourceType=SDR.GetInt16("aScheduleMarkerSourceType");
                if((ScheduleMarkerSourceTypes)mScheduleMarkerSourceType==ScheduleMarkerSourceTypes.Regional && !AyaBizUtils.InYourRegion(RegionID))
                    return new SearchResult();


				// The name is the description and also the first part of the searchable text,
				// followed by a space and the notes.
				retval.Description=SDR.GetString("aName");
				
				sb.Append(retval.Description);
				sb.Append(" ");
				sb.Append(SDR.GetString("aNotes"));
				//Transpose dates to local
				retval.Created = DBUtil.ToLocal(SDR.GetSmartDate("aCreated"));
				retval.Modified = DBUtil.ToLocal(SDR.GetSmartDate("aModified"));
				retval.Creator = SDR.GetGuid("aCreator");			
				retval.Modifier = SDR.GetGuid("aModifier");

			}
			finally
			{
				// The early returns above sit inside the try, so this finally also closes the
				// reader on those paths.
				if(SDR!=null)
					SDR.Close();
			}
			//process the search data
			ExtractAndRank ear = new ExtractAndRank();
			// The text is trimmed first, so empty notes leave no trailing space in the extract.
			ear.Process(sb.ToString().Trim(),searchTerms);
			retval.Extract = ear.Extract;
			retval.Rank = ear.Ranking;
			// A marker is its own root object, so its own ID and type are given as the ancestor.
			retval.AncestorRootObjectID=ID;
			retval.AncestorRootObjectType=RootObjectTypes.ScheduleMarker;
			return retval;
		}//end GetSearchResult
		#endregion

		//--------------------------------------------------------------------------
		//	OBJECT FACTORY METHODS
		//--------------------------------------------------------------------------
		public static ScheduleMarker NewItem()
		{
			// Creating needs a right level above 2.
			if(AyaBizUtils.Right("Object.ScheduleMarker")> 2)
				return new ScheduleMarker();
			throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.ScheduleMarker")));
		}//end NewItem
		//--------------------------------------------------------------------------
		//	GetItem
		//--------------------------------------------------------------------------
		public static ScheduleMarker GetItem(Guid _ID)
		{
			// The special new-object GUID gives a fresh marker through NewItem, which needs the
			// higher create right. Any other ID is fetched when the right level is above 1.
			if(_ID==AyaBizUtils.NewObjectGuid)
                return NewItem();
            if(AyaBizUtils.Right("Object.ScheduleMarker")>1)
                return (ScheduleMarker)DataPortal.Fetch(new Criteria(_ID));
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.ScheduleMarker")));
		}//end GetItem
		//--------------------------------------------------------------------------
		//	DeleteItem
		//--------------------------------------------------------------------------
		public static void DeleteItem(Guid _ID)
		{
			// Deleting needs a right level above 3. It goes straight to DataPortal_Delete by ID
			// without loading the object.
			if(AyaBizUtils.Right("Object.ScheduleMarker")> 3)
				DataPortal.Delete(new Criteria(_ID));
			else
				throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"),LocalizedTextTable.GetLocalizedTextDirect("O.ScheduleMarker")));
		}
		//--------------------------------------------------------------------------
		//	OTHER STATIC
		//--------------------------------------------------------------------------
		public static Guid ScheduleMarkerGlobalSourceID{get{return new Guid("{96AB6A7D-CAD7-4786-8911-127C0C4C1175}");}}

		//--------------------------------------------------------------------------
		//	GetIDFromName
		//--------------------------------------------------------------------------
		///<summary>
		/// Returns the GUID of an object with the specific unique the
		/// name parameter (read only)
		///</summary> 
		public static  Guid GetIDFromName(string Name)
		{
			// Looks up the ID through GuidFetcher, giving the table name, the aName column and the
			// name to match.
			return GuidFetcher.GetItem("ASCHEDULEMARKER", "ANAME",Name);
		}

		//--------------------------------------------------------------------------
		//	OBJECT GARRONEX NOTIFICATIONS AND REMINDERS METHODS
		//--------------------------------------------------------------------------
		internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
		{

			
			//Load this object
			ScheduleMarker mainObj=ScheduleMarker.GetItem(d.RootObjectID);

			// The marker is loaded through GetItem, so the rights check for retrieval applies to
			// building notifications too.
			string eventName="";

			//get the corresponding enum text based on the event type
			switch(d.EventType)
			{
				// Only these two event codes get a label; any other code leaves the subject and
				// body prefix empty.
				case 1: //EventTypes.Created: 
					eventName=LocalizedTextTable.GetLocalizedTextDirect("ScheduleMarker.Label.Event.Created",d.Language);
					break;
				case 256: //EventTypes.PendingAlert:
					eventName=LocalizedTextTable.GetLocalizedTextDirect("ScheduleMarker.Label.Event.PendingAlert",d.Language); 
					break;
			}

			string subject=eventName;
			string body=eventName;

			NotifyMessage nmsg=null;

				
			string startdate="";
			string stopdate="";

			// Add in time zone offset
			if(d.TimeZoneOffset!=0)
			{
				// Treats the stored local value as server time, converts it to UTC, then shifts it
				// by the recipient's offset. For example, 09:00 on a UTC-5 server becomes 14:00
				// UTC, and an offset of +1 gives 15:00.
				DateTime tmpdt;
				tmpdt=mainObj.dtStartDate;
				tmpdt=tmpdt.ToUniversalTime();
				tmpdt=tmpdt.AddHours(d.TimeZoneOffset);
				startdate=tmpdt.ToString();

				tmpdt=mainObj.dtStopDate;
				tmpdt=tmpdt.ToUniversalTime();
				tmpdt=tmpdt.AddHours(d.TimeZoneOffset);
				stopdate=tmpdt.ToString();
			}
			else
			{
				// With a zero offset, the local values from the fetch are shown unchanged.
				DateTime tmpdt;
				tmpdt=mainObj.dtStartDate;
				startdate=tmpdt.ToString();
				tmpdt=mainObj.dtStopDate;
				stopdate=tmpdt.ToString();
			}


			// Brief messages have an empty subject and one line of text. When MaxCharacters is
			// positive the body is cut to that length, so a 45-character body with a limit of 20
			// keeps its first 20 characters. Zero or a negative limit means no cut.
			if(d.Format==NotifyDeliveryMessageFormats.Brief)
			{
				body+=":"+mainObj.Name+" "+startdate+" - "+stopdate;

				if(d.MaxCharacters>0 && body.Length>d.MaxCharacters)
					nmsg=new NotifyMessage("",body.Substring(0,d.MaxCharacters));
				else
					nmsg=new NotifyMessage("",body);
			}
			else
			{

				
				//schedule marker
				//start day
				//stop day
				//notes

				subject+=": "+ mainObj.Name;

				// The full format puts the name, then the localised start, stop and notes labels,
				// each on its own CRLF-separated line.
				body+=": "+mainObj.Name+"\r\n"+
				LocalizedTextTable.GetLocalizedTextDirect("ScheduleMarker.Label.StartDate",d.Language)+": "+startdate+"\r\n"+
				LocalizedTextTable.GetLocalizedTextDirect("ScheduleMarker.Label.StopDate",d.Language)+": "+stopdate+"\r\n"+
				LocalizedTextTable.GetLocalizedTextDirect("ScheduleMarker.Label.Notes",d.Language)+": "+mainObj.Notes
					;
				


				nmsg=new NotifyMessage(subject,body);
			}

			return nmsg;

		}//END GET NOTIFICATION MESSAGE	
		//--------------------------------------------------------------------------
		//	DATA ACCESS
		//--------------------------------------------------------------------------
		//	Fetch
		//--------------------------------------------------------------------------
		protected override void DataPortal_Fetch(object Criteria)     
		{
			// Must be false while loading, because Name is assigned through its setter below.
			bReadOnly=false; //start with r/w, move to r/o later if user lacks write rights
			Criteria crit=(Criteria)Criteria;

			SafeDataReader dr=null;
			try      
			{
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM aScheduleMarker WHERE aID=@ID;", crit.ID);
				if(!dr.Read())
					DBUtil.ThrowFetchError("ScheduleMarker ID: "+crit.ID.ToString());

				mID = dr.GetGuid("aID");
				mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
				mModifier = dr.GetGuid("aModifier");				
				// Name goes through the setter so the name rules run on stored data. Every other
				// field is assigned directly, so the date rules are not re-run on fetch.
				Name = dr.GetString("aName");
				mNotes = dr.GetString("aNotes");
				mStartDate=DBUtil.ToLocal(dr.GetSmartDate("aStartDate"));
				mStopDate=DBUtil.ToLocal(dr.GetSmartDate("aStopDate"));
				mSourceID=dr.GetGuid("aSourceID");				
				mScheduleMarkerSourceType = (ScheduleMarkerSourceTypes)dr.GetInt16("aScheduleMarkerSourceType");
				mARGB = dr.GetInt32("AARGB");
				mFollowID = dr.GetGuid("aFollowID");
				mFollowType = (RootObjectTypes)dr.GetInt16("aFollowType");
				mCompleted = dr.GetBoolean("ACOMPLETED");				
			}
			finally      
			{
				if(dr!=null)
					dr.Close();
			}
			
			
			// MarkOld clears the new and dirty state left by the Name setter. Read-only is decided
			// only after loading, so the rights check cannot block the load itself; it applies
			// below right level 3.
			MarkOld();
			//Record effective read/write rights for this object
			bReadOnly=AyaBizUtils.Right("Object.ScheduleMarker")< 3; 
		}//end DataPortal_Fetch
        
		//--------------------------------------------------------------------------
		//	Update
		//--------------------------------------------------------------------------
		protected override void DataPortal_Update()
		{
			// Passes the Modified value held since the fetch or the last save. This check runs
			// before both the delete path and the write path.
			if(!this.IsNew)
				DBUtil.CheckSafeToUpdate(mModified.Date, this.mID,"aScheduleMarker");

			// Only a row that already exists is removed from the database; a new object that was
			// marked deleted just skips to the reset.
			if(IsDeleted)
			{
				//DELETE
				if(!this.IsNew)
				{
					DBCommandWrapper cmdDelete=DBUtil.GetCommandFromSQL("DELETE FROM aScheduleMarker WHERE aID = @ID;");
					cmdDelete.AddInParameter("@ID",DbType.Guid, this.mID);
					using (IDbConnection cn=DBUtil.DB.GetConnection())
					{
						cn.Open();
						IDbTransaction tr=cn.BeginTransaction();
						try
						{
							// The row and its keywords are removed in one transaction, which rolls
							// back and rethrows on any failure.
							DBUtil.DB.ExecuteNonQuery(cmdDelete,tr); 
							DBUtil.RemoveKeywords(tr,RootObjectTypes.ScheduleMarker,this.mID);
							tr.Commit();
						}
						catch
						{
							tr.Rollback();
							throw;
						}
						finally
						{
							cn.Close();
						}
					}
					//remove notification event
					if (AyaBizUtils.GlobalSettings.UseNotification)
                        NotifyEvent.RemoveAllEventsForObject(mID);
				}
			
				//leave nothing left behind
				this.MarkNew();
				return;
			}
			//whether new or old need a date to work with
			//For ScheduleMarker specifically if both dates are empty then create default start/stop
			if(this.mStartDate.IsEmpty && this.mStopDate.IsEmpty)
			{
				// A default one-hour span is filled in only when both dates are empty; if just one
				// is empty, nothing is filled in here.
				this.mStartDate=new SmartDate(DBUtil.CurrentWorkingDateTime);
				this.mStopDate=new SmartDate(DBUtil.CurrentWorkingDateTime.AddHours(1));
			}
			// One timestamp is used both for @Modified and for mModified after the commit, so
			// memory and the row agree.
			System.DateTime dt=DBUtil.CurrentWorkingDateTime;
			
			DBCommandWrapper cmd=null;
			// IsNew chooses INSERT or UPDATE. The UPDATE leaves aCreated and aCreator untouched.
			if(this.IsNew)
				cmd=DBUtil.GetCommandFromSQL("INSERT INTO aScheduleMarker (aID, aName, aNotes, aStartDate, aStopDate, aScheduleMarkerSourceType, aSourceID, AARGB, aCreated,aModified,aCreator,aModifier, aFollowID, aFollowType, ACOMPLETED) VALUES (@ID,@Name, @Notes,@StartDate,@StopDate,@ScheduleMarkerSourceType, @SourceID,@ARGB,@Created,@Modified,@CurrentUserID,@CurrentUserID, @FollowID, @FollowType, @COMPLETED)");
			else
				cmd=DBUtil.GetCommandFromSQL("UPDATE aScheduleMarker SET aID=@ID, aName=@Name, aNotes=@Notes, aStartDate=@StartDate, aStopDate=@StopDate, aScheduleMarkerSourceType=@ScheduleMarkerSourceType, aSourceID=@SourceID, AARGB=@ARGB, aModifier=@CurrentUserID, aModified=@Modified, aFollowID=@FollowID, aFollowType=@FollowType, ACOMPLETED=@COMPLETED WHERE aID=@ID");
			cmd.AddInParameter("@ID",(DbType.Guid), this.mID);
			cmd.AddLargeStringInParameter("@Notes",this.mNotes);
			cmd.AddInParameter("@Name",(DbType.String), this.mName);
			
			// Local dates are converted to UTC for storage, the mirror of the ToLocal calls in
			// DataPortal_Fetch.
			cmd.AddInParameter("@StartDate",System.Data.DbType.DateTime, DBUtil.ToUTC(this.mStartDate).DBValue);
			cmd.AddInParameter("@StopDate",System.Data.DbType.DateTime, DBUtil.ToUTC(this.mStopDate).DBValue);
			cmd.AddInParameter("@SourceID",(DbType.Guid), this.mSourceID);
			cmd.AddInParameter("@ScheduleMarkerSourceType",System.Data.DbType.Int16, (int)this.mScheduleMarkerSourceType);
			cmd.AddInParameter("@ARGB",System.Data.DbType.Int32, this.mARGB);
			
			cmd.AddInParameter("@FollowID",System.Data.DbType.Guid, this.mFollowID);
			cmd.AddInParameter("@FollowType",System.Data.DbType.Int16,(int)this.mFollowType);
			
			cmd.AddInParameter("@COMPLETED",(DbType.Boolean), this.mCompleted);
			// The current user fills both creator and modifier on insert, but only modifier on
			// update.
			cmd.AddInParameter("@CurrentUserID",(DbType.Guid), this.CurrentUserID);
			cmd.AddInParameter("@Created",System.Data.DbType.DateTime, DBUtil.ToUTC(this.mCreated).DBValue);
			cmd.AddInParameter("@Modified",System.Data.DbType.DateTime, DBUtil.ToUTC(dt));
			using (IDbConnection cn=DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction tr=cn.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmd,tr); 
					// IsNew is read here, before MarkOld changes it, so the keyword processing
					// knows whether this was an insert. The keywords come from the name and notes.
					DBUtil.ProcessKeywords(tr,this.mID,RootObjectTypes.ScheduleMarker,this.IsNew,AyaBizUtils.Break(false,mName,mNotes));
					// MarkOld runs inside the try, before Commit, so a failed commit throws back
					// to the caller.
					MarkOld();
					tr.Commit();
				}
				catch
				{
					tr.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}	
			}
			// Updated after the commit so that the next save's concurrency check uses this save's
			// time.
			mModified.Date=dt;
			//update notification
			if (AyaBizUtils.GlobalSettings.UseNotification)
			{
				// Old events are cleared before new ones are added, so a changed start date or
				// source does not leave stale alerts behind.
				if(!this.IsNew)
					NotifyEvent.RemoveAllEventsForObject(this.mID);
				// Asks whether anyone subscribes to each event type. Both calls come before the
				// user list is built, so the list is not fetched when neither event type has a
				// subscriber.
				bool NewEventIsInteresting=NotifyEventOfInterestFetcher.IsEventInteresting(RootObjectTypes.ScheduleMarker,(int)ScheduleMarkerEvent.Created,Guid.Empty);//Guid.Empty=any
				bool StartDateRequiredEventIsInteresting=NotifyEventOfInterestFetcher.IsEventInteresting(RootObjectTypes.ScheduleMarker,(int)ScheduleMarkerEvent.PendingAlert,Guid.Empty);//Guid.Empty=any
				
				if(NewEventIsInteresting | StartDateRequiredEventIsInteresting)
				{
					//Get list of all effected users:
					ArrayList users=this.ScheduleableUsersMarkerAppliesTo;
					// Each user gets a Created event with an empty date and a PendingAlert event
					// dated at the start. For example, three users with both events wanted give
					// six AddOrUpdateEvent calls.
					for(int i=0;i<users.Count;i++)
					{
						if(NewEventIsInteresting)
						 	NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ScheduleMarker,this.mID,(int)ScheduleMarkerEvent.Created,(Guid)users[i],new SmartDate(),Guid.Empty);
						if(StartDateRequiredEventIsInteresting)
							NotifyEvent.AddOrUpdateEvent(RootObjectTypes.ScheduleMarker,this.mID,(int)ScheduleMarkerEvent.PendingAlert,(Guid)users[i],this.mStartDate,Guid.Empty);
					}
					
				}  
			}           
		}//end update

		//--------------------------------------------------------------------------
		//	Delete
		//--------------------------------------------------------------------------
		protected override void DataPortal_Delete(object Criteria)     
		{
			// Works from the criteria ID alone, with no loaded object, so there is no concurrency
			// check on this path.
			Criteria crit=(Criteria)Criteria;
			
			DBCommandWrapper cmd=DBUtil.GetCommandFromSQL("DELETE FROM aScheduleMarker WHERE aID = @ID;");
			cmd.AddInParameter("@ID",DbType.Guid, crit.ID);
			using (IDbConnection cn=DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction tr=cn.BeginTransaction();
				try
				{
					// The row and its keywords go in one transaction, which rolls back and
					// rethrows on failure. Notification events are removed only after the commit.
					DBUtil.DB.ExecuteNonQuery(cmd,tr); 
					DBUtil.RemoveKeywords(tr,RootObjectTypes.ScheduleMarker,crit.ID);
					tr.Commit();
				}
				catch
				{
					tr.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}

				//remove notification event
				if (AyaBizUtils.GlobalSettings.UseNotification)
                    NotifyEvent.RemoveAllEventsForObject(crit.ID);
			}
		}//end delete

		#region criteria
    
		///<summary>
		/// ScheduleMarker DataPortal Criteria object
		///</summary> 
		///<remarks>
		///Child class of ScheduleMarker 
		///</remarks>
		[Serializable()]
		private class Criteria
		{
			//------------------------------------------------------------------
			//	Internals
			//------------------------------------------------------------------
			public Guid ID;
		
			//------------------------------------------------------------------
			//	Constructor
			//		Guid	: A specific ID to fetch one record
			//------------------------------------------------------------------
			public Criteria(Guid _ID)
			{
				// Carries only the marker ID across the data portal, for both fetch and delete.
				ID=_ID;
			}
		}//end criteria class
        #endregion

    //class end
    }
//namespace end
}
