/*
 * Builds a read-only list of calendar entries for a date range by running two queries. The first
 * reads scheduled-user rows of workorder items and the second reads schedule markers. GetList and
 * GetListWithClosed either return an empty list or send a Criteria through the CSLA data portal to
 * DataPortal_Fetch. DataPortal_Fetch turns each row it keeps into an AppointmentListInfo struct
 * and adds it to InnerList. For scheduled rows it drops users who are not active scheduleable
 * users and builds the subject from a bracket-token template. For markers it filters by source
 * type and region. Callers then read entries by position or by source object ID.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;

using System.Collections.Generic;
using System.Linq;
using System.Text;




namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Read only list of scheduled workorder items and schedule markers within a date range
	/// </summary>
	[Serializable()]
	public class AppointmentList : ReadOnlyCollectionBase
	{
        #region Constructor

        /// <summary>
        /// Protected so that instances come from the static factories or the data portal. The
        /// factories also call it directly to return an empty list when a date bound is unset.
        /// </summary>
        protected AppointmentList()
        {
        }

        #endregion

        #region Business Methods

        #region Nested Info



        /// <summary>
        /// One calendar entry. Because this is a struct, the indexers hand back copies, so calling
        /// the IsEmpty setter on a returned entry does not change the entry stored in the list.
        /// </summary>
        [Serializable]
        public struct AppointmentListInfo
        {
            /// <summary>
            /// Both fetch loops set this to false, and IsEmpty is the only property with a setter.
            /// </summary>
            internal bool mIsEmpty;
            internal Guid mWorkorderID;
            internal Guid mWorkorderItemID;
            internal int mServiceNumber;
            /// <summary>
            /// Says whom the entry belongs to. Scheduled rows always use User with the scheduled
            /// user's ID. Markers take the type from their source type and the ID from aSourceID.
            /// </summary>
            internal RootObjectTypes mAppliesToObjectType;
            internal Guid mAppliesToObjectID;
            /// <summary>
            /// Identifies the row the entry came from, either a scheduled-user row or a schedule
            /// marker. SourceObjectID is the key that Equals, Contains and the Guid indexer
            /// compare.
            /// </summary>
            internal RootObjectTypes mSourceObjectType;
            internal Guid mSourceObjectID;
            internal string mSubject;
            internal string mDetails;
            internal DateTime mStartDateTime;
            internal DateTime mEndDateTime;
            internal bool mAllDay;
            internal bool mShowPriorityFlag;
            /// <summary>
            /// Both colour fields hold ARGB integers. PriorityARGB comes from the item's priority
            /// and is 0 when there is none. BackColorARGB comes from the workorder status colour
            /// for scheduled rows and from the marker's own colour for markers.
            /// </summary>
            internal int mPriorityARGB;
            internal int mBackColorARGB;

            public bool IsEmpty
            {
                get { return mIsEmpty; } set { mIsEmpty = value; }
            }

            public RootObjectTypes AppliesToObjectType
            {
                get { return mAppliesToObjectType; }
            }
            public Guid AppliesToObjectID
            {
                get { return mAppliesToObjectID; }
            }

            public RootObjectTypes SourceObjectType
            {
                get { return mSourceObjectType; }
            }
            public Guid SourceObjectID
            {
                get { return mSourceObjectID; }
            }

            public Guid WorkorderID
            {
                get { return mWorkorderID; }
            }
            public Guid WorkorderItemID
            {
                get { return mWorkorderItemID; }
            }
            public int ServiceNumber
            {
                get { return mServiceNumber; }
            }

            public string Subject
            {
                get { return mSubject; }
            }
            public string Details
            {
                get { return mDetails; }
            }
            public DateTime StartDateTime
            {
                get { return mStartDateTime; }
            }
            public DateTime EndDateTime
            {
                get { return mEndDateTime; }
            }
            public bool AllDay
            {
                get { return mAllDay; }
            }
            public int PriorityARGB
            {
                get { return mPriorityARGB; }
            }
            
            public bool ShowPriorityFlag
            {
                get { return mShowPriorityFlag; }
            }

            public int BackColorARGB
            {
                get { return mBackColorARGB; }
            }

            /// <summary>
            /// This overload compares only SourceObjectID, so two entries with different subjects
            /// or times count as equal when they share a source ID.
            /// </summary>
            public bool Equals(AppointmentListInfo obj)
            {
                return ((mSourceObjectID.Equals(obj.mSourceObjectID)));
            }
        }
        #endregion


        /// <summary>
        /// Returns a copy of the struct stored at that position. Order follows fetch order: all
        /// scheduled items first, then markers.
        /// </summary>
        public AppointmentList.AppointmentListInfo this[int Item]
        {
            get { return (AppointmentList.AppointmentListInfo)List[Item]; }
        }
        /// <summary>
        /// Scans the list in order and returns the first entry whose SourceObjectID matches. Throws
        /// ArgumentException when nothing matches rather than returning an empty entry.
        /// </summary>
        public AppointmentList.AppointmentListInfo this[Guid o]
        {
            get
            {
                foreach (AppointmentList.AppointmentListInfo obj in List)
                {
                    if(obj.mSourceObjectID==o)
                         return obj;
                }
                throw new ArgumentException("AppointmentList: SourceObjectID not found\r\n");
            }
        }
        /// <summary>
        /// Uses the struct's Equals, so it reports a match whenever any stored entry has the same
        /// SourceObjectID.
        /// </summary>
        public bool Contains(AppointmentList.AppointmentListInfo obj)
        {
            foreach (AppointmentList.AppointmentListInfo _obj in List)
            {
                if (_obj.Equals(obj))
                    return true;
            }
            return false;
        }



		#endregion

		#region Shared Method

        /// <summary>
        /// Returns an empty list without a database call if either bound equals DateTime.MinValue.
        /// Otherwise it fetches with IncludeClosed false, so closed workorders are excluded.
        /// Passing Guid.Empty as UserID leaves out the user filter, so every user's items are
        /// returned.
        /// </summary>
        public static AppointmentList GetList(DateTime Start, DateTime End, Guid UserID)
        {

            if (Start == DateTime.MinValue || End == DateTime.MinValue)
            {
                return new AppointmentList();
            }

            return (AppointmentList)CSLA.DataPortal.Fetch(new Criteria(Start, End, UserID, false));
        }
        /// <summary>
        /// Same as GetList, except IncludeClosed is true, so the aClosed condition is never added
        /// to the query.
        /// </summary>
        public static AppointmentList GetListWithClosed(DateTime Start, DateTime End, Guid UserID)
        {
            if (Start == DateTime.MinValue || End == DateTime.MinValue)
            {
                return new AppointmentList();
            }
            return (AppointmentList)CSLA.DataPortal.Fetch(new Criteria(Start, End, UserID, true));
        }
    

		#endregion

        #region Criteria

        /// <summary>
        /// Carries the date range, user and closed flag to DataPortal_Fetch. It is marked
        /// Serializable so it can travel through the data portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public DateTime Start;
            public DateTime End;
            public Guid UserID;
            public bool IncludeClosed;
            public Criteria(DateTime _Start, DateTime _End, Guid _UserID,bool _IncludeClosed)
            {
                Start = _Start;
                End = _End;
                UserID = _UserID;
                IncludeClosed = _IncludeClosed;
            }
        }

        #endregion


        #region Data Access

        /// <summary>
        /// Runs the scheduled-user query first and the schedule marker query second, adding entries
        /// to InnerList as it goes. A row can be skipped by the user or region checks, but the loop
        /// still moves on to the next row.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {

            // Takes the template from AyaBizUtils.GlobalSettings when that is loaded, and
            // otherwise from Global.GetItem().
            String WorkorderSummaryTemplate = "";
            if(AyaBizUtils.GlobalSettings !=null)
                WorkorderSummaryTemplate = AyaBizUtils.GlobalSettings.WorkorderSummaryTemplate;
            else
                WorkorderSummaryTemplate = Global.GetItem().WorkorderSummaryTemplate;
            
            // A null or empty template is replaced with a default that expands the service number
            // and tells users where to customise the text.
            if (WorkorderSummaryTemplate == null || WorkorderSummaryTemplate == "")
                WorkorderSummaryTemplate = "WO#: [WorkorderService.Label.ServiceNumber]\r\n (You can customize the information displayed here\r\n in Global Settings workorder summary template)";
            List<string> Subjects = new List<string>();
            
        
            Criteria crit = (Criteria)Criteria;
            // The same reader variable serves both queries, and each query's finally block closes
            // it.
            SafeDataReader dr = null;

            //user filter criteria
            UserListScheduleable users = UserListScheduleable.GetList();

            try
            {
                // The SQL text is built by concatenation. Only values go in as parameters, and the
                // column aliases named here are the ones the reader asks for below.
                String CommandText = "SELECT ";
                //user
                CommandText += "aWorkorderItemScheduledUser.aStartDate, aWorkorderItemScheduledUser.aStopDate, ";
                CommandText += "aWorkorderItemScheduledUser.aUserID, ";
                //workorderservice
                CommandText += "aWorkorderService.aServiceNumber, ";
                //workorderitem
                CommandText += "aWorkorderItem.aWorkorderID, aWorkorderItemScheduledUser.aWorkorderItemID, ";
                CommandText += "aWorkorderItem.aTechNotes, ";
                CommandText += "aWorkorderStatus.AARGB AS aStatusARGB, aWorkorderItem.aWorkorderStatusID, ";
                CommandText += "aWorkorderItem.aPriorityID, aPriority.AARGB AS aPriorityARGB, ";
                CommandText += "aWorkorderItemScheduledUser.aID AS aSCHEDITEMID, aClient.aName AS aCLIENTNAME, ";
                CommandText += "aWorkorder.aCustomerContactName, ";
                CommandText += "aWorkorder.aCustomerReferenceNumber, aWorkorder.aInternalReferenceNumber, aWorkorder.aOnsite, ";
                CommandText += "aProject.aName AS aPROJECTNAME, aWorkorder.aSummary AS aWORKORDERSUMMARY, ";
                CommandText += "aWorkorderCategory.aName AS aWORKORDERCATEGORYNAME, ";

                //workorderservice
                CommandText += "aWorkorderService.aInvoiceNumber, ";
                //workorderitem
                CommandText += "aWorkorderItem.aRequestDate, aWorkorderItem.aSummary AS aWORKORDERITEMSUMMARY, ";
                //unit
                CommandText += "aUnit.aSerial, aUnitModel.aName AS aUNITMODELNAME, ";
                CommandText += "aUnitModelCategory.aName AS aUNITMODELCATEGORYNAME, aWorkorderStatus.aName AS aWORKORDERITEMSTATUSNAME, ";
                CommandText += "aDispatchZone.aName AS aDISPATCHZONENAME, aVendor.aName AS aUNITMODELVENDORNAME,";

                CommandText += " aWorkorder.aWorkorderType ";
                
                // The scheduled-user table is inner-joined to a bracketed join of workorder,
                // service and item. The LEFT JOINs keep items that have no unit, model, vendor,
                // category, project, client, zone, priority or status.
                CommandText += "FROM aWorkorderItemScheduledUser inner JOIN ";
                CommandText += "(aWorkorder INNER JOIN aWorkorderService ON aWorkorder.aID = aWorkorderService.aWorkorderID ";
                CommandText += "INNER JOIN aWorkorderItem ON aWorkorder.aID = aWorkorderItem.aWorkorderID ";
                CommandText += "LEFT JOIN aUnit ON aWorkorderItem.aUnitID = aUnit.aID ";
                CommandText += "LEFT JOIN aUnitModel ON aUnit.aUnitModelID = aUnitModel.aID ";
                CommandText += "LEFT JOIN aVendor ON aUnitModel.aVendorID = aVendor.aID ";
                CommandText += "LEFT JOIN aUnitModelCategory ON aUnitModel.aUnitModelCategoryID = aUnitModelCategory.aID ";
                CommandText += "LEFT JOIN aWorkorderCategory ON aWorkorder.aWorkorderCategoryID = aWorkorderCategory.aID ";
                CommandText += "LEFT JOIN aProject ON aWorkorder.aProjectID = aProject.aID ";
                CommandText += "LEFT JOIN aClient ON aWorkorder.aClientID = aClient.aID ";
                CommandText += "LEFT JOIN aDispatchZone ON aClient.aDispatchZoneID = aDispatchZone.aID ";
                CommandText += "LEFT JOIN aPriority ON aWorkorderItem.aPriorityID = aPriority.aID ";
                CommandText += "LEFT JOIN aWorkorderStatus ON aWorkorderItem.aWorkorderStatusID = aWorkorderStatus.aID) ";
                CommandText += "ON aWorkorderItem.aID = aWorkorderItemScheduledUser.aWorkorderItemID ";
                // A row is excluded only if it stops before the range starts or starts after the
                // range ends, so partial overlaps are kept and both ends are inclusive. Example:
                // with a range of 09:00 to 17:00, a row from 08:00 to 10:00 is kept, a row from
                // 07:00 to 08:30 is dropped, and a row stopping exactly at 09:00 is kept.
                CommandText += "WHERE (aWorkorder.aWorkorderType=1) AND (NOT((aWorkorderItemScheduledUser.aStopDate < @StartDateTime) or (aWorkorderItemScheduledUser.aStartDate > @EndDateTime)))";
                // Guid.Empty means no user filter.
                if (crit.UserID != Guid.Empty)
                    CommandText += "AND (aWorkorderItemScheduledUser.aUserID=@UserID) ";
                if (!crit.IncludeClosed)
                    CommandText += "AND (aWorkorder.aClosed=@False) ";
                // DBUtil.RegionAClientClause is appended only when the current user's region is
                // not the default region.
                if (User.CurrentUserRegionID != Region.DefaultRegionID)
                {
                    CommandText += DBUtil.RegionAClientClause;
                }

                GARRATO.Data.DBCommandWrapper dbcw = DBUtil.DB.GetSqlStringCommandWrapper(CommandText);

                // Each optional parameter is added under the same condition that added its clause,
                // which keeps the SQL text and the parameter list in step.
                if (crit.UserID != Guid.Empty)
                    dbcw.AddInParameter("@UserID", DbType.Guid, crit.UserID);
                if (!crit.IncludeClosed)
                     dbcw.AddInParameter("@False", DbType.Boolean, false);

                // The range bounds are converted to UTC for the comparison. Dates read back are
                // converted with DBUtil.ToLocal before they are shown or stored.
                dbcw.AddInParameter("@StartDateTime", DbType.DateTime, DBUtil.ToUTC(crit.Start));
                dbcw.AddInParameter("@EndDateTime", DbType.DateTime, DBUtil.ToUTC(crit.End));

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbcw));
                while (dr.Read())
                {
                    //user filter
                    if (dr.GetGuid("aUserID") != Guid.Empty && !users.ContainsActiveUser(dr.GetGuid("aUserID")))
                        continue;
                    AppointmentListInfo info = new AppointmentListInfo();
                    info.mAllDay = false;
                    info.mIsEmpty = false;
                    // Every scheduled row applies to its user and uses the scheduled-user row ID,
                    // read through the aSCHEDITEMID alias, as its source.
                    info.mAppliesToObjectType = RootObjectTypes.User;
                    info.mAppliesToObjectID  = dr.GetGuid("aUserID");
                    info.mSourceObjectType = RootObjectTypes.WorkorderItemScheduledUser;
                    info.mSourceObjectID = dr.GetGuid("aSCHEDITEMID");
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mServiceNumber = dr.GetInt32("aServiceNumber");

                    info.mDetails = "";
                    //expand variables in subject
                    info.mSubject = WorkorderSummaryTemplate;
                    //check for duplicate subject and augment
                    string tmpSubject = info.mSubject;
                    int dupCount=0;
                    while(Subjects.Contains(tmpSubject))
                    {
                        dupCount++;
                        tmpSubject = info.mSubject +" (" + dupCount.ToString() +")";
                    }
                    if(info.mSubject != tmpSubject)
                        info.mSubject = tmpSubject;

                    // The lazy pattern matches each bracketed token, and (.|\n) lets a token cross
                    // a line break. string.Replace swaps every occurrence of the token, so a token
                    // repeated later in the template finds nothing left to replace. Tokens not
                    // listed here stay in the text as written. Example: the default template with
                    // service number 42 produces "WO#: 42" followed by the customisation note.
                    foreach (System.Text.RegularExpressions.Match s in System.Text.RegularExpressions.Regex.Matches(WorkorderSummaryTemplate, @"\[(.|\n)*?\]", System.Text.RegularExpressions.RegexOptions.Compiled | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace))
                    {
                        switch (s.Value)
                        {
                            //o variables
                            case "[O.Client]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aCLIENTNAME"));
                                break;
                            case "[O.Vendor]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aUNITMODELVENDORNAME"));
                                break;
                            case "[O.WorkorderCategory]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aWORKORDERCATEGORYNAME"));
                                break;
                            //o variables
                            case "[O.Unit]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aSerial"));
                                break;
                            case "[O.UnitModelCategory]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aUNITMODELCATEGORYNAME"));
                                break;
                            case "[O.UnitModel]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aUNITMODELNAME"));
                                break;
                            case "[O.WorkorderStatus]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aWORKORDERITEMSTATUSNAME"));
                                break;
                            case "[O.DispatchZone]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aDISPATCHZONENAME"));
                                break;

                            //WorkorderItemScheduledUser.Label.
                            case "[WorkorderItemScheduledUser.Label.StartDate]":
                                // Scheduled start and stop are read as SmartDate, converted to
                                // local time, and rendered with ToString.
                                info.mSubject = info.mSubject.Replace(s.Value, DBUtil.ToLocal(dr.GetSmartDate("aStartDate")).ToString());
                                break;
                            case "[WorkorderItemScheduledUser.Label.StopDate]":
                                info.mSubject = info.mSubject.Replace(s.Value, DBUtil.ToLocal(dr.GetSmartDate("aStopDate")).ToString());
                                break;
                            case "[O.WorkorderItemScheduledUser]":
                                // The user is named in the display format from GlobalSettings when
                                // that is loaded, otherwise from Global.GetItem(). Rows with no
                                // user get the text "-?-".
                                if (dr.GetGuid("aUserID") != Guid.Empty && AyaBizUtils.GlobalSettings != null)
                                    info.mSubject = info.mSubject.Replace(s.Value, (users[dr.GetGuid("aUserID")]).Name(AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                                else if (dr.GetGuid("aUserID") != Guid.Empty)
                                    info.mSubject = info.mSubject.Replace(s.Value, (users[dr.GetGuid("aUserID")]).Name(Global.GetItem().DefaultScheduleableUserNameDisplayFormat));
                                else
                                    info.mSubject = info.mSubject.Replace(s.Value, "-?-");
                                break;

                            //Workorder.Label.
                            case "[Workorder.Label.CustomerContactName]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aCustomerContactName"));
                                break;
                            case "[Workorder.Label.CustomerReferenceNumber]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aCustomerReferenceNumber"));
                                break;
                            case "[Workorder.Label.InternalReferenceNumber]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aInternalReferenceNumber"));
                                break;
                            case "[Workorder.Label.Onsite]":
                                // The onsite flag is rendered with bool.ToString, which gives
                                // "True" or "False".
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetBoolean("aOnsite").ToString());
                                break;
                            case "[O.Project]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aPROJECTNAME"));
                                break;
                            case "[Workorder.Label.Summary]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aWORKORDERSUMMARY"));
                                break;


                            //WorkorderService.Label.
                            case "[WorkorderService.Label.InvoiceNumber]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aInvoiceNumber"));
                                break;
                            case "[WorkorderService.Label.ServiceNumber]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetInt32("aServiceNumber").ToString());
                                break;


                            //WorkorderItem.Label.
                            case "[WorkorderItem.Label.RequestDate]":
                                info.mSubject = info.mSubject.Replace(s.Value, DBUtil.ToLocal(dr.GetSmartDate("aRequestDate")).ToString());
                                break;
                           
                            case "[WorkorderItem.Label.Summary]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aWORKORDERITEMSUMMARY"));
                                break;
                            case "[WorkorderItem.Label.TechNotes]":
                                info.mSubject = info.mSubject.Replace(s.Value, dr.GetString("aTechNotes"));
                                break;
                            default:
                                break;

                        }


                    }
                 
                    // Stored times are the scheduled-user row's start and stop converted to local
                    // time.
                    info.mEndDateTime = DBUtil.ToLocal(dr.GetDateTime("aStopDate"));
                    info.mStartDateTime = DBUtil.ToLocal(dr.GetDateTime("aStartDate"));
                    // The priority flag and colour are set only when the item has a priority ID.
                    // Otherwise the colour is 0 and the flag stays off.
                    if (dr.GetGuid("aPriorityID") != Guid.Empty)
                    {
                        info.mPriorityARGB = dr.GetInt32("aPriorityARGB");
                        info.mShowPriorityFlag = true;
                    }
                    else
                    {
                        info.mPriorityARGB = 0;//meaningless but let's set it to something
                        info.mShowPriorityFlag = false;
                    }

                    // The background colour always comes from the workorder status joined to the
                    // item, read through the aStatusARGB alias.
                    info.mBackColorARGB = dr.GetInt32("aStatusARGB");

                    
                    
                    InnerList.Add(info);

                }
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
            // Schedule markers use the same overlap test on their own dates. The SQL applies no
            // user, closed or region filter, so that filtering happens in the switch below.
            try
            {
                
                GARRATO.Data.DBCommandWrapper dbcw = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aScheduleMarkerSourceType, aSourceID,aID,aNotes,aName, aStopDate,aStartDate, AARGB FROM aScheduleMarker WHERE (NOT((aStopDate < @StartDateTime) or (aStartDate > @EndDateTime)))");
                dbcw.AddInParameter("@StartDateTime", DbType.DateTime, DBUtil.ToUTC(crit.Start));
                dbcw.AddInParameter("@EndDateTime", DbType.DateTime, DBUtil.ToUTC(crit.End));

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbcw));
                while (dr.Read())
                {
                    AppointmentListInfo info = new AppointmentListInfo();
                    info.mAllDay = false;
                    info.mIsEmpty = false;
                    // The source type column is read as a 16-bit integer and cast to
                    // ScheduleMarkerSourceTypes.
                    ScheduleMarkerSourceTypes SrcType = (ScheduleMarkerSourceTypes)dr.GetInt16("aScheduleMarkerSourceType");
                  
                    // Every marker applies to its aSourceID, whatever its source type.
                    info.mAppliesToObjectID = dr.GetGuid("aSourceID");
                    switch (SrcType)
                    {
                        case ScheduleMarkerSourceTypes.User: 
                            info.mAppliesToObjectType = RootObjectTypes.User;
                            // A user marker is skipped only when its source ID is set, is not
                            // ScheduleMarker.ScheduleMarkerGlobalSourceID, and is not an active
                            // user in users.
                            if (dr.GetGuid("aSourceID") != Guid.Empty && dr.GetGuid("aSourceID") != ScheduleMarker.ScheduleMarkerGlobalSourceID && !users.ContainsActiveUser(dr.GetGuid("aSourceID")))
                                continue;
                            break;//user options
                        case ScheduleMarkerSourceTypes.Regional: 
                            // A regional marker is kept if it applies to the default region, if
                            // the current user is in the default region, or if it matches the
                            // current user's region. Otherwise the row is skipped.
                            if(info.mAppliesToObjectID != Region.DefaultRegionID && User.CurrentUserRegionID != Region.DefaultRegionID && info.mAppliesToObjectID != User.CurrentUserRegionID)
                                continue;
                            info.mAppliesToObjectType = RootObjectTypes.Region;
                            break;
                        // Global, DispatchZone and ScheduleableUserGroup markers only map their
                        // type and are never filtered. A source type not listed here leaves
                        // AppliesToObjectType at the enum's default value.
                        case ScheduleMarkerSourceTypes.Global: info.mAppliesToObjectType = RootObjectTypes.Global;
                            break;
                        case ScheduleMarkerSourceTypes.DispatchZone: info.mAppliesToObjectType = RootObjectTypes.DispatchZone;
                            break;
                        case ScheduleMarkerSourceTypes.ScheduleableUserGroup: info.mAppliesToObjectType = RootObjectTypes.ScheduleableUserGroup;
                            break;
                    }

                    // Markers have no workorder, so WorkorderID and WorkorderItemID stay
                    // Guid.Empty and ServiceNumber stays 0.
                    info.mSourceObjectType = RootObjectTypes.ScheduleMarker;
                    info.mSourceObjectID = dr.GetGuid("aID");
                    // The marker's notes become Details and its name becomes Subject, with no
                    // template expansion or duplicate handling.
                    info.mDetails = dr.GetString("aNotes");
                    info.mSubject = dr.GetString("aName");
                    info.mEndDateTime = DBUtil.ToLocal(dr.GetDateTime("aStopDate"));
                    info.mStartDateTime = DBUtil.ToLocal(dr.GetDateTime("aStartDate"));
                    // Markers never show a priority flag, and their colour comes from the marker's
                    // own AARGB column.
                    info.mShowPriorityFlag = false;
                    info.mPriorityARGB = 0;
                    info.mBackColorARGB = dr.GetInt32("AARGB");


                    // Markers are added after all scheduled items, which is why the list holds
                    // workorder entries first and markers last.
                    InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }
        #endregion



    }
}
