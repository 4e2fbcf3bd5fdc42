using System;
using System.ComponentModel; 
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class PartHasSerialNumbers : CSLA.ReadOnlyBase
    {
        private bool mBoolValue;

        // Force creation through factory method
        private PartHasSerialNumbers()
        {
        }

        #region Factory Methods

        [Serializable()]
        private class Criteria
        {
            public Guid ID;

            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        //This is a Get? because it is static
        //No right check since this is only returning a boolean and called by DAL
        public static bool GetItem(Guid ID)
        {
            return ((PartHasSerialNumbers)DataPortal.Fetch(new Criteria(ID))).mBoolValue;
        }
        #endregion

        #region Data Access

        //By not having attribute RunLocal this method is only called in the DAL
        //and is skipped in stub client
        //  unless none of the objects did something to disallow this (which they generally would do, when creating on the stub)
        //  or they decided to name it with the Attribute to handle both sides a la Aya 4.x style
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            mBoolValue = false;
            try
            {
                //NOTE - Use top 1 to return the first serial number we find
                //this is to avoid doing a query on aPart where partChecksSerialNumbers==true
                //which would require two queries (one in old aya to check if it's true and ANOTHER to get serial numbers)
                //Doing it this way basically returns the setting for the part
                //if a part had serial numbers turned off then they wouldn't exist and (by database design) we wouldn't have run this
                dr = DBUtil.GetReaderFromSQLString("SELECT TOP 1 APARTSERIAL.APARTID FROM APARTSERIAL WHERE (APARTSERIAL.APARTID = @ID)",crit.ID);
				if(dr.Read())
					mBoolValue=true;
            }
            finally
            {
                //Close the reader if still open, can other wise result in exceptions
                dr.Close();
                //No need to do anything with connection since DBUtil does it's own Open/CloseConnection as needed
            }
        }
        #endregion
    }
}
