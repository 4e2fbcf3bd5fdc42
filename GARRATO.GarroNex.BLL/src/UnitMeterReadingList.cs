/*
 * Builds a read-only list of one unit's meter readings, optionally filtered and sorted by grid
 * criteria XML. GetList sends the unit ID and the XML through DataPortal to DataPortal_Fetch. With
 * no XML, the fetch runs a fixed query ordered newest meter date first; with XML, it appends
 * column criteria and sort order taken from that XML. Each row becomes a UnitMeterReadingListInfo
 * holding a workorder link cell, local-time dates and the creator's initials. The lookups scan the
 * list linearly by ID, and the static members describe the list to reporting and grid code.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// UnitMeterReadingList (read only list).
    /// </summary>
    [Serializable()]
    public class UnitMeterReadingList : ReadOnlyCollectionBase
    {

        //------------------------------------------------------------
        #region ListInfo
        [Serializable()]
        public struct UnitMeterReadingListInfo
        {
            /// <summary>
            /// Identifies the row. Equals, Contains and the Guid indexer all compare only this
            /// field.
            /// </summary>
            internal System.Guid mID;

            /// <summary>
            /// Either a link to the workorder item labelled with its service number, or an empty
            /// cell when the reading has no workorder item.
            /// </summary>
            internal GridNameValueCellItem mWorkorderItem;

            internal string mDescription;
            /// <summary>
            /// Held already converted to local time by the fetch.
            /// </summary>
            internal SmartDate mMeterDate;

            internal long mMeter;
            internal SmartDate mCreated;
            internal string mCreator;

            public System.Guid LT_UnitMeterReading_Label_ID
            {
                get
                {
                    return mID;
                }
            }
            /// <summary>
            /// Ties this column to the two SQL columns its cell is built from: the service number
            /// shown and the workorder item ID behind it.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aUnitMeterReading.aWorkorderItemID")]
            public GridNameValueCellItem LT_UnitMeterReading_Label_WorkorderItemID
            {
                get
                {
                    return mWorkorderItem;
                }
            }
            public object LT_UnitMeterReading_Label_MeterDate
            {
                get
                {
                    // Exposes DBValue rather than the SmartDate, so an empty date surfaces as
                    // DBNull instead of a date value.
                    return mMeterDate.DBValue;
                }
            }
            public long LT_UnitMeterReading_Label_Meter
            {
                get
                {
                    return mMeter;
                }
            }

            public string LT_UnitMeterReading_Label_Description
            {
                get
                {
                    return mDescription;
                }
            }


            [SqlColumnName("aUnitMeterReading.aCreated")]
            public object LT_Common_Label_Created
            {
                get
                {
                    return mCreated.DBValue;
                }
            }
            /// <summary>
            /// Creator initials come from a LEFT OUTER JOIN on aUser, so a reading whose creator
            /// has no matching user still appears.
            /// </summary>
            [SqlColumnName("aUser.aInitials")]
            public string LT_Common_Label_Creator
            {
                get
                {
                    return mCreator;
                }
            }



            /// <summary>
            /// Two entries with the same ID are equal even when their other fields differ.
            /// </summary>
            public bool Equals(UnitMeterReadingListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }//eoc
        #endregion UnitMeterReadingListInfo

        //------------------------------------------------------------
        protected UnitMeterReadingList()
        {
        }

        #region Factory
        //------------------------------------------------------------
        public static UnitMeterReadingList GetList(System.Guid UnitID, string xmlCriteria)
        {
            // The unit ID is bound to @ID, and the XML decides which query shape the fetch uses.
            return (UnitMeterReadingList)DataPortal.Fetch(new Criteria(UnitID, xmlCriteria));
        }

        //------------------------------------------------------------
        /// <summary>
        /// Creates an empty list of UnitMeterReadingList
        /// </summary>
        public static UnitMeterReadingList GetEmptyList()
        {
            // Returns a list without touching the database.
            return new UnitMeterReadingList();
        }

        //------------------------------------------------------------
        #endregion



        //define the structure to contain the records

        [Serializable()]
        private class Criteria
        {
            public System.Guid UnitID;
            public string CriteriaXML;
            public Criteria(System.Guid _UnitID, string _CriteriaXML)
            {
                UnitID = _UnitID;
                CriteriaXML = _CriteriaXML;
            }
        }




        //------------------------------------------------------------
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // The two query shapes share the same columns and joins. An empty XML gets a fixed
            // ORDER BY aMeterDate DESC; otherwise the criteria text goes right after the WHERE
            // clause and the sort order follows it.
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString(
                string.IsNullOrEmpty(crit.CriteriaXML) ?
                "SELECT" +
                " aUnitMeterReading.aDescription" +
                ", aUnitMeterReading.aID" +
                ", aUnitMeterReading.aMeter" +
                ", aUnitMeterReading.aMeterDate"+

                ", aUnitMeterReading.aUnitID"+
                ", aUnitMeterReading.aWorkorderItemID"+

                ", aUnitMeterReading.aCreated AS aCreatedDate" +

                ", aWorkorderService.aServiceNumber" +
                ", aUser.aInitials AS aCreatorInitials" +
                
                " FROM aUnitMeterReading" +
                " LEFT OUTER JOIN aUser ON aUnitMeterReading.aCreator = aUser.aID" +
                " LEFT OUTER JOIN aWorkorderItem ON aUnitMeterReading.aWorkorderItemID = aWorkorderItem.aID" +
                " FULL OUTER JOIN aWorkorderService ON aWorkorderItem.aWorkorderID = aWorkorderService.aWorkorderID" +
                " WHERE (aUnitMeterReading.aUnitID = @ID)" + 
                " ORDER BY aMeterDate DESC"
                :
                 "SELECT "+
                 "aUnitMeterReading.aDescription"+
                 ", aUnitMeterReading.aID"+
                 ", aUnitMeterReading.aMeter" +
                 ", aUnitMeterReading.aMeterDate"+
                 ", aUnitMeterReading.aUnitID"+
                 ", aUnitMeterReading.aWorkorderItemID"+

                 ", aUnitMeterReading.aCreated AS aCreatedDate"+

                 ", aWorkorderService.aServiceNumber"+
                 ", aUser.aInitials AS aCreatorInitials"+
                
                 " FROM aUnitMeterReading"+
                 " LEFT OUTER JOIN aUser ON aUnitMeterReading.aCreator = aUser.aID"+
                 " LEFT OUTER JOIN aWorkorderItem ON aUnitMeterReading.aWorkorderItemID = aWorkorderItem.aID"+
                 " FULL OUTER JOIN aWorkorderService ON aWorkorderItem.aWorkorderID = aWorkorderService.aWorkorderID"+
                 " WHERE (aUnitMeterReading.aUnitID = @ID) "+
                   AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false)+" "+
                   AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)
                ,crit.UnitID))
            
            {
                while (dr.Read())
                {

                    UnitMeterReadingListInfo n = new UnitMeterReadingListInfo();

                     // A reading with a workorder item links to that item and shows the localized
                     // O.Workorder text plus the service number, for example that text followed by
                     // " 12". Otherwise it gets an empty cell typed as UnitMeterReading.
                     if (dr.GetGuid("aWorkorderItemID") != Guid.Empty)
                         n.mWorkorderItem = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemID"), (LocalizedTextTable.GetLocalizedTextDirect("O.Workorder") +" "+dr.GetInt32("aServiceNumber")), RootObjectTypes.WorkorderItem);
                     else
                         n.mWorkorderItem = new GridNameValueCellItem(Guid.Empty, "", RootObjectTypes.UnitMeterReading);
                    
                     // Stored dates are converted to local time before they are kept.
                     n.mMeterDate = DBUtil.ToLocal(dr.GetSmartDate("aMeterDate"));
                     n.mMeter = dr.GetInt64("aMeter");
                     
                     n.mID = dr.GetGuid("aID");
                     n.mDescription = dr.GetString("aDescription");

                     // Reads the aCreatedDate alias that the SELECT gives to
                     // aUnitMeterReading.aCreated.
                     n.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreatedDate"));
                     n.mCreator = dr.GetString("aCreatorInitials");

                     InnerList.Add(n);
                    
                } //while
            } //using
        } //proc


        //INSTANCE properties
        //---------------------------------------------------------
        new public UnitMeterReadingListInfo this[int Item]
        {
            get
            {
                return (UnitMeterReadingListInfo)List[Item];
            }
        }

        //---------------------------------------------------------
        new public string this[System.Guid ItemID]
        {//NOTE: this method is fugly and slow
            get
            {
                // Linear scan in list order; the first matching ID wins.
                foreach (UnitMeterReadingListInfo n in List)
                {
                    if (n.mID == ItemID)
                        return n.mDescription;
                }
                // An unknown ID yields a "Missing: " text with the ID appended, rather than null
                // or an exception.
                return "Missing: " + ItemID.ToString();
            }
        }

        //---------------------------------------------------------
        //checks to see if already in list
        new public bool Contains(UnitMeterReadingListInfo obj)
        {
            // Uses the ID-only Equals overload, so any entry with the same ID counts as contained.
            foreach (UnitMeterReadingListInfo l in List)
            {
                if (l.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        //---------------------------------------------------------
        public static string ReportKey
        {
            get
            {
                return "UnitMeterReadingList";
            }
        }

        //---------------------------------------------------------
        public static string DetailedReportKey
        {
            // An empty key means this list has no detailed report.
            get { return ""; }
        }
        //---------------------------------------------------------
        new public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.UnitMeterReading;
            }
        }


        //---------------------------------------------------------
        public string LocaleKey
        {
            get { return "UnitMeterReading.Label.List"; }
        }

        //---------------------------------------------------------
        ///<summary>Used to expose the type for columns etc (not an instance)</summary>
        public static System.Type ListRecordType
        {
            get
            {
                // Returns the row type, not an instance, so columns can be built before any data
                // is fetched.
                return typeof(UnitMeterReadingListInfo);
            }
        }

        //---------------------------------------------------------

    }//eoc
}//eons
