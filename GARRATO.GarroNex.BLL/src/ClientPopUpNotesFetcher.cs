/*
 * Returns one client's pop-up notes text through the data portal. GetNotes wraps the ID in a
 * criteria object, and DataPortal_Fetch reads that client's notes column with a single scalar
 * query. Only the resulting string reaches the caller, not the fetcher object.
 */
using System;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fetches a client's pop up notes (shown when a work order for the client is opened)
    /// </summary>
    [Serializable()]
    public class ClientPopUpNotesFetcher : ReadOnlyBase
    {
        private string mNotes = "";

        private ClientPopUpNotesFetcher()
        { }

        public static string GetNotes(Guid ClientID)
        {
            return ((ClientPopUpNotesFetcher)DataPortal.Fetch(new Criteria(ClientID))).mNotes;
        }

        [Serializable()]
        private class Criteria
        {
            public Guid ClientID;
            public Criteria(Guid _ClientID)
            {
                ClientID = _ClientID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            mNotes = DBUtil.ScalarToString(DBUtil.GetScalarFromSQLString("SELECT aPopUpNotes FROM aClient WHERE aID=@ID", ((Criteria)Criteria).ClientID));
        }
    }
}
