/*
 * Fetches the distinct values in one address column of AADDRESS (city, postal code, state or
 * province, or country) as a read-only list for a pick list. GetList wraps the chosen AddressField
 * in a Criteria and passes it to the CSLA data portal, which calls DataPortal_Fetch.
 * DataPortal_Fetch picks the matching SELECT DISTINCT query and adds one name entry per row.
 * Entries are compared by name text alone.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.Data;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// A read only list to be used for picklist of distinct address fields in use already
    /// </summary>
    [Serializable()]
    public class AddressFieldPickList : CSLA.ReadOnlyCollectionBase
    {
        /// <summary>
        /// Indicates which field to get the distinct list of
        /// </summary>
        public enum AddressField
        {
            /// <summary>
            /// Each value selects one address column in DataPortal_Fetch.
            /// </summary>
            City,
            Postal,
            State,
            Country
        }


        [Serializable()]
        public struct AddressFieldPickListInfo
        {
            /// <summary>
            /// Set only by DataPortal_Fetch in this class; Name exposes it and Equals compares on
            /// it alone.
            /// </summary>
            internal string mName;

            public string Name { get { return mName; } }

            public bool Equals(AddressFieldPickListInfo obj)
            {
                return this.mName.Equals(obj.mName);
            }
        }

        /// <summary>
        /// Clear indexer
        /// </summary>
        public AddressFieldPickListInfo this[int Item]
        {
            get
            {
                return (AddressFieldPickListInfo)(List[Item]);
            }
        }

        /// <summary>
        /// Protected, so lists come from GetList through the data portal rather than from outside
        /// code calling new.
        /// </summary>
        protected AddressFieldPickList()
        { /* require new */ }

        /// <summary>
        /// Does the list contain an item with the same unique key fields as passed item
        /// </summary>
        public bool Contains(AddressFieldPickListInfo obj)
        {
            // Linear scan comparing by name, so an entry with the same text counts as present.
            foreach (AddressFieldPickListInfo info in this.List)
            {
                if (info.Equals(obj)) { return true; }
            }
            return false;
        }



        /// <summary>
        /// returns all list items
        /// </summary>
        /// <returns></returns>
        public static AddressFieldPickList GetList(AddressField fld)
        {
            // The data portal creates the list and calls DataPortal_Fetch with this Criteria; the
            // cast turns the portal's object result back into this type.
            return (AddressFieldPickList)CSLA.DataPortal.Fetch(new Criteria(fld));
        }


        [Serializable()]
        private class Criteria
        {
            public AddressField fld;

            public Criteria(AddressField _fld)
            {
                this.fld = _fld;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr=null;
            try
            {
                AddressField fld = crit.fld;
                // Each case aliases its column to AFLD, so the same read loop below serves all
                // four fields.
                switch (fld)
                {
                    case AddressFieldPickList.AddressField.City:
                        dr = DBUtil.GetReaderFromSQLString("SELECT DISTINCT ACITY AS AFLD FROM AADDRESS ORDER BY ACITY ASC");
                        break;
                    case AddressFieldPickList.AddressField.Country:
                        dr = DBUtil.GetReaderFromSQLString("SELECT DISTINCT ACOUNTRY AS AFLD FROM AADDRESS ORDER BY ACOUNTRY ASC");
                        break;
                    case AddressFieldPickList.AddressField.Postal:
                        dr = DBUtil.GetReaderFromSQLString("SELECT DISTINCT APOSTAL AS AFLD FROM AADDRESS ORDER BY APOSTAL ASC");
                        break;
                    case AddressFieldPickList.AddressField.State:
                        dr = DBUtil.GetReaderFromSQLString("SELECT DISTINCT ASTATEPROV AS AFLD FROM AADDRESS ORDER BY ASTATEPROV ASC");
                        break;
                }
                // Rows arrive sorted ascending by the chosen column, and InnerList keeps that
                // order.
                while (dr.Read())
                {
                    AddressFieldPickListInfo info = new AddressFieldPickListInfo();
                    info.mName = dr.GetString("AFLD");
                    this.InnerList.Add(info);
                }
            }
            finally
            {
                // dr stays null if the query call throws, so only a reader that was actually
                // opened gets closed.
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }



    }
}
