using System;
using System.Collections.Generic;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Detailed report data of part inventory adjustments: the detailed
	/// adjustment list (one row per adjusted line) as a report data set
	/// </summary>
	public class PartInventoryAdjustmentDetailedReportData
	{
		public static string ReportKey { get { return "PartInventoryAdjustmentDetailed"; } }

		internal static ReportDataSet Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
			ReportDataSet ds = new ReportDataSet();
			new ReportDataSetAdapter().Fill(ds, PartInventoryAdjustmentListDetailed.Get(Filter, MaxRecords, IDList));
			ds.ShowOnlyStartingWith = "PartInventoryAdjustment";
			return ds;
		}
	}
}
