/*
 * Finds whether a service bank row already exists for a source root object and returns its AID, or
 * Guid.Empty when none does. GetBankID passes the object ID and type through DataPortal.Fetch, and
 * DataPortal_Fetch runs a parameterized query on aServiceBank to read the first matching AID.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class ServiceBankCheckAlreadyBanked : CSLA.ReadOnlyBase<ServiceBankCheckAlreadyBanked>
    {
        private Guid mBankID = System.Guid.Empty;
        private ServiceBankCheckAlreadyBanked() { /* require use of factory method */ }

        public Guid BankID
        {
            get
            {
                return mBankID;
            }
        }

        public static Guid GetBankID(Guid RootObjectID, RootObjectTypes RootObjectType)
        {
            // Callers get only the Guid, so Guid.Empty is how "not banked yet" is signalled.
            return DataPortal.Fetch<ServiceBankCheckAlreadyBanked>(new Criteria(RootObjectID, RootObjectType)).mBankID;
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT AID FROM aServiceBank WHERE (ASOURCEROOTOBJECTID = @ID AND ASOURCEROOTOBJECTTYPE = @RootObjectType) ");
            cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.RootObjectID);
            // The enum is cast to int but bound as Int16, so its values need to fit in 16 bits.
            cmd.AddInParameter("@RootObjectType", System.Data.DbType.Int16, (int)crit.RootObjectType);
            {

                SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                // Reset before reading so that no match reports Guid.Empty. If several rows match,
                // only the first one read is kept.
                mBankID = System.Guid.Empty;
                if (dr.Read())
                {
                    mBankID = dr.GetGuid("AID");
                }
                dr.Close();
            }

        }

        /// <summary>
        /// Serializable so the criteria can cross the data portal to wherever DataPortal_Fetch
        /// runs.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid RootObjectID;
            public RootObjectTypes RootObjectType;
            public Criteria(Guid _RootObjectID, RootObjectTypes _RootObjectType)
            {
                RootObjectID = _RootObjectID;
                RootObjectType = _RootObjectType;
            }
        }


    }
}
