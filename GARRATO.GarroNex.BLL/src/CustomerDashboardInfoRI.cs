using System;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Data.Common;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Data to be displayed on the customer dashboard (data is not within the CustomerDashBoard class because UltraGrid doesn't support passing it a non-ienumerable or idatareader with multiple properties so it's more managable this way
    /// CustomerDashBoard
    /// </summary>
    [Serializable()]
    public class CustomerDashboardInfoRI : CSLA.ReadOnlyBase
    {

        #region Constructor/Factory
        /// <summary>
        /// Constructor
        /// </summary>        
        private CustomerDashboardInfoRI() { }

        public long OpenServiceWOCount { get; private set; }

        public long OpenCSRCount { get; private set; }


        public static CustomerDashboardInfoRI Get()
        {
            //SECURITY CHECK: this functionality can only be used by a head office or client user!
            CustomerDashboardInfoRI cdclient = new CustomerDashboardInfoRI();
            UserTypes utype = User.CurrentUserType;
            if (utype != UserTypes.HeadOffice && utype != UserTypes.Client)
                throw new NotSupportedException("CustomerDashBoardList::Get-> Can only be called by a head office or client user type");


            bool isHeadOffice = User.CurrentUserType == UserTypes.HeadOffice;


            //ITEM 1 - OPEN CSR COUNT
            cdclient.OpenCSRCount = CustomerDashBoardClientServiceRequestCountRI.Get();

            //ITEM 2 - OPEN SERVICE WORKORDERS
            cdclient.OpenServiceWOCount = CustomerDashBoardOpenServiceWOCountRI.Get();

            return cdclient;
        }


        #endregion

    }
}
