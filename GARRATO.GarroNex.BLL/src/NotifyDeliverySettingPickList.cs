/*
 * Provides a read-only list of ID and name pairs for one user's delivery settings, fetched with
 * one query filtered on aUserID. Entries can be read by position or by ID; a missing ID throws an
 * ArgumentException. Contains and the entry's Equals compare IDs only.
 */
using System;
using System.Collections;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL 
{
	
    [Serializable()]
    public class NotifyDeliverySettingPickList : ReadOnlyCollectionBase	
	{	
		/// <summary>
		/// Equality ignores the name, so two entries with the same ID are equal even if their names
		/// differ.
		/// </summary>
		[Serializable()]
		public struct NotifyDeliverySettingPickListInfo
        {
		    internal Guid mID;
		    internal string mName;
		    public Guid ID
		    {
                get { return mID; }
            }
		    public string Name
		    {
                get { return mName; }
            }
            
            public bool Equals(NotifyDeliverySettingPickListInfo obj)
            {
                return mID.Equals(obj.mID);
            }
        }
		#region Business Methods
        public NotifyDeliverySettingPickListInfo this[int Item]
		{
            get { return (NotifyDeliverySettingPickListInfo)List[Item]; }
        }
        /// <summary>
        /// Linear scan; an absent ID throws an ArgumentException whose message includes the ID
        /// instead of returning a default entry.
        /// </summary>
        public NotifyDeliverySettingPickListInfo this[Guid ItemID]
		{
            get 
            {
                foreach (NotifyDeliverySettingPickListInfo i in List)
                    if (i.mID == ItemID)
                        return i;
                throw new ArgumentException("NotifyDeliverySettingPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }
        /// <summary>
        /// Uses the entry's ID-only Equals, so a match depends on the ID alone.
        /// </summary>
        public bool Contains(NotifyDeliverySettingPickListInfo obj)
		{
			foreach (NotifyDeliverySettingPickListInfo item in List)
				if (item.Equals(obj))
					return true;
			return false;
		}
		#endregion
        [Serializable()]
        private class Criteria
        {
            public Guid UserID;
            public Criteria(Guid _UserID)
            {
                UserID = _UserID;
            }
        }
		protected NotifyDeliverySettingPickList() { }
        /// <summary>
        /// No rights check is made here; the criteria carry the user whose settings are listed.
        /// </summary>
        public static NotifyDeliverySettingPickList GetList(Guid UserID)
        {
            return (NotifyDeliverySettingPickList)DataPortal.Fetch(new NotifyDeliverySettingPickList.Criteria(UserID));
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // The user ID is passed as the query argument, so only that user's settings are
                // returned.
                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName FROM aNotifyDeliverySetting WHERE aUserID=@ID", crit.UserID);
                while (dr.Read())
                {
                    // The struct is used without new, so C# requires both fields to be assigned
                    // before it is added, as done below.
                    NotifyDeliverySettingPickListInfo info;
                    info.mID = dr.GetGuid("aID");
                    info.mName = dr.GetString("aName");
                    InnerList.Add(info);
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
