/*
 * Loads, read-only, the purchase orders of one vendor whose status is 2 or 3, sorted by ordered
 * date, as small value records. GetList passes the vendor ID in a Criteria through the data
 * portal, which runs DataPortal_Fetch to fill the inner list. GetEmptyList builds an empty list
 * without touching the database. The lookups by position, by ID and by record all work on that
 * same inner list.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
	[Serializable]
	public class PurchaseOrderListReceivableForVendor : CSLA.ReadOnlyCollectionBase
	{
		#region Business Methods
		[Serializable()]
		public struct PurchaseOrderListReceivableForVendorInfo
		{
			internal Guid mID;
			internal int mPONumber;
			internal String mReferenceNumber;
			internal DateTime mOrderedDate;
			internal SmartDate mExpectedReceiveDate;
			public System.Guid ID { get { return mID; } }
			public int LT_PurchaseOrder_Label_PONumber { get { return mPONumber; } }
			public String LT_PurchaseOrder_Label_ReferenceNumber { get { return mReferenceNumber; } }
			public DateTime LT_PurchaseOrder_Label_OrderedDate { get { return mOrderedDate; } }
			/// <summary>
			/// Returned as the SmartDate's DBValue, an Object, so an empty expected date comes out
			/// in database form rather than as a DateTime.
			/// </summary>
			public Object LT_PurchaseOrder_Label_ExpectedReceiveDate { get { return mExpectedReceiveDate.DBValue; } }

			/// <summary>
			/// Two records count as equal when their IDs match; the other fields are not compared,
			/// and Contains depends on this.
			/// </summary>
			public bool Equals(PurchaseOrderListReceivableForVendorInfo obj)
			{
				return mID.Equals(obj.mID);
			}
		}
		public PurchaseOrderListReceivableForVendorInfo this[int Item]
		{
			get
			{
				return (PurchaseOrderListReceivableForVendorInfo)base.List[Item];
			}
		}
		/// <summary>
		/// Linear scan by ID. It returns the PO number as text, so 1045 gives "1045". When nothing
		/// matches it returns "Missing: " plus the ID, so callers get a string rather than null.
		/// </summary>
		public String this[Guid ItemID]
		{
			get
			{
				foreach (PurchaseOrderListReceivableForVendorInfo Item in base.List)
				{
					if (Item.mID == ItemID)
					{
						return Item.mPONumber.ToString();
					}
				}
				return "Missing: " + ItemID.ToString();
			}
		}
		/// <summary>
		/// Uses the ID-only Equals above, so a record with the same ID but different other fields
		/// still counts as contained.
		/// </summary>
		public Boolean Contains(PurchaseOrderListReceivableForVendorInfo obj)
		{
			foreach (PurchaseOrderListReceivableForVendorInfo Item in base.List)
			{
				if (Item.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}
		#endregion
		#region Factory Methods
		[Serializable()]
		private class Criteria
		{
			public Guid Vendor;
			public Criteria(Guid _Vendor)
			{
				Vendor = _Vendor;
			}
		}
		protected PurchaseOrderListReceivableForVendor()
		{ }
		public static PurchaseOrderListReceivableForVendor GetList(Guid Vendor)
		{
			return (PurchaseOrderListReceivableForVendor)DataPortal.Fetch(new Criteria(Vendor));
		}
		/// <summary>
		/// Uses the protected constructor directly, giving a list with no items and no database
		/// call.
		/// </summary>
		public static PurchaseOrderListReceivableForVendor GetEmptyList()
		{
			return new PurchaseOrderListReceivableForVendor();
		}
		#endregion
		#region Data Access
		protected override void DataPortal_Fetch(Object Criteria)
		{
			// The portal hands back the Criteria built in GetList, so this cast matches what
			// GetList sends.
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT aID, aPONumber, aReferenceNumber, aOrderedDate, aExpectedReceiveDate FROM aPurchaseOrder WHERE (aStatus = 2 OR aStatus = 3) AND (aVendorID = @ID) ORDER BY aOrderedDate", crit.Vendor);
				while (dr.Read())
				{
					PurchaseOrderListReceivableForVendorInfo Info;
					Info = new PurchaseOrderListReceivableForVendorInfo();
					Info.mID = dr.GetGuid("aID");
					Info.mPONumber = dr.GetInt32("aPONumber");
					Info.mReferenceNumber = dr.GetString("aReferenceNumber");
					// Both dates are converted to local time as they are read, so every date held
					// in the list is local.
					Info.mOrderedDate = DBUtil.ToLocal(dr.GetDateTime("aOrderedDate"));
					Info.mExpectedReceiveDate = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate"));
					base.InnerList.Add(Info);
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}
		}
		#endregion
	}
}
