using System.Collections.Generic;
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Security.Authentication;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class DashBoardClientServiceRequestListRI : ReadOnlyBase
	{
		#region Business Properties and Methods



		public long _Count;
		public Dictionary<Guid, string> list;



		#endregion


		#region Authorization Rules


		#endregion
		protected DashBoardClientServiceRequestListRI()
		{/* Require use of factory methods */
		}
		///<returns>a dictionary of AID, created date + client + title + requested by</returns>
		public static Dictionary<Guid, string> GetList(int MaxRecords = 3)
		{
			var obj = (DashBoardClientServiceRequestListRI)DataPortal.Fetch(new Criteria(false, MaxRecords));
			return obj.list;
		}

		public static long GetCount()
		{
			var obj = (DashBoardClientServiceRequestListRI)DataPortal.Fetch(new Criteria(true, 0));
			return obj._Count;
		}



		[Serializable()]
		private class Criteria
		{
			public bool Count;

			public int MaxRecords;

			public Criteria(bool count, int maxRecords)
			{
				MaxRecords = maxRecords;
				Count = count;
			}
		}
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;


			DBCommandWrapper cm = null;
			SafeDataReader dr = null;



			try
			{
				string sCommand = "";

				if (crit.Count)
					sCommand = "SELECT COUNT(*) ";
				else
					sCommand = "SELECT ~MAXRECS~  ACLIENTSERVICEREQUEST.AID, ACLIENTSERVICEREQUEST.ATITLE, ACLIENTSERVICEREQUEST.ACREATED, ACLIENTSERVICEREQUEST.AREQUESTEDBY, ACLIENT.ANAME AS ACLIENTNAME ";

				sCommand +=
								" FROM  ACLIENTSERVICEREQUEST " +
								" INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID) " +
								" WHERE ACLIENTSERVICEREQUEST.ASTATUS=0 ";


				if (!crit.Count)
					sCommand += " ORDER BY ACLIENTSERVICEREQUEST.ACREATED ASC";


				if (!crit.Count)
				{
					if (crit.MaxRecords > 0)
						sCommand = sCommand.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
					else
						sCommand = sCommand.Replace("~MAXRECS~", "");
				}

				cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);


				cm.AddInParameter("@ID", System.Data.DbType.Guid, User.CurrentThreadUserID);

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));

				if (!crit.Count)
					list = new Dictionary<Guid, string>(crit.MaxRecords);

				//If doing a count do not allocate string, stuff count in item and stuff in string.empty
				//https://stackoverflow.com/questions/2087686/dictionary-keyvalue-without-keyvalue-pair
				//Seems like it'd be the way to go for efficientcy but then I have to have two in any routine calling this and while count is all that
				//is wanted there can be a lot of elements so no point in storing empty strings for no good reason that I can see.

				while (dr.Read())
				{
					if (crit.Count)
					{
						var o = dr.GetValue(0);
						_Count = long.Parse(o.ToString());

					}
					else
					{
						list.Add(dr.GetGuid("AID"), DBUtil.ToLocal(dr.GetSmartDate("ACREATED")).ToString() + " " + dr.GetString("ACLIENTNAME") + " " + dr.GetString("ATITLE") + " " + dr.GetString("AREQUESTEDBY"));
						_Count++;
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
