/*
 * Returns the serial number text of one stored part serial, looked up by its ID through the data
 * portal.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Fetches the serial number of one part serial record
	/// </summary>
	[Serializable()]
	public class PartSerialFetcher : ReadOnlyBase
	{
        private string mSerialNumber = "";

        private PartSerialFetcher()
        { }

        public string SerialNumber
        {
            get { return mSerialNumber; }
        }

        public static string GetSN(Guid PartSerialID)
        {
            // An empty ID returns an empty string without any database query.
            if (PartSerialID == Guid.Empty) return "";
            return ((PartSerialFetcher)DataPortal.Fetch(new Criteria(PartSerialID))).mSerialNumber;
        }

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // One scalar query by ID; DBUtil.ScalarToString turns the result into the stored
            // string.
            mSerialNumber = DBUtil.ScalarToString(DBUtil.GetScalarFromSQLString("SELECT aSerialNumber FROM aPartSerial WHERE aID=@ID", crit.ID));
        }
	}
}
