/*
 * Runs a word search over the search dictionary and either returns ranked, read-only result rows
 * for display or, in pick-list mode, collects related object IDs. The static factories strip
 * double quotes and return an empty list for null or empty input; otherwise they send a Criteria
 * object through DataPortal.Fetch, which lands in DataPortal_Fetch. That method builds one SQL
 * statement joining aSearchDictionary to aSearchKey. For each matching source object it either
 * asks AyaBizUtils.GetSearchResultFor for rank and text and stores a SearchResultListInfo, or asks
 * RelatedObjectIDFetcher for related IDs and stores them in ListPickListID. Static properties
 * describe the list to grid and report code.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using GARRATO.Profile;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// SearchResultList
    /// </summary>
    [Serializable()]
    public class SearchResultList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// One read-only result row. The fields are internal, so code in this assembly such as
        /// DataPortal_Fetch fills them directly while outside callers only see the getters, whose
        /// Display attributes choose how each column is rendered.
        /// </summary>
        [Serializable]
        public struct SearchResultListInfo
        {
            internal Guid mRootObjectID;
            internal RootObjectTypes mRootObjectType;
            internal Guid mAncestorRootObjectID;
            internal RootObjectTypes mAncestorRootObjectType;
            internal String mExtract;
            internal String mDescription;
            internal float mRank;
            internal GridNameValueCellItem mSource;
            internal SmartDate mCreated;
            internal SmartDate mModified;
            internal String mCreator;
            internal String mModifier;



            /// <summary>
            /// The ID and type properties carry DisplayType.Hidden, unlike the text, number and
            /// date columns below; IDField names RootObjectID as the key of each row.
            /// </summary>
            [Display(DisplayType.Hidden)]
                    public Guid RootObjectID
            {
                get { return mRootObjectID; }
            }
            [Display(DisplayType.Hidden)]
            public RootObjectTypes RootObjectType
            {
                get { return mRootObjectType; }
            }
            [Display(DisplayType.Hidden)]
            public Guid AncestorRootObjectID
            {
                get { return mAncestorRootObjectID; }
            }
            [Display(DisplayType.Hidden)]
            public RootObjectTypes AncestorRootObjectType
            {
                get { return mAncestorRootObjectType; }
            }
            [Display(DisplayType.Text)]
            public String LT_SearchResult_Label_Extract
            {
                get { return mExtract; }
            }
            [Display(DisplayType.Text)]
            public String LT_SearchResult_Label_Description
            {
                get { return mDescription; }
            }
            [Display(DisplayType.DecimalNumber)]
            public float LT_SearchResult_Label_Rank
            {
                get { return mRank; }
            }
            /// <summary>
            /// Returns SmartDate.DBValue rather than the date, which is why the type is Object: an
            /// empty SmartDate can then come back as a database null instead of a date value.
            /// </summary>
            [Display(DisplayType.DateTime)]
            public Object LT_Common_Label_Created
            {
                get { return this.mCreated.DBValue; }
            }
            [Display(DisplayType.DateTime)]
            public Object LT_Common_Label_Modified
            {
                get { return this.mModified.DBValue; }
            }
            [Display(DisplayType.Text)]
            public String LT_Common_Label_Creator
            {
                get { return mCreator; }
            }
            [Display(DisplayType.Text)]
            public String LT_Common_Label_Modifier
            {
                get { return mModifier; }
            }
            /// <summary>
            /// mSource pairs the ancestor object's ID and type with the description of the result's
            /// own type, and is rendered with DisplayType.Button.
            /// </summary>
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.SearchResult)]
            public GridNameValueCellItem LT_SearchResult_Label_Source
            {
                get { return this.mSource; }
            }
            /// <summary>
            /// Equality uses RootObjectID alone, so two rows for the same object with a different
            /// rank or text count as equal; Contains relies on this.
            /// </summary>
            public Boolean Equals(SearchResultListInfo obj)
            {
                if (mRootObjectID.Equals(obj.mRootObjectID))
                    return true;
                else
                    return false;
            }
        }


        /// <summary>
        /// Filled only in pick-list mode. DataPortal_Fetch clears it and adds each distinct,
        /// non-empty related ID, and in that mode the row collection stays empty.
        /// </summary>
        public List<Guid> ListPickListID = new List<Guid>();

        public SearchResultListInfo this[int Item]
        {
            get { return (SearchResultListInfo)(List[Item]); }
        }
        /// <summary>
        /// Linear scan by RootObjectID. Unlike the integer indexer it throws ArgumentException,
        /// with the ID in the message, when no row matches.
        /// </summary>
        public SearchResultListInfo this[Guid ItemID]
        {
            get
            {
                foreach (SearchResultListInfo wo in List)
                {
                    if (wo.mRootObjectID == ItemID)
                        return wo;
                }
                throw new ArgumentException("SearchResultList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// Protected so callers go through the static factories, which return a bare instance for
        /// empty searches without touching the database.
        /// </summary>
        protected SearchResultList()
        { }

        public Boolean Contains(SearchResultListInfo obj)
        {
            foreach (SearchResultListInfo child in List)
            {
                if (child.Equals(obj)) return true;
            }
            return false;
        }


        #region Data Access


        /// <summary>
        /// Report keys for .rep file naming
        /// </summary>
        public static String ReportKey { get { return "SearchResultList"; } }
        public static String DetailedReportKey { get { return ""; } }

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.SearchResult; } }
        public String LocaleKey { get { return "";} }


        /// <summary>
        /// ListRecordType and IDField let grid code find the row type and the property,
        /// RootObjectID, that identifies each row.
        /// </summary>
        public static Type ListRecordType { get { return typeof(SearchResultListInfo); } }

        /// <summary>
        /// This is the DB column used for mapping / locating the ID field, necessary for calling to grid interface
        /// </summary>
        public static String IDField
        {
            get { return "RootObjectID"; }
        }
        public static String IDFieldDetailed
        {
            get { return IDField; }
        }
        #endregion

        #region Factory Methods
        /// <summary>
        /// Returns a empty object if not found
        /// </summary>
        static internal SearchResultList Get(String Filter, int MaxRecords, List<Guid> IDList)
        {
            // A null or empty filter gives an empty list with no database call. Otherwise double
            // quotes are removed and IDList and MaxRecords are passed on, so callers can cap the
            // row count and restrict results to given object IDs.
            if (Filter == null)
                return new SearchResultList();
            if (Filter == "")
                return new SearchResultList();
            return (SearchResultList)DataPortal.Fetch(new Criteria(Filter.Replace("\"", ""), IDList, MaxRecords, RootObjectTypes.Nothing));
        }

        /// <summary>
        /// Returns search results list
        /// </summary>
        /// <param name="Search"></param>
        /// <returns></returns>
        public static SearchResultList GetList(String Search)
        {
            if (Search == null)
                return new SearchResultList();
            if (Search == "")
                return new SearchResultList();
            // MaxRecords of -1 means no TOP clause and a null IDList means no ID restriction, so
            // the search covers every indexed object.
            return (SearchResultList)DataPortal.Fetch(new Criteria(Search.Replace("\"", ""), null, -1, RootObjectTypes.Nothing));
        }

        public static SearchResultList GetEmptyList()
        {
            return new SearchResultList();
        }


        public static SearchResultList GetPickListForObjectType(String Search, RootObjectTypes objectType)
        {
            // The type check runs before the search text is looked at, so any type other than
            // Client throws NotSupportedException even for an empty search. A type other than
            // Nothing switches DataPortal_Fetch into pick-list mode.
            if (objectType != RootObjectTypes.Client)
                throw new NotSupportedException(objectType.ToString() + " is not currently supported. Object types supported are: " + RootObjectTypes.Client.ToString());

            if (Search == null)
                return new SearchResultList();
            if (Search == "")
                return new SearchResultList();
            if (objectType == RootObjectTypes.Nothing)
                return new SearchResultList();

            return (SearchResultList)DataPortal.Fetch(new Criteria(Search.Replace("\"", ""), null, -1, objectType));
        }


        #endregion

        #region Data Access - Fetch

        /// <summary>
        /// Carries the search arguments through DataPortal.Fetch; Search arrives already free of
        /// double quotes.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public String Search;
            public int MaxRecords;
            public RootObjectTypes objectType;
            public Criteria(String _Search, List<Guid> _IDList, int _MaxRecords, RootObjectTypes _objectType)
            {
                Search = _Search;
                MaxRecords = _MaxRecords;
                IDList = _IDList;
                objectType = _objectType;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            // An empty search returns at once and leaves the list empty.
            if (crit.Search == "")
                return;
            //replace * with % although using * is my prefrence for wild card the DB wants %
            crit.Search = crit.Search.Replace("*", "%");


            StringBuilder sql = new StringBuilder();

            //Filter into single items
            String[] pieces = AyaBizUtils.BreakSearchPhrase(crit.Search).Split(',');

            if (pieces == null || pieces.GetLength(0) == 0)
                return;

            //Build query
            String sqlCommand = @"SELECT ~MAXRECS~ aSearchKey.aSourceObjectID, aSearchKey.aSourceObjectType FROM aSearchDictionary INNER JOIN aSearchKey ON aSearchDictionary.aID = aSearchKey.aWordID WHERE ";
            //set or remove max records
            if (crit.MaxRecords > 0)
                sqlCommand = sqlCommand.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                sqlCommand = sqlCommand.Replace("~MAXRECS~", "");
            //add command
            sql.Append(sqlCommand);
            
            // On MS SQL each literal gets an N prefix so it is sent as a Unicode string, e.g.
            // N'pump'; other database types get no prefix.
            String langN = String.Empty;
            //N unicode designator for MS SQL
            if (DBUtil.DB.DBType == GARRATO.Data.DataBaseType.MSSQL)
                langN = "N";

            // Each piece yields one condition. Single quotes are doubled so they stay inside the
            // literal, and a piece containing % uses LIKE while the others use equality. For the
            // pieces pump% and red the text becomes (aWord Like N'pump%') OR (aWord = N'red') OR,
            // and cutting the last two characters drops the final OR.
            foreach (string s in pieces)
            {
                String word = s.Replace("'", "''");
                //Does the string contain a wild card?
                if (word.IndexOf("%") != -1)
                    sql.Append(" (aSearchDictionary.aWord Like " + langN + "'" + word + "') OR");
                else
                    sql.Append(" (aSearchDictionary.aWord = " + langN + "'" + word + "') OR");
            }
            //remove trailing OR
            sql.Length = sql.Length - 2;
            //Restrict by object?
            if (crit.IDList != null)
            {
                // A non-null but empty ID list means nothing can match, so the fetch returns an
                // empty list without querying.
                if (crit.IDList.Count == 0)
                    return;
                // Builds an IN list of quoted, braced, upper-case GUID strings, e.g. two IDs give
                // ('{X}','{Y}') with X and Y as upper-case GUID text; the trailing comma is
                // removed before both parentheses are closed.
                StringBuilder idsb = new StringBuilder();
                idsb.Append(" AND (aSearchKey.aSourceObjectID in (");
                foreach (Guid g in crit.IDList)
                {
                    idsb.Append("'");
                    idsb.Append("{");
                    idsb.Append(g.ToString().ToUpperInvariant());
                    idsb.Append("}");
                    idsb.Append("',");
                }
                idsb.Length = idsb.Length - 1;
                idsb.Append(")) ");
                sql.Append(idsb.ToString());
            }
            //clean
            String charRemove = " GROUP BY aSearchKey.aSourceObjectID, aSearchKey.aSourceObjectType HAVING (COUNT(*) = ";


            // Grouping by source object and requiring COUNT(*) to equal the number of pieces keeps
            // only objects with exactly that many matching key rows. With three words, an object
            // matching just two of them is dropped.
            int stringArrayGetLength = pieces.GetLength(0);
            sql.Append(charRemove + stringArrayGetLength.ToString() + ")");
            //Get list of pick list options if search results are for pick list
            UserPickList upl = null;
            // The user pick list is loaded only for normal results, where it turns creator and
            // modifier IDs into names; pick-list mode never reads it.
            if (crit.objectType == RootObjectTypes.Nothing)
                upl = UserPickList.GetList(false);

            SafeDataReader reader = null;
            // Cleared on each fetch so IDs from an earlier search on this object do not carry
            // over.
            ListPickListID.Clear();
            try
            {
                reader = DBUtil.GetReaderFromSQLString(sql.ToString());
                while (reader.Read())
                {
                    // Normal mode: AyaBizUtils.GetSearchResultFor scores the source object against
                    // the pieces, and rows with rank 0 are skipped, so an object the SQL matched
                    // can still be left out.
                    if (crit.objectType == RootObjectTypes.Nothing)
                    {
                        //Return normal search results based on the actual source of the search result (a client, a unit, etc)
                        SearchResult sr = AyaBizUtils.GetSearchResultFor((RootObjectTypes)reader.GetInt16("aSourceObjectType"), reader.GetGuid("aSourceObjectID"), pieces);
                        //do not return search results where rank is 0
                        if (sr.Rank > 0)
                        {
                            //Fill Data
                            //-----------------------------

                            SearchResultListInfo displayItem = new SearchResultListInfo();

                            displayItem.mRootObjectID = reader.GetGuid("aSourceObjectID");
                            displayItem.mRootObjectType = (RootObjectTypes)reader.GetInt16("aSourceObjectType");
                            displayItem.mAncestorRootObjectID = sr.AncestorRootObjectID;
                            displayItem.mAncestorRootObjectType = sr.AncestorRootObjectType;
                            displayItem.mDescription = sr.Description;
                            displayItem.mExtract = sr.Extract;
                            displayItem.mRank = sr.Rank;
                            displayItem.mModified = sr.Modified;
                            // Creator and modifier are stored as names, looked up in the user pick
                            // list by the IDs the search result holds.
                            displayItem.mModifier = upl[sr.Modifier];
                            displayItem.mCreated = sr.Created;
                            displayItem.mCreator = upl[sr.Creator];
                            // The Source cell takes the ancestor's ID and type, but its display
                            // text is the description of the result's own type, so the cell names
                            // what was found while pointing at its ancestor.
                            displayItem.mSource = new GridNameValueCellItem(displayItem.mAncestorRootObjectID, EnumDescConverter.GetEnumDescription(displayItem.mRootObjectType), displayItem.mAncestorRootObjectType);
                            //Fill Data
                            //-----------------------------

                            InnerList.Add(displayItem);
                        }
                    }
                    else
                    {
                        //Returned search results are rendered as a picklist (currently supporting clients only)
                        List<Guid> IDList = RelatedObjectIDFetcher.GetRelatedObjectID(new TypeAndID((RootObjectTypes)reader.GetInt16("aSourceObjectType"), reader.GetGuid("aSourceObjectID")), crit.objectType);
                        // Pick-list mode: empty GUIDs are skipped and the Contains check keeps
                        // each related ID once, so two matching objects related to the same client
                        // add a single entry.
                        foreach (Guid g in IDList)
                        {
                            if ((g != Guid.Empty) && (!ListPickListID.Contains(g)))
                            {
                                ListPickListID.Add(g);
                            }
                        }

                    }
                }
            }
            finally
            {
                // The reader is closed even if the query or a result lookup throws.
                if (reader != null)
                    reader.Close();
            }
        }
        #endregion
    }
}
