/*
 * Finds the owning workorder ID of a record from its root object type and its ID.
 * GetWorkorderByRelative passes both through a private Criteria to the data portal.
 * DataPortal_Fetch chooses a query by type, runs it as a scalar and stores the converted result in
 * mWorkorderID, which the caller reads directly from the fetched instance.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Finds the workorder that a workorder descendant (header, item or item child record) belongs to
	/// </summary>
	[Serializable()]
	public class WorkorderIDFetcher : ReadOnlyBase
	{
		private Guid mWorkorderID = Guid.Empty;

		private WorkorderIDFetcher()
		{ }

		/// <summary>
		/// The workorder ID of the given record, Guid.Empty if the type is no workorder descendant or the record is gone
		/// </summary>
		public static Guid GetWorkorderByRelative(RootObjectTypes RootObjectType, Guid ID)
		{
			return ((WorkorderIDFetcher)DataPortal.Fetch(new Criteria(RootObjectType, ID))).mWorkorderID;
		}

		[Serializable()]
		private class Criteria
		{
			public RootObjectTypes RootObjectType;
			public Guid ID;
			public Criteria(RootObjectTypes _RootObjectType, Guid _ID)
			{
				RootObjectType = _RootObjectType;
				ID = _ID;
			}
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			string sql = null;
			switch (crit.RootObjectType)
			{
				case RootObjectTypes.Workorder:
					// A workorder is its own owner, so its ID is returned without touching the
					// database.
					mWorkorderID = crit.ID;
					return;
				case RootObjectTypes.WorkorderItem:
				case RootObjectTypes.WorkorderService:
				case RootObjectTypes.WorkorderQuote:
				case RootObjectTypes.WorkorderPreventiveMaintenance:
					// Direct children hold aWorkorderID themselves. The table name is "a" plus the
					// enum member name, so WorkorderQuote queries aWorkorderQuote, and renaming
					// one of these members changes the table that is read.
					sql = "SELECT aWorkorderID FROM a" + crit.RootObjectType.ToString() + " WHERE aID=@ID";
					break;
				case RootObjectTypes.WorkorderItemScheduledUser:
				case RootObjectTypes.WorkorderItemOutsideService:
				case RootObjectTypes.WorkorderItemPart:
				case RootObjectTypes.WorkorderItemLabor:
				case RootObjectTypes.WorkorderItemTravel:
				case RootObjectTypes.WorkorderItemMiscExpense:
				case RootObjectTypes.WorkorderItemPartRequest:
				case RootObjectTypes.WorkorderItemLoan:
				case RootObjectTypes.WorkorderItemTask:
					// Grandchildren only record their workorder item, so the query joins through
					// aWorkorderItem. For WorkorderItemPart it matches aWorkorderItemPart.aID,
					// follows aWorkorderItemID to the item and returns that item's aWorkorderID.
					sql = "SELECT aWorkorderItem.aWorkorderID FROM a" + crit.RootObjectType.ToString() + " INNER JOIN aWorkorderItem ON a" + crit.RootObjectType.ToString() + ".aWorkorderItemID = aWorkorderItem.aID WHERE a" + crit.RootObjectType.ToString() + ".aID=@ID";
					break;
				default:
					// Any other type leaves mWorkorderID at Guid.Empty and runs no query.
					return;
			}
			mWorkorderID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString(sql, crit.ID));
		}
	}
}
