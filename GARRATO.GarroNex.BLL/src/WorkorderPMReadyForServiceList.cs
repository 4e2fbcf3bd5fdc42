using System;
using System.Data;
using System.Data.SqlClient;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ReadOnly list of WorkorderPMReadyForService objects.
	/// </summary>
	[Serializable()]
	public class WorkorderPMReadyForServiceList : ReadOnlyCollectionBase
	{
		#region Plain time struct

		[Serializable()]
		public struct WorkorderPMReadyForServiceListInfo
		{
			internal Guid _PMWorkorderID;
			public Guid PMWorkorderID { get { return _PMWorkorderID; } }

		}

		#endregion


		#region Business Methods

		public WorkorderPMReadyForServiceListInfo this[int Item]
		{
			get { return (WorkorderPMReadyForServiceListInfo)List[Item]; }
		}
		protected WorkorderPMReadyForServiceList() { }


		#endregion



		#region Factory Methods and support


		[Serializable()]
		private class Criteria
		{
			//none since this get's ALL ready for service PMs
			public Criteria()
			{ }
		}


		/// <summary>
		/// Factory method. Loads a <see cref="WorkorderPMReadyForServiceList" /> collection.
		/// </summary>
		/// <returns>A reference to the fetched list.</returns>
		public static WorkorderPMReadyForServiceList GetList()
		{
			if (AyaBizUtils.IsGenerator)
				return (WorkorderPMReadyForServiceList)DataPortal.Fetch(new Criteria());
			else
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Notification")));
		}


		//THis only fetches the fields needed to determine if a PM needs to be service launched into a workorder
		protected override void DataPortal_Fetch(object Criteria)
		{
			SafeDataReader dr = null;

			try
			{
				DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT AWORKORDERID, ACLIENTID from AWORKORDERPREVENTIVEMAINTENANCE LEFT OUTER JOIN AWORKORDER  ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID=AWORKORDER.AID) WHERE AWORKORDER.AWORKORDERTYPE='2'  AND (AACTIVE = @aTrue) AND (aGenerateDate < @aNow) AND (aStopGeneratingDate IS NULL OR aStopGeneratingDate > @aNow) ");

				cm.AddInParameter("@aTrue", DbType.Boolean, true);
				cm.AddInParameter("@aNow", DbType.DateTime, ((DateTime)DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime)));

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));
				while (dr.Read())
				{
					if (ClientActiveChecker.ClientActive(dr.GetGuid("ACLIENTID")))
					{
						WorkorderPMReadyForServiceListInfo rsi = new WorkorderPMReadyForServiceListInfo();
						rsi._PMWorkorderID = dr.GetGuid("aWorkorderID");
						InnerList.Add(rsi);
					}
				}

			}
			catch
			{
				throw;
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}
		}

		#endregion



	}
}
