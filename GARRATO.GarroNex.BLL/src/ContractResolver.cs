/*
 * Finds which contract applies to a client. ResolvedContract sends a Criteria holding the client
 * ID through DataPortal.Fetch, and DataPortal_Fetch reads the client's and its head office's
 * contract IDs and expiry dates in one query. The client's contract wins when it is set and
 * expires after the current working date. Otherwise the head office's contract is used under the
 * same test, and null is returned when neither qualifies or no client row is found.
 */
using System;
using System.ComponentModel;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Finds the contract in force for a client, either the client's own
    /// or that of its head office (read only object).
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class ContractResolver : ReadOnlyBase
    {
        #region private data

        private Contract mContract;
        #endregion

        #region Constructors

        private ContractResolver()
        {
            mContract = null;
        }

        #endregion

        #region Factory Methods

        internal static Contract ResolvedContract(Guid ID)
        {
            // In Lite mode no lookup is made and no contract applies.
            if (AyaBizUtils.Lite)
            {
                return null;
            }
            return ((ContractResolver)DataPortal.Fetch(new Criteria(ID))).mContract;
        }

        #endregion

        #region Data Access

        [Serializable()]
        private class Criteria
        {
            public Guid ID;

            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT ACLIENT.ACONTRACTID  AS CCID, AHEADOFFICE.ACONTRACTID AS HOCID, ACLIENT.ACONTRACTEXPIRES AS CCEXPIRES, AHEADOFFICE.ACONTRACTEXPIRES AS HOEXPIRES FROM ACLIENT LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  WHERE ACLIENT.AID= @ID", crit.ID);
                if (dr.Read())
                {
                    // SafeDataReader returns Guid.Empty and an empty SmartDate for NULL columns,
                    // so a client with no head office or no contract fails the tests below.
                    Guid ClientContractID = dr.GetGuid("CCID");
                    SmartDate ClientContractExpires = DBUtil.ToLocal(dr.GetSmartDate("CCEXPIRES"));
                    Guid HeadOfficeContractID = dr.GetGuid("HOCID");
                    SmartDate HeadOfficeContractExpires = DBUtil.ToLocal(dr.GetSmartDate("HOEXPIRES"));

                    //the client's own contract takes precedence if it hasn't expired
                    if (ClientContractID != Guid.Empty && !ClientContractExpires.IsEmpty && ClientContractExpires.Date > DBUtil.CurrentWorkingDateTime)
                    {
                        mContract = Contract.GetItemNoMRU(ClientContractID);
                        return;
                    }

                    // Reached only when the client test failed. Example: if the client contract
                    // expired yesterday and the head office contract expires next month, the head
                    // office contract is loaded.
                    if (HeadOfficeContractID != Guid.Empty && !HeadOfficeContractExpires.IsEmpty && HeadOfficeContractExpires.Date > DBUtil.CurrentWorkingDateTime)
                    {
                        mContract = Contract.GetItemNoMRU(HeadOfficeContractID);
                    }
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion
    }
}
