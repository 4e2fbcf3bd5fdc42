/*
 * Loads the display details of one workorder in a single query: a number chosen by workorder type,
 * the client name, the template description and the service close-by date. GetItem wraps the ID in
 * a private Criteria and hands it to the data portal, which calls DataPortal_Fetch to fill the
 * private fields. The getters then expose those fields read-only.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Fetches the descriptive fields of a workorder: its number (service, quote or
	/// preventive maintenance number by type), client name, template description and close by date
	/// </summary>
	[Serializable()]
	public class WorkorderDescriptionFetcher : ReadOnlyBase
	{
		/// <summary>
		/// Stays an empty string when no workorder row matches the ID, because the fetch returns
		/// before any field is assigned.
		/// </summary>
		private string mWorkorderNumber = "";
		private string mClientName = "";
		private string mTemplateDescription = "";
		private SmartDate mCloseByDate = new SmartDate();

		private WorkorderDescriptionFetcher()
		{ }

		public string WorkorderNumber { get { return mWorkorderNumber; } }
		public string ClientName { get { return mClientName; } }
		public string TemplateDescription { get { return mTemplateDescription; } }
		public SmartDate CloseByDate { get { return mCloseByDate; } }

		public static WorkorderDescriptionFetcher GetItem(Guid WorkorderID)
		{
			return (WorkorderDescriptionFetcher)DataPortal.Fetch(new Criteria(WorkorderID));
		}

		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public Criteria(Guid _ID)
			{
				ID = _ID;
			}
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				// Every join is LEFT OUTER, so a workorder with no client, or no service, quote or
				// maintenance row, still yields its row. The close-by date comes only from the
				// service row.
				dr = DBUtil.GetReaderFromSQLString("SELECT aWorkorder.aWorkorderType, aWorkorder.aTemplateDescription, aClient.aName AS ACLIENTNAME, aWorkorderService.aServiceNumber, aWorkorderService.aCloseByDate, aWorkorderQuote.aQuoteNumber, aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber FROM aWorkorder LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID LEFT OUTER JOIN aWorkorderService ON aWorkorder.aID = aWorkorderService.aWorkorderID LEFT OUTER JOIN aWorkorderQuote ON aWorkorder.aID = aWorkorderQuote.aWorkorderID LEFT OUTER JOIN aWorkorderPreventiveMaintenance ON aWorkorder.aID = aWorkorderPreventiveMaintenance.aWorkorderID WHERE aWorkorder.aID=@ID", crit.ID);
				// When no workorder matches, every field keeps its initial value, so callers get
				// empty strings and an empty SmartDate rather than an exception.
				if (!dr.Read())
					return;
				mClientName = dr.GetString("ACLIENTNAME");
				mTemplateDescription = dr.GetString("aTemplateDescription");
				mCloseByDate = DBUtil.ToLocal(dr.GetSmartDate("aCloseByDate"));
				// The type decides which subtype number becomes the display number. TemplateQuote
				// reads aQuoteNumber, TemplatePreventiveMaintenance reads
				// aPreventiveMaintenanceNumber, and any other type, including types not listed
				// here, falls back to aServiceNumber.
				switch ((WorkorderTypes)dr.GetInt16("aWorkorderType"))
				{
					case WorkorderTypes.Quote:
					case WorkorderTypes.TemplateQuote:
						mWorkorderNumber = dr.GetInt32("aQuoteNumber").ToString();
						break;
					case WorkorderTypes.PreventiveMaintenance:
					case WorkorderTypes.TemplatePreventiveMaintenance:
						mWorkorderNumber = dr.GetInt32("aPreventiveMaintenanceNumber").ToString();
						break;
					default:
						mWorkorderNumber = dr.GetInt32("aServiceNumber").ToString();
						break;
				}
			}
			finally
			{
				// Closed in finally so the reader is released after the early return and also when
				// a read throws.
				if (dr != null) dr.Close();
			}
		}
	}
}
