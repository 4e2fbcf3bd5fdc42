/*
 * Sums labor service rate quantities for five periods (today, yesterday, this week, this month and
 * this year), for one user, for all labor, or for labor on clients in the current user's region.
 * DataPortal_Fetch works out each period's bounds in local time and converts them to UTC. It then
 * picks one of three queries from PersonalOnly and the current user's admin and region status.
 * GetValue reruns that same command once per period with new date values, and each total is
 * rounded to two decimals.
 */
using CSLA;
using System;
using CSLA.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class DashboardServiceRateBalanceFetcher : ReadOnlyBase
    {
        #region Constructors and factory
        private DashboardServiceRateBalanceFetcher() { /* require use of factory methods */ }

        /// <summary>
        /// UserId is read only when PersonalOnly is true; otherwise the current user's admin status
        /// and region decide the scope.
        /// </summary>
        public static DashboardServiceRateBalanceFetcher GetItem(Guid UserId, bool PersonalOnly)
        {
            return (DashboardServiceRateBalanceFetcher)DataPortal.Fetch(new Criteria(UserId, PersonalOnly));
        }
        #endregion

        #region properties
        private decimal mToday;
        public decimal Today
        {
            get { return mToday; }
        }
        private decimal mYesterday;
        public decimal Yesterday
        {
            get { return mYesterday; }
        }
        private decimal mThisWeek = 0;
        public decimal ThisWeek
        {
            get { return mThisWeek; }
        }
        private decimal mThisMonth = 0;
        public decimal ThisMonth
        {
            get { return mThisMonth; }
        }
        private decimal mThisYear = 0;
        public decimal ThisYear
        {
            get { return mThisYear; }
        }
        #endregion

        #region fetch
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
			
			//get the service strating date for all labor after and before all labor
            DateTime r1A = DBUtil.ToUTC(DateTime.Today.AddSeconds(-1));
            // Today runs from 23:59:59 the previous evening to the midnight that ends today, both
            // in UTC; SQL BETWEEN includes both ends, and the other periods follow the same
            // one-second-before to next-midnight pattern.
            DateTime r1B = DBUtil.ToUTC(DateTime.Today.AddDays(1));
            DateTime r2A = DBUtil.ToUTC(DateTime.Today.AddDays(-1).AddSeconds(-1));
            DateTime r2B = DBUtil.ToUTC(DateTime.Today);


            // Walks back to this week's Monday, so weeks run Monday to Monday; on a Wednesday the
            // start becomes 23:59:59 on the Sunday before.
            DateTime r3A = DateTime.Today;
            while (r3A.DayOfWeek != DayOfWeek.Monday)
                r3A = r3A.AddDays(-1);
            r3A = r3A.AddSeconds(-1);
            DateTime r3B = DateTime.Today;
            // On a Monday the forward loop would stop at once, so the end is pushed a full week
            // ahead; other days walk forward to the next Monday's midnight.
            if (DateTime.Today.DayOfWeek == DayOfWeek.Monday)
                r3B = r3B.AddDays(7);
            else
                while (r3B.DayOfWeek != DayOfWeek.Monday)
                    r3B = r3B.AddDays(1);

            // Conversion to UTC comes after the day-of-week walks, which work on local dates.
            r3A = DBUtil.ToUTC(r3A);
            r3B = DBUtil.ToUTC(r3B);

            // The month spans the last second of the previous month to the first midnight of the
            // next month; the year below works the same way with January 1.
            DateTime r4A = DBUtil.ToUTC(new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1, 0, 0, 0).AddSeconds(-1));
            DateTime r4B = DBUtil.ToUTC(new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1, 0, 0, 0).AddMonths(1));

            DateTime r5A = DBUtil.ToUTC(new DateTime(DateTime.Today.Year, 1, 1, 0, 0, 0).AddSeconds(-1));
            DateTime r5B = DBUtil.ToUTC(new DateTime(DateTime.Today.Year, 1, 1, 0, 0, 0).AddYears(1));

            DBCommandWrapper cm = null;
            // PersonalOnly takes precedence over the admin and region checks; admins and
            // default-region users get all labor unfiltered, and everyone else only labor whose
            // work order client is in their region.
            if (crit.PersonalOnly)
            {
                //personal only so filter by that technicians labor
                cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT SUM(ASERVICERATEQUANTITY) AS QUANTSUM " +
                                                     " FROM AWORKORDERITEMLABOR " +
                                                     " WHERE AUSERID=@USERID AND " +
                                                     " ASERVICESTARTDATE BETWEEN @STARTDATE AND @ENDDATE " +
                                                     " ");
                cm.AddInParameter("@USERID", System.Data.DbType.Guid, crit.UserId);
            }
            else
            if (User.IsAdmin || User.CurrentUserIsInDefaultRegion)
            {
                cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT SUM(ASERVICERATEQUANTITY) AS QUANTSUM " +
                                                     " FROM AWORKORDERITEMLABOR " +
                                                     " WHERE ASERVICESTARTDATE BETWEEN @STARTDATE AND @ENDDATE " +
                                                     " ");
            }
            else
            {
                // In this nested join form each ON clause closes the innermost open join, linking
                // work order to client, then item to work order, then labor to item.
                cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT SUM(ASERVICERATEQUANTITY) AS QUANTSUM " +
							"FROM AWORKORDERITEMLABOR " +
							"LEFT OUTER JOIN AWORKORDERITEM " +
							"LEFT OUTER JOIN AWORKORDER " +
							"LEFT OUTER JOIN ACLIENT ON AWORKORDER.ACLIENTID = ACLIENT.AID ON AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID ON " +
							" AWORKORDERITEMLABOR.AWORKORDERITEMID = AWORKORDERITEM.AID " +
							"WHERE ACLIENT.AREGIONID=@REGIONID AND " +
							" ASERVICESTARTDATE BETWEEN @STARTDATE AND @ENDDATE " +
							"");
                cm.AddInParameter("@REGIONID", System.Data.DbType.Guid, User.CurrentUserRegionID);
            }

            // The date parameters are added once here and GetValue only resets their values, so
            // every query shape must use @STARTDATE and @ENDDATE.
            cm.AddInParameter("@STARTDATE", System.Data.DbType.DateTime, r1A);
            cm.AddInParameter("@ENDDATE", System.Data.DbType.DateTime, r1B);
            // This first call sets the same values just added; the later calls reuse the command
            // with each period's bounds.
            mToday = GetValue(r1A, r1B, cm);

            mYesterday = GetValue(r2A, r2B, cm);
            mThisWeek = GetValue(r3A, r3B, cm);
            mThisMonth = GetValue(r4A, r4B, cm);
            mThisYear = GetValue(r5A, r5B, cm);
        }
        private decimal GetValue(DateTime dAfter, DateTime dBefore, DBCommandWrapper cm)
        {
            // Stays zero if the reader returns no row.
            decimal retval = new decimal();
            cm.SetParameterValue("@STARTDATE", dAfter);
            cm.SetParameterValue("@ENDDATE", dBefore);
            // A new reader is opened for each period and closed before returning, so the next
            // period can run the command again.
            SafeDataReader cr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));
            if (cr.Read())
                retval = cr.GetDecimal("QUANTSUM");

            cr.Close();
            // Rounds half away from zero, so 2.345 becomes 2.35 and -2.345 becomes -2.35.
            return Decimal.Round(retval, 2, MidpointRounding.AwayFromZero);
        }
        [Serializable()]
        private class Criteria
        {
            public Guid UserId;
            public bool PersonalOnly;

            public Criteria(Guid _UserId, bool _PersonalOnly)
            {
                UserId = _UserId;
                PersonalOnly = _PersonalOnly;
            }
        }
        #endregion
    }
}
