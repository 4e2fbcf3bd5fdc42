/*
 * Looks up a quote's number, its workorder's template description and the client name for a Guid
 * that may be either a workorder quote ID or a workorder ID. GetItem sends the ID through
 * CSLA.DataPortal.Fetch to DataPortal_Fetch, which first matches it as a quote ID and, only if no
 * row comes back, matches it as the quote's workorder ID. If neither query returns a row, the
 * properties keep their initial values.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class WorkorderQuoteDescriptionFetcher : CSLA.ReadOnlyBase
    {

        #region fields

        /// <summary>
        /// Initialised so the properties return these values when no row matches.
        /// </summary>
        private String mWorkorderNumber = "";
        private String mClientName = "";
        private String mTemplateDescription = "";



        #endregion

        #region Constructor

        private WorkorderQuoteDescriptionFetcher()
        {

        }
        #endregion

        #region Properties

        /// <summary>
        /// Holds the quote number as text, read from aQuoteNumber, not a workorder number.
        /// </summary>
        public String WorkorderNumber
        {
            get
            {
                return mWorkorderNumber;
            }
        }
        public String ClientName
        {
            get
            {
                return mClientName;
            }
        }
        public String TemplateDescription
        {
            get
            {
                return mTemplateDescription;
            }
        }
        #endregion

        #region Business Methods

        public static WorkorderQuoteDescriptionFetcher GetItem(Guid ID)
        {
            var r = (WorkorderQuoteDescriptionFetcher)CSLA.DataPortal.Fetch(new Criteria(ID));
            return r;
        }


        #endregion

        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Guid ID;

            public Criteria(Guid _ID)
            {
                ID = _ID;
            }


        }

        #endregion

        #region DataPortal_Fetch

        protected override void DataPortal_Fetch(object Criteria)
        {
            // Set only when the quote-ID query returns a row; it decides whether the workorder-ID
            // query runs.
            bool gotIt = false;
            //first see if it's a quote id passed in, if none found, try again on workorder id
            Criteria crit = (Criteria)Criteria;
            CSLA.Data.SafeDataReader dr = null;
            dr = DBUtil.GetReaderFromSQLString(@"SELECT aWorkorderQuote.aQuoteNumber, aWorkorder.ATemplateDescription, aClient.aName AS CLIENTNAME FROM aWorkorder LEFT OUTER JOIN aWorkorderQuote ON aWorkorder.aID = aWorkorderQuote.aWorkorderID LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID WHERE aWorkorderQuote.aID=@ID", crit.ID);
            if (dr.Read())
            {
                gotIt = true;
                mClientName = dr.GetString("CLIENTNAME");
                mWorkorderNumber = dr.GetInt32("aQuoteNumber").ToString();
                mTemplateDescription = dr.GetString("atemplatedescription");
            }
            if (dr != null)
                dr.Close();

            // Second attempt: treats the same ID as aWorkorderQuote.aWorkorderID and fills the
            // fields from the first matching row.
            if (!gotIt)
            {
                //try as workorder id
                dr = DBUtil.GetReaderFromSQLString(@"SELECT aWorkorderQuote.aQuoteNumber, aWorkorder.ATemplateDescription, aClient.aName AS CLIENTNAME FROM aWorkorder LEFT OUTER JOIN aWorkorderQuote ON aWorkorder.aID = aWorkorderQuote.aWorkorderID LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID WHERE aWorkorderQuote.AWORKORDERID=@ID", crit.ID);
                if (dr.Read())
                {
                    mClientName = dr.GetString("CLIENTNAME");
                    mWorkorderNumber = dr.GetInt32("aQuoteNumber").ToString();
                    mTemplateDescription = dr.GetString("atemplatedescription");
                }
                if (dr != null)
                    dr.Close();
            }

        }
        #endregion
    }
}
