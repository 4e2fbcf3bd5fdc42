using System;
using System.ComponentModel;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fetches just the client service request's name
    /// because we are only interested in the name
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    class ClientServiceRequestNameFetcher : ReadOnlyBase
    {
        //description of client and title
        private string description;

        //Constructor
        private ClientServiceRequestNameFetcher()
        {
            description = "";
        }

        //fetch description
        internal static string Description(Guid ID)
        {
            return ((ClientServiceRequestNameFetcher)DataPortal.Fetch(new Criteria(ID))).description;
        }


        //==========================================================
        //fetch    fetch    fetch    fetch    fetch    fetch fetch
        //==========================================================
        //criteria
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        /// <summary>
        /// used by objectspace to bring in this object
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader reader = null;
            try
            {
                reader = DBUtil.GetReaderFromSQLString(
                        "SELECT ACLIENTSERVICEREQUEST.ATITLE, ACLIENT.ANAME " +
                        "FROM  ACLIENTSERVICEREQUEST " +
                            "LEFT JOIN ACLIENT ON ( ACLIENT.AID = ACLIENTSERVICEREQUEST.ACLIENTID ) " +
                        "WHERE ACLIENTSERVICEREQUEST.AID= @ID"
                        , crit.ID);

                if (reader.Read())
                {
                    description = reader.GetString("ANAME") + " \"" + reader.GetString("ATITLE") + "\"";
                }
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }

        }//fetch

    }//eoc
}
