/*
 * Reads one boolean column from the database row whose aID matches a GUID and exposes it as a
 * read-only value. Callers use GetItem, which hands a Criteria object to the CSLA data portal. The
 * portal then calls DataPortal_Fetch on a fresh instance, which runs a scalar SELECT and converts
 * the result. Equality and hashing depend only on the loaded value.
 */
using System;
using System.Net.Mail;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Simple runtime structure for converting a bool to a string, fetching from the database and displaying it
    /// </summary>    
    [Serializable()]
    public class BoolFetcher : CSLA.ReadOnlyBase
    {
        #region Constructors
        /// <summary>
        /// Private, so instances are created only through GetItem and the data portal.
        /// </summary>
        private BoolFetcher() { }
        #endregion
        #region Business Properties
        private bool mBoolValue = false;

        public bool BoolValue
        {
            get { return mBoolValue; }
        }

        public override string ToString()
        {
            return mBoolValue.ToString();
        }

        #endregion
        #region overrides
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            // Requires an exact type match, so a subclass instance never equals a base instance.
            if (this.GetType() != obj.GetType()) return false;
            BoolFetcher toCpr = (BoolFetcher)obj;
            return this.mBoolValue == toCpr.mBoolValue;
        }
        public override int GetHashCode()
        { return ("Bool" + this.mBoolValue.ToString()).GetHashCode(); }

        #endregion
        #region Factory Methods

        public static BoolFetcher GetItem(string Table, string FieldName, Guid RecordID)
        {
            return (BoolFetcher)CSLA.DataPortal.Fetch(new Criteria(Table, FieldName, RecordID));
        }


        #endregion
        #region Data Access

        // called to load data from the database 
        [Serializable()]
        private class Criteria
        {
            public string Table;
            public string FieldName;
            public Guid RecordID;
            public Criteria(string _Table, string _FieldName, Guid _RecordID)
            {
                // The name "User" is mapped to the table "aUser"; any other name passes through
                // unchanged.
                if (_Table == "User") _Table = "aUser";
                Table = _Table;
                FieldName = _FieldName;
                RecordID = _RecordID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            try
            {
                // Field and table names go through ToDBName and are concatenated into the SQL
                // text; only the record ID is bound as the @ID parameter.
                object TempBool = DBUtil.GetScalarFromSQLString("SELECT " + AyaBizUtils.ToDBName(crit.FieldName) + " FROM " + AyaBizUtils.ToDBName(crit.Table) + " WHERE aID=@ID", crit.RecordID);
                // Convert.ToBoolean turns null into false, while DBNull or a value it cannot
                // convert throws and is handled by the catch below.
                this.mBoolValue = Convert.ToBoolean(TempBool);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as an ArgumentException whose localized message is
                // filled with the field, table and record ID, followed by the original message in
                // parentheses.
                throw new ArgumentException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NameFetcherNotFound"), crit.FieldName, crit.Table, crit.RecordID.ToString()) + "\r\n(" + ex.Message + ")");
            }
        }
        #endregion




    }


}
