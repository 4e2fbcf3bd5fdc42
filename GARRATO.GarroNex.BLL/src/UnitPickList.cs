/*
 * Builds read-only lists of unit summaries for pickers, each entry holding a unit's serial, model,
 * vendor, flags and client ID. Each public factory fills a Criteria and calls DataPortal.Fetch,
 * and DataPortal_Fetch picks one of several SQL queries based on which Criteria fields are set.
 * The priority is all units first, then a single unit, then a work order, and finally a client,
 * with an optional search term for the all-units and client cases. Lookup helpers work on the
 * loaded entries, finding them by ID or reporting serials that occur more than once.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Readonly list of UnitPickListinfo objects
    /// </summary>
    [Serializable()]
    public class UnitPickList : CSLA.ReadOnlyCollectionBase
    {
        /// <summary>
        /// Entries are structs, so both indexers return copies. The internal fields are written
        /// only while DataPortal_Fetch builds the list.
        /// </summary>
        [Serializable()]
        public struct UnitPickListInfo
        {

            internal Guid mID;
            internal string mSerial;
            internal string mVendorName;
            internal string mModelName;
            internal string mModelNumber;
            internal bool mActive;
            internal bool mUsesBanking;
            internal bool mMetered;
            internal Guid mClientID;
            internal string mDescription;

            public Guid ID { get { return mID; } }
            public string Serial { get { return mSerial; } }
            public string VendorName { get { return mVendorName; } }
            public string ModelName { get { return mModelName; } }
            public string ModelNumber { get { return mModelNumber; } }
            public bool Active { get { return mActive; } }
            public bool UsesBanking { get { return mUsesBanking; } }
            public bool Metered { get { return mMetered; } }
            public string Description { get { return mDescription; } }
            public Guid ClientID { get { return mClientID; } }

            /// <summary>
            /// Both overloads hand the stored model, vendor, serial and description to
            /// Unit.UnitNameFormatter. One passes an explicit format and the other lets the
            /// formatter use its own default.
            /// </summary>
            public string UnitName(UnitNameDisplayFormats Format)
            {
                return Unit.UnitNameFormatter(mModelNumber, mModelName, mVendorName, mSerial, mDescription, Format);
            }
            public string UnitName()
            {
                return Unit.UnitNameFormatter(mModelNumber, mModelName, mVendorName, mSerial, mDescription);
            }
            /// <summary>
            /// Two entries are equal when their unit IDs match, whatever their other fields hold.
            /// </summary>
            public bool Equals(UnitPickListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }

        }

        public UnitPickListInfo this[int Item]
        {
            get
            {
                return (UnitPickListInfo)List[Item];
            }
        }

        /// <summary>
        /// Linear search by unit ID. Unlike Contains(Guid), a missing ID throws instead of
        /// returning false.
        /// </summary>
        public UnitPickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (UnitPickListInfo itm in List)
                {
                    if (itm.mID == ItemID)
                        return itm;

                }
                throw new ArgumentException("UnitPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// Protected so that lists are built only through the static factories and DataPortal.
        /// </summary>
        protected UnitPickList()
        { /* require use of factory methods */ }


        /// <summary>
        /// Return a generic list of any duplicate unit serials
        /// </summary>
        public List<string> DuplicateSerials
        {
            // Every occurrence after the first is added to the result. For serials A, B, A, A, the
            // list h ends as [A, B] and the result is [A, A]. Units whose serials are both empty
            // also count as duplicates of each other.
            get
            {
                List<string> g = new List<string>();
                List<string> h = new List<string>();
                foreach (UnitPickListInfo Unit in List)
                {
                    if (h.Contains(Unit.Serial))
                        g.Add(Unit.Serial);
                    else
                        h.Add(Unit.Serial);
                }
                return g;
            }
        }

        /// <summary>
        /// Both overloads compare by unit ID, one through the struct's Equals and one directly.
        /// </summary>
        public bool Contains(UnitPickListInfo obj)
        {
            foreach (UnitPickListInfo tmp in List)
                if (tmp.Equals(obj))
                    return true;
            return false;
        }

        public bool Contains(Guid UnitID)
        {
            foreach (UnitPickListInfo tmp in List)
                if (tmp.ID.Equals(UnitID))
                    return true;
            return false;
        }


        /// <summary>
        /// DataPortal_Fetch reads the fields in a fixed priority. AllUnits wins, then a non-empty
        /// UnitID, then a non-empty WorkorderID, and otherwise ClientID is used. With AllUnits set,
        /// UnitID names a unit to leave out rather than the one to load.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public string SearchTerm;
            public Guid ClientID;
            public bool AllUnits;
            public Guid UnitID;
            public Guid WorkorderID;


            public Criteria(string _searchTerm, Guid _ClientID, bool _AllUnits, Guid _UnitID, Guid _WorkorderID)
            { SearchTerm = _searchTerm; ClientID = _ClientID; AllUnits = _AllUnits; UnitID = _UnitID; WorkorderID = _WorkorderID; }

        }


        //*********************************************************************
        //
        /// <summary>
        /// Return all the Units a client has
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns>UnitPickList</returns>
        //
        //*********************************************************************
        public static UnitPickList GetListByClient(Guid ClientID)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(string.Empty, ClientID, false, Guid.Empty, Guid.Empty));
        }

        //*********************************************************************
        //
        /// <summary>
        /// Return all the Units in the database
        /// </summary>
        /// <returns>UnitPickList</returns>
        //
        //*********************************************************************
        public static UnitPickList GetListOfAll()
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, true, Guid.Empty, Guid.Empty));
        }

        /// <summary>
        /// AllUnits is true here, so the given ID is dropped from the full list instead of being
        /// selected.
        /// </summary>
        public static UnitPickList GetListOfAll(Guid exceptThisUnitId)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, true, exceptThisUnitId, Guid.Empty));
        }

        /// <summary>
        /// AllUnits is false and UnitID is set, so the single-unit query runs and returns at most
        /// one entry.
        /// </summary>
        public static UnitPickList GetListOfOneSpecificUnit(Guid UnitID)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, false, UnitID, Guid.Empty));
        }



        //*********************************************************************
        //
        /// <summary>
        /// Return all the Units that are used with the given workorder
        /// </summary>
        /// <param name="WorkorderID"></param>
        /// <returns>UnitPickList</returns>
        //
        //*********************************************************************
        public static UnitPickList GetListByWorkorder(Guid WorkorderID)
        {
            // Returns one row per work order item, so a unit used on several items of the same
            // work order appears more than once.
            return (UnitPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, false, Guid.Empty, WorkorderID));
        }

        //*********************************************************************
        //
        /// <summary>
        /// Return all the Units a client has using a search constraint
        /// </summary>
        /// <param name="searchTerm"></param>
        /// <param name="ClientID"></param>
        /// <returns>UnitPickList</returns>
        //
        //*********************************************************************
        public static UnitPickList GetListByClient(string searchTerm, Guid ClientID)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(searchTerm, ClientID, false, Guid.Empty, Guid.Empty));
        }
        public static UnitPickList GetListOfAll(string searchTerm)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(searchTerm, Guid.Empty, true, Guid.Empty, Guid.Empty));
        }

        public static UnitPickList GetListOfAll(string searchTerm, Guid exceptThisUnitId)
        {
            return (UnitPickList)DataPortal.Fetch(new Criteria(searchTerm, Guid.Empty, true, exceptThisUnitId, Guid.Empty));
        }

        /// <summary>
        /// Loads every unit to find repeats, so its cost grows with the whole unit table.
        /// </summary>
        public static List<string> DuplicateSerialCheck()
        {
            UnitPickList lst = GetListOfAll();
            return lst.DuplicateSerials;
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            CSLA.Data.SafeDataReader dr = null;
            try
            {
                string strFilter;

                if (crit.AllUnits)
                {
                    if (!string.IsNullOrEmpty(crit.SearchTerm))
                    {
                        // Quotes are doubled so the term stays inside the SQL literal, turning
                        // "O'Brien" into "o''brien". Both sides are lower-cased, which makes the
                        // match ignore case. In the all-units case the term is matched only
                        // against the serial.
                        string strSearch = crit.SearchTerm.Replace("'", "''").ToLowerInvariant();
                        strFilter = " WHERE (LOWER(aUnit.aSerial) LIKE '%" + strSearch + "%')";
                        dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName AS aModelName,aModelNumber, aVendor.aName AS aVendorName, aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION FROM  AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID) " + strFilter + "ORDER BY aUnit.aSerial");
                    }
                    else
                        dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName AS aModelName,aModelNumber, aVendor.aName AS aVendorName, aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION  FROM  AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID) ");
                }
                else
                    if (crit.UnitID != Guid.Empty)
                    {
                        // Filters by unit ID through the @ID parameter and has no ORDER BY.
                        dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName AS aModelName,aModelNumber, aVendor.aName AS aVendorName, aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION  FROM  AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID) WHERE (aUnit.aID = @ID)", crit.UnitID);
                    }
                    else
                        if (crit.WorkorderID != Guid.Empty)
                        {
                            // Starts from work order items and left-joins the unit, model and
                            // vendor, matching the work order through @ID.
                            dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName  AS aModelName, aModelNumber, aVendor.aName AS aVendorName,  aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION   FROM  AWORKORDERITEM  LEFT OUTER JOIN AUNIT ON (AWORKORDERITEM.AUNITID = AUNIT.AID)  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID)  WHERE (AWORKORDERITEM.AWORKORDERID = @ID)", crit.WorkorderID);
                        }
                        else
                        {
                            //Filter results
                            if (!string.IsNullOrEmpty(crit.SearchTerm))
                            {
                                string strSearch = crit.SearchTerm.Replace("'", "''").ToLowerInvariant();
                                // For a client's units, the term may match the serial, model name,
                                // model number or vendor name, and results are ordered by serial.
                                strFilter = " AND ((LOWER(aUnit.aSerial) LIKE '%" + strSearch + "%') OR (LOWER(aUnitModel.aName) LIKE '%" + strSearch + "%') OR (LOWER(aUnitModel.aModelNumber) LIKE '%" + strSearch + "%') OR (LOWER(aVendor.aName) LIKE '%" + strSearch + "%'))";
                                dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName AS aModelName,aModelNumber, aVendor.aName AS aVendorName, aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION  FROM  AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID) WHERE (aUnit.aClientID = @ID)" + strFilter + "ORDER BY aUnit.aSerial", crit.ClientID);
                            }
                            else
                                dr = DBUtil.GetReaderFromSQLString("SELECT aUnit.aSerial, aUnit.aClientID, aUnitModel.aName AS aModelName,aModelNumber, aVendor.aName AS aVendorName, aUnit.AACTIVE, aUnit.aUsesBanking, aUnit.aMetered, aUnit.aID, AUNIT.ADESCRIPTION  FROM  AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID) WHERE (aUnit.aClientID = @ID)", crit.ClientID);
                        }


                // Each branch above assigns dr, so the loop always has a reader. The finally block
                // closes it even if reading a row throws.
                while (dr.Read())
                {
                    UnitPickListInfo Item = new UnitPickListInfo();
                    Item.mID = dr.GetGuid("aID");

                    //skip the excluded unit when listing all units
                    if (!(crit.AllUnits && crit.UnitID == Item.mID))
                    {
                        // The remaining columns are read only for rows that are kept. Model and
                        // vendor names come from left joins, so a unit with no model or vendor
                        // still produces an entry.
                        Item.mActive = dr.GetBoolean("AACTIVE");
                        Item.mUsesBanking = dr.GetBoolean("aUsesBanking");
                        Item.mMetered = dr.GetBoolean("aMetered");
                        Item.mSerial = dr.GetString("aSerial");
                        Item.mDescription = dr.GetString("ADESCRIPTION");
                        Item.mVendorName = dr.GetString("aVendorName");
                        Item.mModelName = dr.GetString("aModelName");
                        Item.mModelNumber = dr.GetString("aModelNumber");
                        Item.mClientID = dr.GetGuid("aClientID");
                        // Added through InnerList, which a read-only collection allows only from
                        // inside the class.
                        InnerList.Add(Item);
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
