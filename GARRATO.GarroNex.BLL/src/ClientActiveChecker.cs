using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class ClientActiveChecker : CSLA.ReadOnlyBase
    {
        //This is not genned so it can be sent to licence lease. Don't want licence key in aynauser and it's DB values

        private bool mActive;

        private ClientActiveChecker() { }


        internal static bool ClientActive(Guid ID)
        {
            return ((ClientActiveChecker)CSLA.DataPortal.Fetch(new Criteria(ID))).mActive;
        }


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            mActive = DBUtil.ScalarToBool(DBUtil.GetScalarFromSQLString("SELECT aactive FROM aClient WHERE (aID = @ID)", crit.ID));


        }
        #region Criteria

        [Serializable()]
        private class Criteria
        {
            public Guid ID;

            public Criteria(Guid _ID)
            {
                this.ID = _ID;
            }


        }

        #endregion Criteria

    }//eoc
}
