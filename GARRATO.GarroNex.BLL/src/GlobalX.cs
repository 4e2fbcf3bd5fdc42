using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// The database-wide values kept beside the global settings (AGLOBALEX):
	/// the schema version, and the scheduleable user count the licence allows
	/// </summary>
	[Serializable()]
	public class GlobalX : ReadOnlyBase
	{
		private int mDBSchemaVersion;

		private GlobalX()
		{ }

		public int DBSchemaVersion
		{
			get { return mDBSchemaVersion; }
		}

		public int ScheduleableUsers
		{
			get { return AyaBizUtils.ScheduleableUsers; }
		}

		public static GlobalX GetItem()
		{
			return (GlobalX)DataPortal.Fetch(new Criteria());
		}

		[Serializable()]
		private class Criteria
		{
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			mDBSchemaVersion = DBUtil.ScalarToInt(DBUtil.DB.ExecuteScalar(
				DBUtil.DB.GetSqlStringCommandWrapper("SELECT ADBSCHEMA FROM AGLOBALEX")));
		}
	}
}
