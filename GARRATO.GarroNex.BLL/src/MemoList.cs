/*
 * Builds a read-only list of memos for grids and reports. It holds either the memos addressed to
 * the current user, filtered and sorted by grid criteria XML, or an explicit set of memo IDs.
 * Static factories wrap the request in a Criteria and send it through the CSLA DataPortal to
 * DataPortal_Fetch. That method runs one SQL query that joins the sender and the sender's region,
 * and turns each row into a MemoListInfo struct. The constructor loads a relative-time formatter
 * for the user's language, and each row's relative date is measured against one shared "now".
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using GARRATO.Data;
using CSLA;
using CSLA.Data;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class MemoList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// Created in the constructor and used in DataPortal_Fetch to turn each creation date into
        /// text relative to the time of the fetch.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        public MemoListInfo this[int Item]
        {
            get
            {
                return (MemoListInfo)List[Item];
            }
        }

        /// <summary>
        /// Scans the list in order and returns the subject's display text; an unknown ID gives
        /// "Missing: " followed by the ID, never null.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (MemoListInfo info in List)
                    if (info.ID == ItemID)
                        return info.mSubject.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Matches by memo ID only, through MemoListInfo.Equals.
        /// </summary>
        public Boolean Contains(MemoListInfo obj)
        {
            foreach (MemoListInfo info in List)
                if (info.Equals(obj))
                    return true;
            return false;
        }

        protected MemoList()
        {
            // Every list, including empty ones built without the database, loads the formatter for
            // the current user's language.
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

        public static string ReportKey
        {
            get { return "MemoList"; }
        }
        public static string DetailedReportKey
        {
            get { return ""; }
        }

        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.Memo; }
        }

        public String LocaleKey
        {
            get { return "Memo.Label.List"; }
        }

        public static Type ListRecordType
        {
            get { return typeof(MemoListInfo); }
        }
        public static string IDField
        {
            get
            {
                return "ID";
            }
        }
        public static string IDFieldDetailed
        {
            //Override this if you need a combined primary key for a detailed report, base class assumes ID is fine 
            //but in some cases it's not enough, such as workorderitem that needs parent and child ids both to format the report
            //in the detailed layout format
            get { return IDField; }
        }

        /// <summary>
        /// Properties with SqlColumnName name the SQL column or columns behind a grid column; ID,
        /// message and replied have no such mapping.
        /// </summary>
        [Serializable()]
        public struct MemoListInfo
        {

            //public variables contain data that is always loaded, don't use many of these!
            //private variables are synonymous with the fields that are bound to columns in a gridcontrol


            //This is not displayed in the grid but needs to be in the collection
            [Display(DisplayType.Hidden)]
            public Guid ID { get { return mID; } }

            [SqlColumnName("aMemo.aCreated")]
            [Display(DisplayType.DateTime)]
            public object LT_Memo_Label_Sent { get { return mCreated.DBValue; } }

            //This is the gridtext representation of the date
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public GridRelativeTimeCellItem LT_Memo_Label_Sent_Relative { get { return mCreatedRelative; } }


            [SqlColumnName("aUser.aLastName", "aMemo.aFromID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_Memo_Label_FromID { get { return mFrom; } }


            [SqlColumnName("aMemo.aSubject", "aMemo.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Memo)]
            public GridNameValueCellItem LT_Memo_Label_Subject { get { return mSubject; } }

            [Display(DisplayType.Hidden)]
            public string LT_Memo_Label_Message { get { return mMessage; } }


            [SqlColumnName("aMemo.aViewed")]
            [Display(DisplayType.Hidden)]
            public bool LT_Memo_Label_Viewed { get { return mViewed; } }

            [Display(DisplayType.SpecialControl)]
            public bool LT_Memo_Label_Replied { get { return mReplied; } }



            /// <summary>
            /// Set only by DataPortal_Fetch; because this is a struct, the list stores boxed
            /// copies.
            /// </summary>
            internal Guid mID;
            internal SmartDate mCreated;
            internal GridRelativeTimeCellItem mCreatedRelative;
            internal GridNameValueCellItem mSubject;
            internal string mMessage;
            internal GridNameValueCellItem mFrom;
            internal bool mViewed;
            internal bool mReplied;



            /// <summary>
            /// Two entries are equal when their memo IDs match; the other fields are ignored.
            /// </summary>
            public bool Equals(MemoListInfo obj)
            {
                return this.ID.Equals(obj.ID);
            }
        }

        internal static MemoList Get(String Filter, int MaxRecords, List<Guid> IDList)
        {
            return (MemoList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }





        /// <summary>
        /// Gets a list of objects from an xml blob 
        /// as prepared by grid package
        /// </summary>
        public static MemoList GetList(String xmlCriteria)
        {
            // Passing -1 removes the TOP limit, and a null ID list selects the criteria query.
            return (MemoList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// Returns a list object of a specific item,
        /// used for grid control RowViewMode when the passed in object is new (select *) 
        /// </summary>
        public static MemoList GetListForSingleItem(Guid MemoID)
        {
            List<Guid> IDList = new List<Guid>();
            IDList.Add(MemoID);
            // A single memo is fetched through the ID-list path as a one-element list.
            return GetListFromIDList(IDList);
        }


        public static MemoList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns without querying, since the IN clause built in
            // DataPortal_Fetch needs at least one ID.
            if (IDList.Count == 0)
                return new MemoList();
            return (MemoList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static MemoList GetEmptyList()
        {
            return new MemoList();
        }

        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            // Captured once, so every row's relative time is measured against the same moment.
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            try
            {
                //Are we getting specific object(s) from IDList? or just a list based on criteria
                if (crit.IDList != null)
                {
                    // Each ID is written as an uppercase, brace-wrapped, quoted literal followed
                    // by a comma.
                    StringBuilder SBIDList = new StringBuilder();
                    SBIDList.Append(" WHERE (aMemo.aID in (");
                    foreach (Guid G in crit.IDList)
                    {
                        SBIDList.Append("'");
                        SBIDList.Append("{");
                        SBIDList.Append(G.ToString().ToUpperInvariant());
                        SBIDList.Append("}");
                        SBIDList.Append("',");
                    }
                    // Drops the trailing comma; with two IDs the clause reads " WHERE (aMemo.aID
                    // in ('{...}','{...}')) ".
                    SBIDList.Length = SBIDList.Length - 1;
                    SBIDList.Append(")) ");
                    // The ID-list query does not filter by recipient and takes no grid filter
                    // columns; only the sort order comes from the criteria XML.
                    dr = DBUtil.GetReaderFromSQLString("SELECT aMemo.aID, aMemo.aCreated, aMemo.aViewed, aMemo.aReplied, aMemo.aSubject, aMemo.aMessage, aMemo.aFromID, aUser.aFirstName, aUser.aLastName, aUser.aInitials, AREGION.ANAME AS AREGIONNAME, aUser.aEmployeeNumber FROM aMemo  LEFT OUTER JOIN aUser ON aMemo.aFromID = aUser.aID  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) " + SBIDList.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                else
                {
                    // Restricts rows to memos sent to the current user (aToID = @ID), then appends
                    // the grid filter and sort clauses from the criteria XML.
                    String cmdtext = ("SELECT ~MAXRECS~ aMemo.aID, aMemo.aCreated, aMemo.aViewed, aMemo.aReplied, aMemo.aSubject, aMemo.aMessage, aMemo.aFromID, aUser.aFirstName, aUser.aLastName, aUser.aInitials, AREGION.ANAME AS AREGIONNAME, aUser.aEmployeeNumber FROM aMemo  LEFT OUTER JOIN aUser ON aMemo.aFromID = aUser.aID  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) WHERE (aMemo.aToID = @ID) " + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                    // The ~MAXRECS~ placeholder becomes, for example, "TOP 50" when MaxRecords is
                    // 50, and is removed when MaxRecords is zero or less.
                    if (crit.MaxRecords > 0)
                        cmdtext = cmdtext.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        cmdtext = cmdtext.Replace("~MAXRECS~", "");
                    dr = DBUtil.GetReaderFromSQLString(cmdtext, this.CurrentUserID);
                }
                while (dr.Read())
                {
                    // Declared without new, so C# requires each of the eight fields to be assigned
                    // before the Add below; a new struct field must be set here as well.
                    MemoListInfo M;
                    M.mID = dr.GetGuid("aID");

                    M.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    M.mCreatedRelative = new GridRelativeTimeCellItem(rtfm.Format(dtNow, M.mCreated));

                    // The sender's name is formatted with the global display format; with the LEFT
                    // OUTER JOIN a missing sender yields nulls, which SafeDataReader returns as
                    // defaults.
                    M.mFrom = new GridNameValueCellItem(dr.GetGuid("aFromID"), User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat), RootObjectTypes.User);
                    // The subject cell carries the memo's own ID, which the Guid indexer above
                    // matches against.
                    M.mSubject = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aSubject"), RootObjectTypes.Memo);
                    M.mViewed = dr.GetBoolean("aViewed");
                    M.mReplied = dr.GetBoolean("aReplied");

                    M.mMessage = dr.GetString("aMessage");

                    this.InnerList.Add(M);
                }
            }
            finally
            {
                // The reader is closed even when reading a row fails.
                if (dr != null)
                    dr.Close();
            }

        }



        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public String CriteriaXML;
            public int MaxRecords;

            /// <summary>
            /// A non-null IDList selects the ID query in DataPortal_Fetch; CriteriaXML supplies the
            /// filter and sort, and MaxRecords the TOP limit.
            /// </summary>
            public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
    }
}
