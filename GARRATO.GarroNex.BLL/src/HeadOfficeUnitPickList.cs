/*
 * Lists every unit owned by a client of one head office, each as a read-only struct with serial,
 * model, vendor, flags and owning client. GetListByHeadOffice passes a Criteria to
 * DataPortal.Fetch. DataPortal_Fetch reads only the HeadOfficeID from that Criteria, joins units
 * to model, vendor, client and head office, and orders the results by serial. Lookups scan the
 * list by unit id. UnitName passes the stored parts to Unit.UnitNameFormatter so display
 * formatting stays in one place.
 */
using System;
using System.Collections;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Returns the Head Office's units and specific client units
    /// </summary>
    [Serializable()]
    public class HeadOfficeUnitPickList : CSLA.ReadOnlyCollectionBase
    {
        #region   Business Methods

        //passed in from factory methods


        public HeadOfficeUnitPickListInfo this[int Item]
        {
            get
            {
                // Positional access; an index outside the list throws from the underlying
                // collection.
                return (HeadOfficeUnitPickListInfo)this.List[Item];
            }
        }


        public HeadOfficeUnitPickListInfo this[Guid ItemID]
        {
            get
            {
                // A linear scan by unit id. An id that is not in the list throws ArgumentException
                // rather than returning a default struct.
                foreach (HeadOfficeUnitPickListInfo MyItem in this.List)
                {
                    if (MyItem.mID == ItemID)
                    {
                        return MyItem;
                    }
                }
                throw new ArgumentException("HeadOfficeUnitPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }



        #endregion

        #region     Business Methods

        /// <summary>
        /// Matches by unit id through the struct's Equals, not by comparing every field.
        /// </summary>
        public bool Contains(HeadOfficeUnitPickListInfo obj)
        {
            foreach (HeadOfficeUnitPickListInfo MyItem in this.List)
            {
                if (MyItem.Equals(obj)) return true;
            }
            return false;
        }


        /// <summary>
        /// Checks by id directly, for callers that have only a unit id and no row.
        /// </summary>
        public bool Contains(Guid UnitID)
        {
            foreach (HeadOfficeUnitPickListInfo MyItem in this.List)
            {
                if (MyItem.ID.Equals(UnitID)) return true;
            }
            return false;
        }


        #endregion

        #region Constructors
        protected HeadOfficeUnitPickList()
        { /* Prevent direct creation */ }
        #endregion

        #region   Business Methods
        #endregion

        #region Factory Methods


        /// <summary>
        /// Factory method. Loads all units for a specified HeadOffice
        /// </summary>
        /// <returns HeadeOfficeUnitPickList>A HeadeOfficeUnitPickList object.</returns>
        public static HeadOfficeUnitPickList GetListByHeadOffice(Guid HeadOfficeID)
        {
            // Only the head office id has meaning here. The search term is empty, AllUnits is
            // false and the unit and workorder ids are empty.
            return (HeadOfficeUnitPickList)DataPortal.Fetch(new Criteria(string.Empty, HeadOfficeID, false, System.Guid.Empty, System.Guid.Empty));
        }
        #endregion

        #region Data Access

        /// <summary>
        /// Criteria used for retrieving a HeadOfficeUnitPickList object
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Of these fields, DataPortal_Fetch reads only HeadOfficeID; the others are stored but
            /// not consulted by the fetch.
            /// </summary>
            public string SearchTerm;
            public Guid HeadOfficeID = System.Guid.Empty;
            public bool AllUnits;
            public Guid UnitID = System.Guid.Empty;
            public Guid WorkorderID = System.Guid.Empty;


            public Criteria(string _searchTerm, Guid _HeadOfficeID, bool _AllUnits, Guid _UnitID, Guid _WorkorderID)
            {
                SearchTerm = _searchTerm;
                HeadOfficeID = _HeadOfficeID;
                AllUnits = _AllUnits;
                UnitID = _UnitID;
                WorkorderID = _WorkorderID;
            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            HeadOfficeUnitPickList.Criteria MyCriteria = (HeadOfficeUnitPickList.Criteria)Criteria;
            // The joins are left outer, but the WHERE clause on AHEADOFFICE.AID keeps only units
            // whose client belongs to that head office. Units with no client, or whose client has
            // no head office, drop out. Model and vendor remain optional, so a unit without a
            // model still appears, with empty model and vendor names.
            using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString(
                @"SELECT AUNIT.ASERIAL, AUNIT.ADESCRIPTION, AUNIT.ACLIENTID, AUNITMODEL.ANAME  AS AMODELNAME,AMODELNUMBER, AVENDOR.ANAME  AS AVENDORNAME,  AUNIT.AACTIVE, AUNIT.AUSESBANKING,  AUNIT.AMETERED, AUNIT.AID  FROM AUNIT  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID=AVENDOR.AID)  LEFT OUTER JOIN ACLIENT ON (AUNIT.ACLIENTID=ACLIENT.AID)  LEFT OUTER JOIN AHEADOFFICE ON (AHEADOFFICE.AID=ACLIENT.AHEADOFFICEID)  WHERE AHEADOFFICE.AID = @ID  ORDER BY AUNIT.ASERIAL ",
                MyCriteria.HeadOfficeID))
            {
                while (dr.Read())
                {
                    HeadOfficeUnitPickListInfo pli = new HeadOfficeUnitPickListInfo();
                    // The mixed-case column names still find the upper-case SQL columns because
                    // the reader's name lookup falls back to a case-insensitive match.
                    pli.mID = dr.GetGuid("aID");
                    pli.mActive = dr.GetBoolean("AACTIVE");
                    pli.mUsesBanking = dr.GetBoolean("aUsesBanking");
                    pli.mMetered = dr.GetBoolean("aMetered");
                    pli.mSerial = dr.GetString("aSerial");
                    pli.mVendorName = dr.GetString("aVendorName");
                    pli.mModelName = dr.GetString("aModelName");
                    pli.mModelNumber = dr.GetString("aModelNumber");
                    // Records which client of the head office owns this unit, since the list spans
                    // all of that office's clients.
                    pli.mClientID = dr.GetGuid("aClientID");
                    pli.mDescription = dr.GetString("ADESCRIPTION");
                    this.InnerList.Add(pli);
                }
            }
        }

        /// <summary>
        /// Nested Class to provide the read only HeadOfficeUnitPickList-specific properties
        /// </summary>
        [Serializable()]
        public struct HeadOfficeUnitPickListInfo
        {
            //Create a member variable for each property returned in this list, then expose each 
            //as a public readonly property.



            internal Guid mID;
            /// <summary>
            /// The fields are internal, so only code in this assembly, such as the fetch loop,
            /// fills them; outside callers see read-only properties.
            /// </summary>
            internal string mSerial;
            internal string mVendorName;
            internal string mModelName;
            internal string mModelNumber;
            internal bool mActive;
            internal bool mUsesBanking;
            internal bool mMetered;
            internal Guid mClientID;
            internal string mDescription;


            public Guid ID
            {
                get { return this.mID; }
            }

            public string Serial
            {
                get { return this.mSerial; }
            }

            public string VendorName
            {
                get { return this.mVendorName; }
            }

            public string ModelName
            {
                get { return this.mModelName; }
            }
            public string ModelNumber
            {
                get { return this.mModelNumber; }
            }




            public bool Active
            {
                get { return this.mActive; }
            }

            public bool UsesBanking
            {
                get { return this.mUsesBanking; }
            }

            public bool Metered
            {
                get { return this.mMetered; }
            }


            public Guid ClientID
            {
                get { return this.mClientID; }
            }

            public string Description
            {
                get { return this.mDescription; }
            }





            /// <summary>
            /// Builds the display name in the requested format from the model number, model name,
            /// vendor, serial and description held in this row.
            /// </summary>
            public string UnitName(UnitNameDisplayFormats Format)
            {
                return Unit.UnitNameFormatter(mModelNumber, mModelName, mVendorName, mSerial, mDescription, Format);
            }
            /// <summary>
            /// The same formatter without a format argument, so the default format comes from
            /// Unit.UnitNameFormatter.
            /// </summary>
            public string UnitName()
            {
                return Unit.UnitNameFormatter(mModelNumber, mModelName, mVendorName, mSerial, mDescription);
            }

            /// <summary>
            /// Identity is the unit id alone, which the Contains overloads rely on.
            /// </summary>
            public bool Equals(HeadOfficeUnitPickListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }

        }


        #endregion
    }
}
