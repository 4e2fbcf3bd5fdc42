/*
 * Counts the active users of the Schedulable type with one parameterized COUNT query, run through
 * the data portal; GetItem returns the fetched count.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Counts the active scheduleable users, for the licensed scheduleable user limit
	/// </summary>
	[Serializable()]
	public class ScheduleableUserCountFetcher : ReadOnlyBase
	{
		private int mCount;

		private ScheduleableUserCountFetcher()
		{ }

		public static int GetItem()
		{
			return ((ScheduleableUserCountFetcher)DataPortal.Fetch(new Criteria())).mCount;
		}

		/// <summary>
		/// The criteria class has no fields and exists only so the data portal has an object to
		/// fetch with.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT COUNT(*) FROM aUser WHERE (aUserType = @UserType) AND (AACTIVE = @True)");
			cmd.AddInParameter("@UserType", DbType.Int16, (short)UserTypes.Schedulable);
			cmd.AddInParameter("@True", DbType.Boolean, true);
			// ScalarToInt turns the scalar returned by the COUNT query into an int.
			mCount = DBUtil.ScalarToInt(DBUtil.DB.ExecuteScalar(cmd));
		}
	}
}
