using System;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Data.Common;
using System.Data;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Count of clientservice requests
    /// used by the CustomerDashBoard class to aggregate data on the customer dashboard
    /// </summary>
    [Serializable()]
    public class CustomerDashBoardClientServiceRequestCountRI : CSLA.ReadOnlyBase
    {
        public long _Count = 0;
        #region Constructor/Factory
        /// <summary>
        /// Constructor
        /// </summary>
        protected CustomerDashBoardClientServiceRequestCountRI() { }

        /// <summary>
        /// Factory method to get a single instance of this 
        /// </summary>
        /// <returns></returns>
        public static long Get()
        {
            return ((CustomerDashBoardClientServiceRequestCountRI)CSLA.DataPortal.Fetch(new Criteria()))._Count;
        }
        #endregion

        #region Data Access
        //Dummy the criteria we don't need one to be passed currently
        [Serializable()]
        private class Criteria
        {
            public Criteria() { }
        }
        
        protected override void DataPortal_Fetch(object Criteria)
        {
            //Don't need the criteria, just here to fulfill interface requirement.
            Criteria crit = (Criteria)Criteria;

            //SECURITY CHECK: this functionality can only be used by a head office or client user!
            UserTypes utype = User.CurrentUserType;
            if (utype != UserTypes.HeadOffice && utype != UserTypes.Client)
                throw new NotSupportedException("CustomerDashBoardList::Get-> Can only be called by a head office or client user type");

            //CALCULATE CUSTOMERID
            bool isHeadOffice = User.CurrentUserType == UserTypes.HeadOffice;
            Guid custID = Guid.Empty;

            if (isHeadOffice)
            {
                //HEAD OFFICE
                custID = User.GetItem(User.CurrentThreadUserID).HeadOfficeID;
            }
            else
            {
                //CLIENT
                custID = User.GetItem(User.CurrentThreadUserID).ClientID;
            }

            //if there's no custID then this is not a valid user
            if (custID == Guid.Empty)
            {
                //why did this happen?  I would only expect this scenario to happen on a system from say 3.5 that had client service request or service work orders
                //that were created without specifying a client and somehow this wasn't caught, that's the only way I could see this happening.
                //Or if the user was a client or headoffice user type but had a user record that didn't have a proper client or head office ID.  The latter I'd expect should 
                //be caught by the user validation but something could have gotten corrupted in the mix so best to have this guard 
                //to provide a more useful error message than what otherwise would get thrown which would be a cryptic
                //sql exception due to the passed guid not being suitable in the query.
                throw new ArgumentException("CustomerDashBoardClientServiceRequestCountRI->custID is empty, current user does not have a valid client or headoffice ID.\r\nThis method can only be called by a head office or client user type");
            }
            else
            {
                //GET COUNT FOR grid
                SafeDataReader dr = null;
                try
                {
                    DBCommandWrapper cmd = null;


                    string sql = string.Empty;
                    if (isHeadOffice)
                    {
                        //HEAD OFFICE
                        sql = "SELECT COUNT(*) FROM " +
                        " ACLIENTSERVICEREQUEST " +
                        " INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID) " +
                        " WHERE ACLIENTSERVICEREQUEST.ASTATUS=0 AND ACLIENT.AHEADOFFICEID=@ID";
                    }
                    else
                    {
                        //CLIENT
                        sql = "SELECT COUNT(*) FROM " +
                        " ACLIENTSERVICEREQUEST " +
                        " INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID) " +
                        " WHERE ACLIENTSERVICEREQUEST.ASTATUS=0 AND ACLIENTSERVICEREQUEST.ACLIENTID=@ID";
                    }

                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql);
                    cmd.AddInParameter("@ID", DbType.Guid, custID);

                    dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                    while (dr.Read())
                    {
                        object cnt = dr.GetValue(0);
                        //WARNING: not clear why but the count value for some reason is returned (these all have the same effect)
                        //sometimes as an int, and other times but not consistent as int64 using "as" does't throw an exception when 
                        //cast to an invalid type which is why this is done in this strange way but it works
                        _Count = Int64.Parse(cnt.ToString());
                    }


                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                }


            }

        }
        #endregion

    }
}
