/*
 * Reads the current incidents, currency and hours balances for one object from the newest service
 * bank entry stored for that object's ID and type, and formats them as display text. GetItem sends
 * the criteria through the data portal to DataPortal_Fetch, which fills the three balances.
 * DisplayBalances shows those balances, and DisplayProposedBalances shows what would remain after
 * deducting a proposed amount of work.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Security;

namespace GARRATO.GarroNex.BLL
{
	///<summary>
	///Gets a item from the database and wraps it into an object
	///</summary>
	[Serializable()]
	public class ServiceBankCurrentBalanceFetcher : ReadOnlyBase
	{
		#region Business Properties and Methods
        private decimal mIncidentsBalance;
        private decimal mCurrencyBalance;
        private decimal mHoursBalance;
        /// <summary>
        /// This is set only when an entry is found. Otherwise it keeps the enum's default value,
        /// and DisplayBalances describes that default.
        /// </summary>
        private RootObjectTypes mObjectType;

        public decimal IncidentsBalance
        {
            get
            {
                return mIncidentsBalance;
            }
        }
        public decimal CurrencyBalance
        {
            get
            {
                return mCurrencyBalance;
            }
        }
        public decimal HoursBalance
        {
            get
            {
                return mHoursBalance;
            }
        }

        public string DisplayBalances
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(EnumDescConverter.GetEnumDescription(mObjectType));
                sb.Append(" ");
                sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.CurrencyBalance"));
                sb.Append(": ");
                // Currency uses the current culture's "c" format, while hours and incidents use
                // "g29", which prints up to 29 significant digits.
                sb.Append(mCurrencyBalance.ToString("c"));
                sb.Append("\r\n");
                sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.HoursBalance"));
                sb.Append(": ");
                sb.Append(mHoursBalance.ToString("g29"));
                sb.Append("\r\n");
                sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.IncidentsBalance"));
                sb.Append(": ");
                sb.Append(mIncidentsBalance.ToString("g29"));
                sb.Append("\r\n");
                return sb.ToString();
            }
        }
        /// <summary>
        /// Currency is reduced by rate times hours, not by a currency amount. For example, a
        /// balance of 500 with rate 50 and 3 hours gives 500 - 150 = 350, and an hours balance of 2
        /// minus 3 gives -1, flagged with "&lt;-- !". Only negative results are flagged; zero is
        /// not.
        /// </summary>
        public string DisplayProposedBalances(decimal currencyrate, decimal hours, decimal incidents)
        {
            StringBuilder sb = new StringBuilder();
            decimal result;
            sb.Append(EnumDescConverter.GetEnumDescription(mObjectType));
            sb.Append(" ");
            sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.CurrencyBalance"));
            sb.Append(": ");
            result = mCurrencyBalance - (currencyrate * hours);
            sb.Append(mCurrencyBalance.ToString("c") + " - " + (currencyrate * hours).ToString("c") + " = " + result.ToString("c"));
            if (result < 0)
                sb.Append("  <-- !");
            sb.Append("\r\n");
            sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.HoursBalance"));
            sb.Append(": ");
            result = mHoursBalance - hours;
            sb.Append(mHoursBalance.ToString("g29") + " - " + hours.ToString("g29") + " = " + (mHoursBalance - hours).ToString("g29"));
            if (result < 0)
                sb.Append("  <-- !");
            sb.Append("\r\n");
            sb.Append(LocalizedTextTable.GetLocalizedTextDirect("ServiceBank.Label.IncidentsBalance"));
            sb.Append(": ");
            result = mIncidentsBalance - incidents;
            sb.Append(mIncidentsBalance.ToString("g29") + " - " + incidents.ToString("g29") + " = " + (mIncidentsBalance - incidents).ToString("g29"));
            if (result < 0)
                sb.Append("  <-- !");
            sb.Append("\r\n");
            return sb.ToString();
        }
        #endregion
        #region Factory Methods

        /// <summary>
        /// The constructor is private so that instances come only from GetItem through the data
        /// portal.
        /// </summary>
        private ServiceBankCurrentBalanceFetcher() { /* require use of factory methods */ }
        public static ServiceBankCurrentBalanceFetcher GetItem(Guid RootObjectID, RootObjectTypes RootObjectType)
        {
            return (ServiceBankCurrentBalanceFetcher)DataPortal.Fetch(new Criteria(RootObjectID, RootObjectType));
        }
        /// <summary>
        /// Convenience overload that unpacks the type and ID.
        /// </summary>
        public static ServiceBankCurrentBalanceFetcher GetItem(TypeAndID tid)
        {
            return GetItem(tid.ID, tid.RootObjectType);
        }
        #endregion

        #region Data Access
        /// <summary>
        /// Carries the object ID and type through DataPortal.Fetch; it is serializable so it can
        /// cross the data portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid RootObjectID;
            public RootObjectTypes RootObjectType;
            public Criteria(Guid _RootObjectID, RootObjectTypes _RootObjectType)
            {
                RootObjectID = _RootObjectID;
                RootObjectType = _RootObjectType;
            }
        }
        ///<summary>
        ///Fetch for existing object
        ///</summary>
        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;
            // Matches both the ID and the type, and takes the newest row by aCreated to supply all
            // three balances.
            DBCommandWrapper command = DBUtil.DB.GetSqlStringCommandWrapper(@"SELECT TOP 1 
                                                                        aIncidentsBalance, 
                                                                        aCurrencyBalance, 
                                                                        aHoursBalance 
                                                                        FROM aServiceBank 
                                                                        WHERE (AAPPLIESTOROOTOBJECTID = @ID AND AAPPLIESTOROOTOBJECTTYPE = @RootObjectType)
                                                                        ORDER BY aCreated DESC");
            command.AddInParameter("@ID", DbType.Guid, criteria.RootObjectID);
            command.AddInParameter("@RootObjectType", DbType.Int16, (short)criteria.RootObjectType);
            SafeDataReader reader = new SafeDataReader(DBUtil.DB.ExecuteReader(command));
            // With no matching row, every balance stays zero.
            if (reader.Read())
            {
                mIncidentsBalance = reader.GetDecimal("aIncidentsBalance");
                mCurrencyBalance = reader.GetDecimal("aCurrencyBalance");
                mHoursBalance = reader.GetDecimal("aHoursBalance");
                mObjectType = criteria.RootObjectType;
            }
            reader.Close();
        }//eof Fetch

        #endregion
  }
}
