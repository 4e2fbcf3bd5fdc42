/*
 * Builds a read-only, grid-oriented list of users from one SQL query that joins each user to its
 * region, vendor, dispatch zone, security group and client names. The static factories wrap a
 * Criteria (criteria XML, an optional ID list and a record cap) and pass it to DataPortal.Fetch,
 * which calls DataPortal_Fetch to build the SQL, read the rows and add one UserListInfo per user
 * that is not a utility user. Name-like fields are GridNameValueCellItem cells that pair an ID
 * with display text. The static key and type properties describe the list to the dynamic list
 * interface. Lookup by ID and Contains scan the list one entry at a time.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// UserList business object
    /// </summary>
    [Serializable()]
    public class UserList : ReadOnlyCollectionBase
    {
        //struct
        //this has to match the order and indexes in user list pick lists
        [Serializable]
        public struct UserListInfo
        {
            internal bool mActive;
            /// <summary>
            /// The user's own cells (first name, last name, initials, employee number) are all
            /// built with the user's aID as their ID, while the vendor, group, zone, region and
            /// client cells carry the ID and name of the joined row.
            /// </summary>
            internal GridNameValueCellItem mFirstName;
            internal GridNameValueCellItem mLastName;
            internal GridNameValueCellItem mInitials;
            internal GridNameValueCellItem mEmployeeNumber;
            internal GridNameValueCellItem mVendorID;
            internal GridNameValueCellItem mMemberOfGroup;
            internal GridNameValueCellItem mDispatchZoneID;
            internal GridNameValueCellItem mRegionID;
            internal GridNameValueCellItem mClientID;
            internal UserTypes mUserType;
            internal string mEmailAddress;
            internal string mPhone1;
            internal string mPhone2;
            internal string mPageAddress;
            internal bool mSubContractor;
            //dynamic properties

            [Display(DisplayType.TrueFalse)]
            public bool LT_User_Label_Active
            {
                get { return this.mActive; }
            }
            [Display(DisplayType.TrueFalse, ShowInLite = false)]
            public bool LT_User_Label_SubContractor
            {
                get { return this.mSubContractor; }
            }

            /// <summary>
            /// Each SqlColumnName pairs the text column with the ID column for the same cell, the
            /// same pair DataPortal_Fetch uses to build it (aFirstName with aID here).
            /// </summary>
            [SqlColumnName("aUser.aFirstName", "aUser.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_User_Label_FirstName
            {
                get { return this.mFirstName; }
            }
            [SqlColumnName("aUser.aLastName", "aUser.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_User_Label_LastName
            {
                get { return this.mLastName; }
            }
            [SqlColumnName("aUser.aInitials", "aUser.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_User_Label_Initials
            {
                get { return this.mInitials; }
            }
            [SqlColumnName("aUser.aEmployeeNumber", "aUser.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_User_Label_EmployeeNumber
            {
                get { return this.mEmployeeNumber; }
            }
            [Display(DisplayType.ListUserTypes, ShowInLite = false)]
            public UserTypes LT_User_Label_UserType
            {
                get { return this.mUserType; }
            }
            /// <summary>
            /// For related objects the text comes from the joined table's aName and the ID from the
            /// user's foreign key column; these columns are set not to show in Lite.
            /// </summary>
            [SqlColumnName("aDispatchZone.aName", "aUser.aDispatchZoneID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone, ShowInLite = false)]
            public GridNameValueCellItem LT_O_DispatchZone
            {
                get { return this.mDispatchZoneID; }
            }
            [SqlColumnName("aVendor.aName", "aUser.aVendorID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Vendor
            {
                get { return this.mVendorID; }
            }
            [SqlColumnName("aRegion.aName", "aUser.aRegionID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return this.mRegionID; }
            }
            [SqlColumnName("aSecurityGroup.aName", "aUser.aMemberOfGroup")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.SecurityGroup, ShowInLite = false)]
            public GridNameValueCellItem LT_User_Label_MemberOfGroup
            {
                get { return this.mMemberOfGroup; }
            }
            /// <summary>
            /// The plain string columns have no SqlColumnName and are shown as their raw text.
            /// </summary>
            [Display(DisplayType.URL_Email)]
            public string LT_User_Label_EmailAddress
            {
                get { return this.mEmailAddress; }
            }
            [Display(DisplayType.Text)]
            public string LT_User_Label_Phone1
            {
                get { return this.mPhone1; }
            }
            [Display(DisplayType.Text)]
            public string LT_User_Label_Phone2
            {
                get { return this.mPhone2; }
            }
            [Display(DisplayType.Text)]
            public string LT_User_Label_PageAddress
            {
                get { return this.mPageAddress; }
            }
            [SqlColumnName("aClient.aName", "aUser.aClientID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client, ShowInLite = false)]
            public GridNameValueCellItem LT_O_Client
            {
                get { return this.mClientID; }
            }

            /// <summary>
            /// Only the initials cell's value is compared, and the fetch sets that to the user's
            /// aID, so two entries for the same user are equal even if their other fields differ.
            /// </summary>
            public bool Equals(UserListInfo obj)
            {
                return this.mInitials.Value.Equals(obj.mInitials.Value);
            }
        }

        //Data criteria
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// A non-null list switches DataPortal_Fetch to the ID-list query, which ignores
            /// MaxRecords and the XML filter but still uses the XML sort order.
            /// </summary>
            public List<Guid> IDList;
            /// <summary>
            /// Read by the AyaBizUtils helpers for the WHERE columns and the sort order.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// A value above zero becomes "TOP n". Zero or a negative value, as GetList passes with
            /// -1, returns every matching row.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
            }
        }


        /// <summary>
        /// Instances come only from the static factories, which either fetch through the DataPortal
        /// or return this empty list.
        /// </summary>
        protected UserList()
        {
            //prevent direct creation
        }

        public UserList.UserListInfo this[int Item]
        {
            // The stored item is boxed, so the cast returns a copy of the struct, and an index out
            // of range throws from the underlying list.
            get { return (UserListInfo)List[Item]; }
        }

        /// <summary>
        /// Lookup the object by ID in the collection and return reference to it
        /// </summary>
        /// <param name="ID">The ID</param>
        public string this[System.Guid ItemID]
        {
            get
            {
                // A linear search for the user whose initials cell holds ItemID. It returns that
                // cell's display text, the initials, and never throws. An unknown ID gives
                // "Missing: " followed by the Guid text.
                foreach (UserListInfo TestInfo in this.List)
                {
                    if (TestInfo.mInitials.Value == ItemID)
                    {
                        return TestInfo.mInitials.Display;
                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }


        /// <summary>
        /// Check if an object is in the collection
        /// </summary>
        /// <param name="obj">StoreList object</param>
        /// <example>
        /// if object is in collection
        ///     mystorelist.contains(obj);
        /// </example>
        public bool Contains(UserListInfo obj)
        {
            // Uses UserListInfo.Equals, so a match means the same user ID and nothing else is
            // compared.
            foreach (UserListInfo TestInfo in this.List)
            {
                if (TestInfo.Equals(obj))
                    return true;
            }
            return false;
        }


        public static string ReportKey
        {
            get
            {
                // The key under which this list is reported.
                return "UserList";
            }
        }
        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }


        /// <summary>
        /// These static members are used by the dynamic list interface
        /// DO NOT MODIFY THEM
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get
            {
                //BaseObjectType MUST be static and on the ROOT object!!!!!!!
                return RootObjectTypes.User;
            }
        }
        public string LocaleKey
        {
            get { return "User.Label.List"; }
        }
        public static Type ListRecordType
        {
            get { return typeof(UserListInfo); }
        }
        public static string IDField
        {
            get
            {
                // The initials property is the ID column because its cell value is the user's aID,
                // so rows can be identified through it.
                return "LT_User_Label_Initials";
            }
        }
        public static string IDFieldDetailed
        {
            get
            {
                // The detailed view identifies rows by the same column.
                return UserList.IDField;
            }
        }

        /// <summary>
        /// Get a list of objects
        /// </summary>
        /// <param name="Filter">Where string</param>
        /// <param name="MaxRecords">the maximum number of records to return</param>
        internal static UserList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            //this must be internal!! So the user MUST use the UserListGet command to query!!
            return (UserList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        //called case-by-case by foreign objects to fetch names for the object list display
        public static UserList GetList(string xmlCriteria)
        {
            // No ID list and a cap of -1, so the XML decides the filter and sort, and no TOP is
            // applied.
            return (UserList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        public static UserList GetListForSingleItem(Guid UserID)
        {
            // A one-item ID list, so the result holds that user or is empty if the user is missing
            // or is a utility user.
            return GetListFromIDList(new List<Guid> { UserID });
        }

        public static UserList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns at once without a query, so the ID path never builds an empty
            // IN clause.
            if (IDList.Count == 0)
                return new UserList();
            // Empty criteria XML, so only the ID list and any sort order taken from that empty XML
            // shape the query.
            return (UserList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static UserList GetEmptyList()
        {
            return new UserList();
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // ~MAXRECS~ sits right after SELECT, and both branches below replace it before the
                // SQL runs. The LEFT OUTER JOINs keep users that have no region, vendor, zone,
                // group or client.
                string SQL = "SELECT ~MAXRECS~ aUser.aID, aUser.aDispatchZoneID AS aZONEID, aDispatchZone.aName AS aZONENAME, aUser.aVendorID AS aVENDORID, aVendor.aName AS aVENDORNAME, aUser.aRegionID AS aREGIONID, aRegion.aName AS aREGIONNAME,  AUSER.ACLIENTID AS AUSERCLIENTID, ACLIENT.ANAME AS ACLIENTNAME, aUser.aMemberOfGroup AS aSECURITYGROUPID, aSecurityGroup.aName AS aSECURITYGROUPNAME, aUser.aFirstName, aUser.aLastName, aUser.aInitials, aUser.aEmployeeNumber, aUser.aUserType, aUser.aEmailAddress, aUser.aPhone1, aUser.aPhone2, aUser.aPageAddress, aUser.aSubContractor, aUser.AACTIVE FROM aUser LEFT OUTER JOIN aRegion ON aUser.aRegionID = aRegion.aID LEFT OUTER JOIN aVendor ON aUser.aVendorID = aVendor.aID LEFT OUTER JOIN aDispatchZone ON aUser.aDispatchZoneID = aDispatchZone.aID LEFT OUTER JOIN aSecurityGroup ON aUser.aMemberOfGroup = aSecurityGroup.aID LEFT OUTER JOIN ACLIENT ON AUSER.ACLIENTID = ACLIENT.AID ";
                // ID-list path: WHERE aUser.aID IN (...) followed by the sort order taken from the
                // XML.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();
                    sb.Append(" WHERE (aUser.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        // Each ID is written as a quoted, braced, upper-case Guid followed by a
                        // comma, for example '{...}', for each entry.
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(g.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Drops the last comma, so two IDs give " WHERE (aUser.aID in
                    // ('{...}','{...}')) ".
                    sb.Length = sb.Length - 1;
                    sb.Append(")) ");
                    //add any bizgrid sortOrder from criteria
                    sb.Append(AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                    //NOTE: no paging because it's an IDList
                    SQL = SQL.Replace("~MAXRECS~", "") + sb.ToString();
                }
                else
                {
                    // Filter path: the WHERE columns from the criteria XML, then the sort order.
                    // With MaxRecords 50 the query begins "SELECT TOP 50 aUser.aID, ...", and with
                    // -1 the placeholder is simply removed.
                    SQL = SQL + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    if (crit.MaxRecords > 0)
                        SQL = SQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        SQL = SQL.Replace("~MAXRECS~", "");
                }//
                // The finally block closes this reader even if reading or building a row throws.
                dr = DBUtil.GetReaderFromSQLString(SQL);
                while (dr.Read())
                {
                    if (dr.GetInt16("aUserType") != (Int16)UserTypes.Utility)//we dont' include GarroNexWeb users in this view, there are other ways to get to this info (via email pipe setup, business logic etc)
                    {
                        UserListInfo newUserListInfo = new UserListInfo();
                        //support for recordActiveMarker column
                        newUserListInfo.mActive = dr.GetBoolean("AACTIVE");
                        // The user's own ID is read once and shared by its four own cells.
                        Guid gID = dr.GetGuid("aID");
                        //set the items of the struct
                        newUserListInfo.mFirstName = new GridNameValueCellItem(gID, dr.GetString("aFirstName"), RootObjectTypes.User);
                        newUserListInfo.mLastName = new GridNameValueCellItem(gID, dr.GetString("aLastName"), RootObjectTypes.User);
                        newUserListInfo.mInitials = new GridNameValueCellItem(gID, dr.GetString("aInitials"), RootObjectTypes.User);
                        newUserListInfo.mEmployeeNumber = new GridNameValueCellItem(gID, dr.GetString("aEmployeeNumber"), RootObjectTypes.User);
                        // The related cells read the aliased join columns (aVENDORID/aVENDORNAME
                        // and so on) given in the SELECT, so any rename there must be matched
                        // here.
                        newUserListInfo.mVendorID = new GridNameValueCellItem(dr.GetGuid("aVENDORID"), dr.GetString("aVENDORNAME"), RootObjectTypes.Vendor);
                        newUserListInfo.mMemberOfGroup = new GridNameValueCellItem(dr.GetGuid("aSECURITYGROUPID"), dr.GetString("aSECURITYGROUPNAME"), RootObjectTypes.SecurityGroup);
                        newUserListInfo.mDispatchZoneID = new GridNameValueCellItem(dr.GetGuid("aZONEID"), dr.GetString("aZONENAME"), RootObjectTypes.DispatchZone);
                        newUserListInfo.mRegionID = new GridNameValueCellItem(dr.GetGuid("aREGIONID"), dr.GetString("aREGIONNAME"), RootObjectTypes.Region);
                        // The type was already read for the filter above and is stored through the
                        // UserTypes cast.
                        newUserListInfo.mUserType = (UserTypes)dr.GetInt16("aUserType");
                        newUserListInfo.mEmailAddress = dr.GetString("aEmailAddress");
                        newUserListInfo.mPhone1 = dr.GetString("aPhone1");
                        newUserListInfo.mPhone2 = dr.GetString("aPhone2");
                        newUserListInfo.mPageAddress = dr.GetString("aPageAddress");
                        newUserListInfo.mSubContractor = dr.GetBoolean("aSubContractor");
                        // The client cell uses the upper-case aliases AUSERCLIENTID and
                        // ACLIENTNAME from the SELECT.
                        newUserListInfo.mClientID = new GridNameValueCellItem(dr.GetGuid("AUSERCLIENTID"), dr.GetString("ACLIENTNAME"), RootObjectTypes.Client);
                        //////////////////////
                        //add, next
                        this.InnerList.Add(newUserListInfo);
                    }
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
