/*
 * Loads and saves the full set of certification definitions as one editable root list. GetItems
 * goes through DataPortal, which calls DataPortal_Fetch to fill the list from aUserCertification
 * sorted by name. DataPortal_Update writes every deleted and current item inside one transaction.
 */
using System;
using System.Data;
using System.Data.Common;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable]
	public class UserCertifications : BusinessCollectionBase
	{
		/// <summary>
		/// Holds no fields, so every fetch returns all rows.
		/// </summary>
		[Serializable]
		private class Criteria
		{
			public Criteria()
			{}
		}
		#region Business Properties and Methods
		#region Interface
		private UserCertifications()
		{
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}
		public String LocaleKey{get{return "UserCertification.Label.List";}}
		public UserCertification this[int Item]
		{
			get {return (UserCertification)List[Item];}
		}
		public void Remove(UserCertification obj){List.Remove(obj);}
		public void Remove(System.Guid ID) //Remove by ID
		{
			UserCertification lookup=null;
			foreach (UserCertification userCertification in List)
			{if (userCertification.ID==ID) {lookup=userCertification; break;}}
			if(null!=lookup){Remove(lookup);}
		}
		public UserCertification Add(){UserCertification child=UserCertification.NewItem(); List.Add(child); return child;}
		public void Add(UserCertification obj){List.Add(obj);}

		/// <summary>
		/// Backs the binding list's AddNew, creating the item the same way Add() does.
		/// </summary>
		protected override object OnAddNew()
		{ UserCertification child=UserCertification.NewItem();List.Add(child); return child; }

		public bool Contains(UserCertification obj)
		{ foreach (UserCertification userCertification in List){ if(userCertification.Equals(obj))return true;} return false;}
		public bool ContainsDeleted(UserCertification obj)
		{ foreach (UserCertification userCertification in deletedList){ if(userCertification.Equals(obj))return true;} return false;}
		#endregion //Interface
		#region Factory Methods
		public static UserCertifications GetItems(){UserCertifications list = new UserCertifications();return (UserCertifications)DataPortal.Fetch(new UserCertifications.Criteria());}
		#endregion //Factory Methods
		#region Data Access
		protected override void DataPortal_Fetch(object Criteria) 
		{
			Criteria crit=(Criteria)Criteria;
			SafeDataReader dr=null;
			try 
			{
 				// The reader is closed in the finally block even if reading a row throws.
 				dr= DBUtil.GetReaderFromSQLString("SELECT * FROM aUserCertification ORDER BY ANAME;");
				while (dr.Read()){List.Add(UserCertification.GetItem(dr));}
			}
			finally{if(null!=dr)dr.Close();}
		}
		protected override void DataPortal_Update() 
		{
			using(IDbConnection cn=DBUtil.DB.GetConnection())
			{
				// A failure in any item rolls back every change and rethrows; the using block
				// disposes the connection either way.
				cn.Open();IDbTransaction tr=cn.BeginTransaction();
				try 
				{
					// Deletes run before inserts and updates, all within the same transaction.
					foreach (UserCertification obj in deletedList)obj.Update(tr);
					deletedList.Clear();
					foreach (UserCertification obj in List)obj.Update(tr);
					tr.Commit();
				}
				catch{tr.Rollback();throw;}
			}
		}
		#endregion //Data Access
		#endregion //Business Properties and Methods
	}
}
