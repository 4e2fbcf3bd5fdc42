/*
 * Turns a visible workorder number and its type into the workorder's internal Guid. GetItem parses
 * the text first and calls the data portal only for a valid integer. DataPortal_Fetch then picks
 * the number table that matches the type and reads aWorkorderID as a scalar into mID.
 */
using System;
using System.Data;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Finds the internal ID of a workorder from its visible number (service, quote or PM number)
    /// Guid.Empty when there is no such workorder
    /// </summary>
    [Serializable()]
    public class WorkorderInternalIDFetcher : ReadOnlyBase
    {
        private Guid mID = Guid.Empty;

        private WorkorderInternalIDFetcher()
        { }

        public static Guid GetItem(string WorkorderNumber, WorkorderTypes WorkorderType)
        {
            int number;
            // Null becomes an empty string and surrounding spaces are trimmed. So " 1042 " looks
            // up 1042, while null, "12a", or a value past Int32 range such as "99999999999"
            // returns Guid.Empty without a database call.
            if (!int.TryParse((WorkorderNumber ?? "").Trim(), out number))
                return Guid.Empty;
            return ((WorkorderInternalIDFetcher)DataPortal.Fetch(new Criteria(number, WorkorderType))).mID;
        }

        [Serializable()]
        private class Criteria
        {
            public int Number;
            public WorkorderTypes WorkorderType;
            public Criteria(int _Number, WorkorderTypes _WorkorderType)
            {
                Number = _Number;
                WorkorderType = _WorkorderType;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            string sql;
            switch (crit.WorkorderType)
            {
                // Template variants share the number column of their base type, so a TemplateQuote
                // number is searched among quote numbers.
                case WorkorderTypes.Quote:
                case WorkorderTypes.TemplateQuote:
                    sql = "SELECT aWorkorderID FROM aWorkorderQuote WHERE aQuoteNumber=@Number";
                    break;
                case WorkorderTypes.PreventiveMaintenance:
                case WorkorderTypes.TemplatePreventiveMaintenance:
                    sql = "SELECT aWorkorderID FROM aWorkorderPreventiveMaintenance WHERE aPreventiveMaintenanceNumber=@Number";
                    break;
                // Every type other than the four listed above is looked up by service number.
                default:
                    sql = "SELECT aWorkorderID FROM aWorkorderService WHERE aServiceNumber=@Number";
                    break;
            }
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL(sql);
            // The parsed number is bound as an Int32 parameter rather than written into the SQL
            // text.
            cmd.AddInParameter("@Number", DbType.Int32, crit.Number);
            mID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmd));
        }
    }
}
