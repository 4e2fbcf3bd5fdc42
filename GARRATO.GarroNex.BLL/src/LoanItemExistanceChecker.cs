/*
 * Read-only helper behind LoanItem.Exists. It runs one scalar query through the data portal and
 * reports whether a matching aLoanItem row was found; a non-empty serial is matched on aSerial
 * with the ID ignored, and otherwise the lookup is by aID.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Security;
using System.Data;
using DBUtil = GARRATO.GarroNex.BLL.DBUtil;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// 
	/// </summary>
	[Serializable()]
	[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)] 
	internal class LoanItemExistanceChecker : ReadOnlyBase
	{
		#region Business Methods
		private bool mExists;

		private LoanItemExistanceChecker()
		{  //require use of factory methods
		}
		#endregion

		#region Factory Methods

		/// <summary>
		/// 
		/// </summary>
		internal static bool LoanItemExists(Guid ID, string SerialNumber)
		{
			// Each call does a fresh portal fetch and returns only the flag, discarding the
			// checker object.
			return ((LoanItemExistanceChecker)DataPortal.Fetch(new Criteria(ID, SerialNumber))).mExists;
		}
		#endregion

		#region Data Access Portal

		[Serializable()]
		private class Criteria
		{
            public Guid ID;
			public string SerialNumber;

			public Criteria(Guid _ID, string _SerialNumber)
			{
                ID = _ID;
				SerialNumber = _SerialNumber;
			}
		}

		/// <summary>
		/// 
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			// A null or empty serial falls through to the ID lookup. Any row with a matching
			// serial counts, whichever item it belongs to.
			if (!string.IsNullOrEmpty(crit.SerialNumber))
			{
				DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aID FROM aLoanItem WHERE (aSerial = @SERIAL)");
				cmd.AddInParameter("@SERIAL", DbType.String, crit.SerialNumber);
				Guid UniqueID = DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmd));
				// new Guid() equals Guid.Empty, so a scalar that converts to the empty GUID means
				// not found.
				if (UniqueID == new Guid())
					mExists = false;
				else
					mExists = true;
			}
			else
			{
                if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aLoanItem WHERE (aID = @ID)", crit.ID)) == new Guid())
					mExists = false;
				else
					mExists = true;
			}
		}
		#endregion
	}
}
