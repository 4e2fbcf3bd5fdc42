using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fetches a Guid from the appropriate object and field provided two strings, should be shared instance
    /// </summary>
    [Serializable()]
    public class GuidFetcher : ReadOnlyBase
    {

        #region Business Methods

        private Guid mGuidValue;

        private GuidFetcher() { }


        public Guid GuidValue
        {
            get { return mGuidValue; }
        }

        public override string ToString()
        {
            return mGuidValue.ToString();
        }

        public override bool Equals(object obj)
        {
            if (obj == null || this.GetType() != obj.GetType()) { return false; }
            GuidFetcher c = (GuidFetcher)obj;
            return (mGuidValue == c.mGuidValue);
        }

        public override int GetHashCode()
        {
            return ("Guid" + mGuidValue.ToString()).GetHashCode();
        }
        #endregion



        #region Factory Methods

        public static Guid GetItem(string Table, string UniqueTextFieldName, string sUniqueTextValue)
        {
            var criteria = new Criteria(Table, UniqueTextFieldName, sUniqueTextValue);
            return ((GuidFetcher)DataPortal.Fetch(criteria)).GuidValue;
        }

        #endregion



        #region DataPortal

        [Serializable()]
        private class Criteria
        {
            public string Table;
            public string FieldName;
            public string UniqueTextValue;
            public Criteria(string _Table, string _FieldName, string _UniqueTextValue)
            {
                if (_Table == "User")
                {
                    _Table = "aUser";
                }
                Table = _Table;
                FieldName = _FieldName;
                UniqueTextValue = _UniqueTextValue;
            }

        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            var crit = (Criteria)Criteria;
            try
            {

                if (string.IsNullOrEmpty(crit.UniqueTextValue))
                {
                    //When we just want system object with no value so as not to throw an error, this occurs when fetching per above from things like a time expense category where one CAN use a value but might not have to. 
                    //Can't throw and error because the uniqueness of value can't be determined
                    mGuidValue = Guid.Empty;
                }
                else
                {
                    var cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aID FROM " + AyaBizUtils.ToDBName(crit.Table) + " WHERE (" + AyaBizUtils.ToDBName(crit.FieldName) + " = @ANAME)");
                    cmd.AddInParameter("@ANAME", DbType.String, crit.UniqueTextValue);
                    //note: if more than one is returned, the GUID cell in the control (for instance the vendor edit control) will be invalid but the text will be correct - AN EDGE CASE that can be corrected by the user setting the proper value but could be a bit confusing.  
                    //Any "unique text" value such as Name should logically be just that but it could happen unintentionally I guess
                    mGuidValue = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmd));
                }
            }
            catch (Exception ex)
            {
                //Typical GarroNex style custom throw here
                throw new ArgumentException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NameFetcherNotFound"), crit.FieldName, crit.Table, crit.UniqueTextValue) + "\r\n(" + ex.Message + ")");
            }
        }

        #endregion

    }

}
