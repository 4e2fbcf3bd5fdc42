/*
 * Resolves a unit's display name through the DataPortal, starting from either a unit ID or a
 * workorder item ID, and returns an empty string when no unit is found.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Fetches the display name of a unit, by the unit's ID or by a workorder item's ID
	/// </summary>
	[Serializable()]
	public class UnitNameFetcher : ReadOnlyBase
	{
		private string mName = "";

		private UnitNameFetcher()
		{ }

		public static string GetUnitNameFromUnitID(Guid UnitID)
		{
			return ((UnitNameFetcher)DataPortal.Fetch(new Criteria(UnitID, false))).mName;
		}

		public static string GetUnitNameFromWorkorderItemID(Guid WorkorderItemID)
		{
			return ((UnitNameFetcher)DataPortal.Fetch(new Criteria(WorkorderItemID, true))).mName;
		}

		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public bool ByWorkorderItem;
			public Criteria(Guid _ID, bool _ByWorkorderItem)
			{
				ID = _ID;
				ByWorkorderItem = _ByWorkorderItem;
			}
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			Guid unitID = crit.ID;
			// For a workorder item, the unit ID is first read from that item's aUnitID column.
			if (crit.ByWorkorderItem)
				unitID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aUnitID FROM aWorkorderItem WHERE aID=@ID", crit.ID));
			// When there is no unit, mName stays empty and both public methods return "".
			if (unitID == Guid.Empty)
				return;
			// The name comes from a pick list limited to this one unit; an empty list also leaves
			// the name empty.
			UnitPickList l = UnitPickList.GetListOfOneSpecificUnit(unitID);
			if (l.Count > 0)
				mName = l[0].UnitName();
		}
	}
}
