using System;
using CSLA;
using System.Data;
using System.ComponentModel;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Check the existance of a HeadOffice by the passed in name, or by ID if no name is given
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class HeadOfficeExistanceChecker : ReadOnlyBase
    {

        #region Local storage
        private bool mExists = false;
        internal Guid mHeadOfficeID = System.Guid.Empty;
        #endregion


        #region Constructors

        private HeadOfficeExistanceChecker() //prevent direct creation
        { /* require use of factory method */ }
        #endregion



        #region Factory Methods

        internal static HeadOfficeExistanceChecker HeadOfficeExists(string Name)
        {
            return (HeadOfficeExistanceChecker)DataPortal.Fetch(new Criteria(Guid.Empty, Name));
        }


        internal static bool HeadOfficeExists(System.Guid ID, string Name)
        {
            return ((HeadOfficeExistanceChecker)DataPortal.Fetch(new Criteria(ID, Name))).mExists;
        }

        #endregion

        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            //Data has been validated for user and data as much as possible before reaching this stage.


            HeadOfficeExistanceChecker.Criteria MyCriteria = (HeadOfficeExistanceChecker.Criteria)Criteria;


            if (!String.IsNullOrEmpty(MyCriteria.Name))
            {
                //try to find this HeadOffice by this name
                string strSQL = String.Empty;
                if (DBUtil.DB.DBType == GARRATO.Data.DataBaseType.FireBird)
                {
                    strSQL = @"SELECT AID FROM AHEADOFFICE WHERE (Upper(ANAME) = Upper(@ANAME))";
                }
                else
                {
                    strSQL = @"SELECT AID FROM AHEADOFFICE WHERE (ANAME = @ANAME)";
                }
                DBCommandWrapper CW = DBUtil.DB.GetSqlStringCommandWrapper(strSQL);
                CW.AddInParameter("@ANAME", DbType.String, MyCriteria.Name);

                this.mHeadOfficeID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(CW));
                if (mHeadOfficeID == Guid.Empty)
                {
                    this.mExists = false;
                }
                else
                {
                    this.mExists = true;
                }
            }
            else
            {
                //lookup by ID
                Guid CurrID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AID FROM AHEADOFFICE WHERE (AID = @ID)", MyCriteria.ID));
                if (CurrID == Guid.Empty)
                {
                    this.mExists = false;
                }
                else
                {
                    this.mExists = true;
                }
            }
        }



        /// <summary>
        /// Criteria used for retrieving a HeadOfficeExistanceChecker object
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public string Name;
            public Criteria(Guid _ID, string _Name)
            {
                ID = _ID;
                Name = _Name;
            }
        }
        #endregion
    }
}
