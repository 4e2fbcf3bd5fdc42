using System;
using System.ComponentModel;


namespace GARRATO.GarroNex.BLL
{
    #region DBDtPfc

    /// <summary>
    /// Build ID check class
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class DBDtPfc : CSLA.ReadOnlyBase
    {
        #region Private Fields
        private bool _Ok = false;
        #endregion

        #region Constructors

        private DBDtPfc()
        { /* Prevent direct creation */ }
        #endregion



        #region Factory Methods

        /// <summary>
        ///     Checks DB for dev traces
        /// </summary>
        /// <returns>true if none of the checked dates lie in the future</returns>
        internal static bool CheckIt()
        {

            return ((DBDtPfc)CSLA.DataPortal.Fetch(new Criteria())
                )._Ok;
        }

        #endregion

        #region Data Access
        /// <summary>
        /// Criteria used for retrieving a DBDtPfc object
        /// </summary>
        [Serializable()]
        private class Criteria
        {

            public Criteria()
            { }
        }
        /// <summary>
        /// checks db for dev traces 
        /// </summary>
        /// <param name="Criteria"></param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            DateTime C = System.DateTime.UtcNow.AddHours(26);//Adding some hours to make sure it works regardless of server timezone



            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-$*4*#!!#3", "false")))) > C)
            {
                return;
            }
            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-% (%#!", "false")))) > C)
            {
                return;
            }
            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-0)/$""'", "false")))) > C)
            {
                return;
            }
            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-#$45", "false")))) > C)
            {
                return;
            }
            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-#$45?67/  ", "false")))) > C)
            {
                return;
            }
            if (DBUtil.ScalarToDate(DBUtil.DB.ExecuteScalar(DBUtil.GetCommandFromSQL(AyaBizUtils.Ec(@"5$ 6&2A!2=N !<!/'%6!OA*!*+A-&+/5", "false")))) > C)
            {
                return;
            }


            _Ok = true;
        }
    }
    #endregion
    #endregion
}
