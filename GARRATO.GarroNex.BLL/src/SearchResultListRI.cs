using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	///   SearchResultListRI
	/// </summary>
	[Serializable]
	public class SearchResultListRI : ReadOnlyCollectionBase
	{
		/// <summary>
		///   use the factory methods
		/// </summary>
		protected SearchResultListRI()
		{
		}

		#region Business Methods

		/// <summary>
		///   access to list by index
		/// </summary>

		public SearchResultListRIInfo this[int Item]
         {
             get
             {
                   return (SearchResultListRIInfo)List[Item];
             }
         }

        /// <summary>
        ///  access to SearchResultListRI indexed by ID, throws if not found
        /// </summary>
        public SearchResultListRIInfo this[Guid ItemID]
        {
            get
            {
                foreach (SearchResultListRIInfo ri in this.List)
                {
                    if (ri.mRootObjectID == ItemID)
                        return ri;
                }
                throw new ArgumentException("SearchResultListRI: ID not found:\r\n" + ItemID.ToString());
            }
        }

        	
		#endregion



		#region Methods

        /// <summary>
        /// Determine if this structure is part of the list, 
        /// returns true if IDequals
        /// </summary>
		public bool Contains(SearchResultListRIInfo obj)
		{
			foreach (SearchResultListRIInfo ri in this.List)
			{
				if (ri.Equals(obj))
					return true;
			}
			return false;
		}
		#endregion



		#region Factory Methods
        /// <summary>
        ///   criteria is a serch string not an XML string and should have dictionary lookup prepass completed
        /// </summary>
        public static SearchResultListRI GetList(string Search, int MaxRecords = -1)
		{

            if (Search == null)
                return new SearchResultListRI();

            if (Search == "")
                return new SearchResultListRI();

			return (SearchResultListRI)DataPortal.Fetch(new Criteria(Search.Replace("\"", ""), MaxRecords));
		}

        #endregion


        //custom filling
		/// <summary>
        ///   List object fetcher
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
        {
			Criteria crit = (Criteria)Criteria;
            if (crit.Search == "")
                return;
            //next replace the asterisks for percents
            crit.Search = crit.Search.Replace("*", "%");

            //Step 1: break out each 'word' in the search criteria A,B,C, etc.
            string[] words = AyaBizUtils.BreakSearchPhrase(new string[] { crit.Search }).Split(',');
            //if no words in list then no hits so just return the blank list
            if (words == null || words.GetLength(0) == 0)
            {
                return;
            }

            //cache - fetch lists from NameFetcher, first make list of users who are used in this
            //search result
            UserPickList upl = null;
            upl = UserPickList.GetList(false);


            //Here the strings that are numeric only are checked for workorder number
            //checks and the associated objects are added as hits
            if (AyaBizUtils.DigitsOnly(crit.Search))
            {
                //WO
                //Note: this used to have a search key but was removed as it doesn't help anything really
                //because we are not using it to find this hit, we are using it to start the parsing....
                Guid gId = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AWORKORDER.AID FROM AWORKORDER INNER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID) WHERE AWORKORDERSERVICE.ASERVICENUMBER = " + crit.Search + "AND AWORKORDER.AWORKORDERTYPE = 1 "));
                //Quote
                Guid gIdq = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AWORKORDERQUOTE.AID FROM AWORKORDER INNER JOIN AWORKORDERQUOTE ON (AWORKORDER.AID = AWORKORDERQUOTE.AWORKORDERID) WHERE AWORKORDERQUOTE.AQUOTENUMBER = " + crit.Search + "AND AWORKORDER.AWORKORDERTYPE = 3 "));

                //PM  note: this will never find a hit for a PM now since they are never saved to database
                //but will leave this in as it has no meaningful performance impact
                //Essentially searching for PM's will never hit with the new "PM's aren't really workorders" system but that's not how PM's really work
                //in the first place so it's moot, if someone tries to manually find a PM by PM number that will be rare enough that expecting
                //equivalent "note" text along with the PM word to find it is reasonable and requires very little sql impact. This is still here though
                //in case I want to re-purpose it. 
                Guid gIdpm = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AWORKORDERPREVENTIVEMAINTENANCE.AID FROM AWORKORDER INNER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AID = AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID) WHERE AWORKORDERPREVENTIVEMAINTENANCE.APREVENTIVEMAINTENANCENUMBER = " + crit.Search + "AND AWORKORDER.AWORKORDERTYPE = 2 "));
                
                //PO
                Guid gIdpo = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AID FROM APURCHASEORDER WHERE APONUMBER = " + crit.Search));

                //then add any that were found.
                AddNumericHit(RootObjectTypes.Workorder, gId, words, upl);
            AddNumericHit(RootObjectTypes.WorkorderQuote, gIdq, words, upl);
            AddNumericHit(RootObjectTypes.WorkorderPreventiveMaintenance, gIdpm, words, upl);
            AddNumericHit(RootObjectTypes.PurchaseOrder, gIdpo, words, upl);
            }

            //now do a search for words
            StringBuilder sqlString = new StringBuilder();
            string s = "SELECT ~MAXRECS~ aSearchKey.aSourceObjectID, aSearchKey.aSourceObjectType ";
            s = s + "FROM aSearchDictionary INNER JOIN aSearchKey ON ";
            s = s + "aSearchDictionary.aID = aSearchKey.aWordID WHERE ";

            if (crit.MaxRecords > 0)
                s = s.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                s = s.Replace("~MAXRECS~", "");



            sqlString.Append(s);



            //NOTE NVARCHAR FOR POSTGRESQL SEARCHING IS ***REALLY SLOW*** USING VARCHAR
            string nstring = String.Empty;
            if (DBUtil.DB.DBType == DataBaseType.MSSQL)
            {
                nstring = "N";
            }
            foreach (String word in words)
            {
                //replace astericks with percentages as a hack since the the array of strings above is searched before individual tokens are trimmed for punctuation
                //which means this hack will be combined with for example a comma coming after the asterick which must be allowed so a workaround is necessary...
                string safeWord = word.Replace("'", "''");

                //if it's a wild card search then do like instead of =
                if (word.IndexOf("%") != -1)
                {
                    sqlString.Append(" (aSearchDictionary.aWord Like " + nstring + "'" + safeWord + "') OR");
                }
                else
                {
                    sqlString.Append(" (aSearchDictionary.aWord = " + nstring + "'" + safeWord + "') OR");
                }
                
            }
            sqlString.Length = sqlString.Length - 2;
            sqlString.Append(" GROUP BY aSearchKey.aSourceObjectID, aSearchKey.aSourceObjectType HAVING (COUNT(*) = " + words.GetLength(0) + ")");
            CSLA.Data.SafeDataReader dr = null;
            try
            {

                dr = DBUtil.GetReaderFromSQLString(sqlString.ToString());
                
                while (dr.Read())
                {
                    SearchResult sr = AyaBizUtils.GetSearchResultFor((RootObjectTypes)dr.GetInt16("aSourceObjectType"), dr.GetGuid("aSourceObjectID"), words);
                    if (sr.Rank > 0)
                    {

                            sr = MarkTerms(sr, words);
                            SearchResultListRIInfo ri = new SearchResultListRIInfo();
                            ri.mRootObjectID = dr.GetGuid("aSourceObjectID");
                            ri.mRootObjectType = (RootObjectTypes)dr.GetInt16("aSourceObjectType");
                            ri.mAncestorRootObjectID = sr.AncestorRootObjectID;
                            ri.mAncestorRootObjectType = sr.AncestorRootObjectType;
                            ri.mDescription = sr.Description;
                            ri.mExtract = sr.Extract;
                            ri.mRank = sr.Rank;
                            ri.mModified = sr.Modified;
                            ri.mModifier = upl[sr.Modifier];
                            ri.mCreated = sr.Created;
                            ri.mCreator = upl[sr.Creator];
                        //source object type
                        //Extract
                        //Description
                        //type of object
                        //date
                        //modified by
                        ri.mSource = new GridNameValueCellItem(
                                ri.mAncestorRootObjectID,
                                EnumDescConverter.GetEnumDescription(ri.mRootObjectType), ri.mAncestorRootObjectType);
                           
                                                       

                            this.InnerList.Add(ri);
                    }
                }

            }
            finally
            {
                //make sure it's closed
                if (dr != null)
                    dr.Close();

            }
        

		}


        private SearchResult MarkTerms(SearchResult sr, string[] terms)
        {
            foreach (string s in terms)
            {
                sr.Extract = sr.Extract.Replace(s, "<mark>" + s + "</mark>");
            }
            return sr;
        }
        private void AddNumericHit(RootObjectTypes roType,Guid id, string[] term, UserPickList upl)
        {
            if (id == Guid.Empty)
                return;
            SearchResult sr = AyaBizUtils.GetSearchResultFor(roType, id, term);
            if (sr.Description == null)
                return;

            sr = MarkTerms(sr, term);
            SearchResultListRIInfo ri = new SearchResultListRIInfo();
            ri.mAncestorRootObjectID = ri.mRootObjectID = id;
            ri.mAncestorRootObjectType = ri.mRootObjectType = roType;
            ri.mDescription = sr.Description;
            ri.mExtract = sr.Extract;
            ri.mRank = 99;
            ri.mModified = sr.Modified;
            ri.mModifier = upl[sr.Modifier];
            ri.mCreated = sr.Created;
            ri.mCreator = upl[sr.Creator];

            ri.mSource = new GridNameValueCellItem(
                ri.mAncestorRootObjectID,
                EnumDescConverter.GetEnumDescription(ri.mRootObjectType) + " - " + term[0], ri.mAncestorRootObjectType);

            this.InnerList.Add(ri);
        }

        #region Structures

        

        //list item structure
        //NOTE: GridNameValueItems must be marked serializable 
        //They must also use these supporting attributes
        //They msut not include subtypes or complex types- flat only
        [Serializable()]
        public struct SearchResultListRIInfo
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
        
            //takes care of the hidden key required for filtering rest api returns
    		[Display(DisplayType.Hidden)]
            public Guid RootObjectID
            {
                get { return mRootObjectID; }
            }

            //takes care of the hidden key required for filtering rest api returns
            [Display(DisplayType.Hidden)]
            public RootObjectTypes RootObjectType
            {
                get{ return mRootObjectType; }
            }

            //takes care of the hidden key required for filtering rest api returns
            [Display(DisplayType.Hidden)]
            public Guid AncestorRootObjectID
            {
                get { return mAncestorRootObjectID; }
            }

            //takes care of the hidden key required for filtering rest api returns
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


            [Display(DisplayType.DateTime)]
			public object LT_Common_Label_Created
			{
				get { return mCreated.DBValue; }
			}

			[Display(DisplayType.DateTime)]
			public object LT_Common_Label_Modified
			{
				get { return mModified.DBValue; }
			}

			[Display(DisplayType.Text)]
			public String LT_Common_Label_Creator
			{
				get { return this.mCreator; }
			}
		        
			[Display(DisplayType.Text)]
			public String LT_Common_Label_Modifier
			{
				get { return this.mModifier; }
			}
		
			[Display(DisplayType.Button, RootObjectType = RootObjectTypes.SearchResult)]
			public GridNameValueCellItem LT_SearchResult_Label_Source //String of name of source object, then use source type used to instantiate the source object and get the hilight field from that object
			{
				get { return mSource; }
			}
			
            



			/// <summary>
			/// Returns true if ID is equal to ID field
			/// </summary>
			public Boolean Equals(SearchResultListRIInfo obj)
			{
				return this.mRootObjectID.Equals(obj.mRootObjectID);
			}
		}

        //criteria object for stored procedures, some properties may not apply to all lists in which case they are ignored
        [Serializable()]
        private class Criteria
        {
            public string Search;
            public Int32 MaxRecords;

            public Criteria(string _Search, Int32 _MaxRecords)
            {
                Search = _Search;
                MaxRecords = _MaxRecords;
            }
        }
		#endregion
	}

}
