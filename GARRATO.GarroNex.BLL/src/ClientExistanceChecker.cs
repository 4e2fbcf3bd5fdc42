/*
 * Checks through the CSLA data portal whether a client exists, looked up by name or by ID. Both
 * static entry points build a Criteria and run DataPortal_Fetch. That method uses the name when it
 * is non-empty and the ID otherwise, and sets mExists; a name lookup also stores the found client
 * ID in mClientID. The name-only overload returns the whole checker so the caller can read
 * mClientID, while the ID overload returns only the flag.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using GARRATO;
using System.Data.Common;
using CSLA;
using System.ComponentModel;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class ClientExistanceChecker : CSLA.ReadOnlyBase
    {
        //This is not genned so it can be sent to licence lease without all the other parts here like licence key and server email address etc
        #region " Common parts"
        private bool mExists;
        /// <summary>
        /// Set only by a name lookup; it stays Guid.Empty for an ID lookup.
        /// </summary>
        internal Guid mClientID;

        private ClientExistanceChecker() { }
        #endregion Common

        #region "Fetch"
        internal static ClientExistanceChecker ClientExists(string Name)
       {
                       
              // Guid.Empty is passed as the ID, so only the name decides the result.
              return (ClientExistanceChecker)CSLA.DataPortal.Fetch(new Criteria(Guid.Empty, Name));

      
        }
               
        /// <summary>
        /// ClientExists is only used by Lease server to check for name, not used in regular GarroNex calculations
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static bool ClientExists(Guid ID,string Name)
        {
            // A non-empty Name takes precedence in the fetch, so the ID is checked only when Name
            // is null or empty.
            return ((ClientExistanceChecker)CSLA.DataPortal.Fetch(new Criteria(ID, Name))).mExists;

        }

              

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            if (!string.IsNullOrEmpty(crit.Name))
            {

                string sSQL = string.Empty;
                // On Firebird both sides are upper-cased for a case-insensitive match; other
                // databases use plain equality under their own collation.
                if (DBUtil.DB.DBType == GARRATO.Data.DataBaseType.FireBird)
                {
                    sSQL = "SELECT AID FROM ACLIENT WHERE (Upper(ANAME) = Upper(@ANAME))";                    
                }
                else
                {
                    sSQL = "SELECT AID FROM ACLIENT WHERE (ANAME = @ANAME)";
                }


                GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(sSQL);

                // The name is bound as a parameter.
                cmd.AddInParameter("@ANAME", DbType.String, crit.Name);

                // ExecuteScalar yields one matching AID, so with duplicate names only one ID is
                // kept; a result that converts to Guid.Empty counts as not found.
                this.mClientID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmd));

                if (this.mClientID == Guid.Empty)
                {
                    this.mExists = false;
                }
                else
                {
                    this.mExists = true;
                }

                // Returning here stops the ID check below from overwriting the name result.
                return;
            }

            // The ID lookup selects the ID itself; a result converted to Guid.Empty is treated as
            // no such client.
            if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aClient WHERE (aID = @ID)", crit.ID)) == Guid.Empty)
            {
                this.mExists = false;
            }
            else
            {
                this.mExists = true;
            }


        }


        #endregion Fetch

        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public string Name;

            public Criteria(Guid _ID,string _Name)
            {
                this.ID = _ID;
                this.Name = _Name;
            }


        }

        #endregion Criteria


      
    }//eoc
   
}
