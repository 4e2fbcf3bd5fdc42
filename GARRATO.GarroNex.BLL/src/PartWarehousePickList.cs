using System;
using System.Data;
using System.Data.SqlClient;
using GARRATO.Data;
using CSLA;
using CSLA.Data;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Warehouse Pick List
    /// </summary>
    [Serializable()]
    public class PartWarehousePickList : ReadOnlyCollectionBase
    {
        #region Constructors/Save/Clone etc.

        /// <summary>
        /// Constructor
        /// </summary>
        protected PartWarehousePickList() { }

        #endregion

        #region Business Methods

        /// <summary>
        /// Return a specific list item. This is the DEFAULT COLLECTION!!
        /// </summary>
        public PartWarehousePickListInfo this[int Item]
        {
            get { return (PartWarehousePickListInfo)List[Item]; }
        }

        /// <summary>
        /// Gets an item with ID==ItemID.
        /// </summary>
        public PartWarehousePickListInfo this[Guid ItemID]
        {
            get
            {
                if (ItemID == Guid.Empty)
                    return new PartWarehousePickListInfo();
                foreach (PartWarehousePickListInfo Item in List)
                    if (Item.mID == ItemID)
                        return Item;
                throw new ArgumentException("PartWarehousePickList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// Returns true if the item exists in the list
        /// </summary>
        /// <param name="obj">Item to compare</param>
        public bool Contains(PartWarehousePickListInfo obj)
        {
            foreach (PartWarehousePickListInfo mInfo in List)
                if (mInfo.Equals(obj))
                    return true;
            return false;
        }
        #endregion

        #region Factory Methods

        /// <summary>
        /// Factory method. Returns a part warehouse pick list.
        /// </summary>
        public static PartWarehousePickList GetList(bool Regional)
        {
            return (PartWarehousePickList)DataPortal.Fetch(new Criteria(null, Regional));
        }

        public static PartWarehousePickList GetActiveOnlyListWithExceptions(System.Collections.Generic.List<Guid> IDList)
        {
            return (PartWarehousePickList)DataPortal.Fetch(new Criteria(IDList, true));
        }
        #endregion
        #region Data Access

        /// <summary>
        /// Load a GarroNex List
        /// </summary>
        /// <param name="Criteria">The selection criteria</param>
        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, AACTIVE, aName, aRegionID FROM aPartWarehouse");
                bool IsAnonRegionUser = User.CurrentUserIsInDefaultRegion;
                Guid UserRegion = User.CurrentUserRegionID;

                while (dr.Read())
                {
                    PartWarehousePickListInfo Info = new PartWarehousePickListInfo();
                    Info.mID = dr.GetGuid("aID");
                    Info.mActive = dr.GetBoolean("AACTIVE");
                    Info.mName = dr.GetString("aName");
                    Info.mRegionID = dr.GetGuid("aRegionID");
                    //If this is regional, the user region is set and the warehouse is not in users region AND not in the default ("none") region (all can see those regions)
                    //Then make it inactive for purposes of this list at least
                    if (crit.Regional && !IsAnonRegionUser && Info.mRegionID != Region.DefaultRegionID && Info.mRegionID != UserRegion)
                        Info.mActive = false;

                    //If no id list just add every item
                    if (crit.IDList == null)
                        this.InnerList.Add(Info);
                    else
                    {
                        if (Info.mActive)
                            this.InnerList.Add(Info);
                        else if (crit.IDList.Contains(Info.mID))
                            this.InnerList.Add(Info);
                    }
                }
                return;
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion

        #region inner sub class to define a single record

        [Serializable()]
        public struct PartWarehousePickListInfo
        {
            internal Guid mID;
            internal string mName;
            internal bool mActive;
            internal Guid mRegionID;
            public Guid ID
            {
                get { return mID; }
            }
            public string Name
            {
                get { return mName; }
            }
            public bool Active
            {
                get { return mActive; }
            }
            public Guid RegionID
            {
                get { return mRegionID; }
            }
            public bool Equals(PartWarehousePickListInfo obj)
            {
                return mID.Equals(obj.mID);
            }

        }
        #endregion

        /// <summary>
        /// Inner class to handle criteria
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public System.Collections.Generic.List<Guid> IDList;
            public bool Regional;
            public Criteria(System.Collections.Generic.List<Guid> _IDList, bool _Regional)
            {
                IDList = _IDList;
                Regional = _Regional;
            }
        }
    }
}
