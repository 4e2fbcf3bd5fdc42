// Written from its callers (GarroNex Util/Form1, ASP Util/maingrid): the child list of a user's last grid views
// (UIUserGridLastView), fetched per user and saved through the items' own Update.
using GARRATO.Data;
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class UIUserGridLastViews : CSLA.BusinessCollectionBase
	{

		#region  Business Properties and Methods 

		public UIUserGridLastView this[int Item]
		{
			get
			{
				return (UIUserGridLastView)List[Item];
			}
		}

		/// <summary>
		/// The view of the grid named; a new (empty) one is added when the user has none yet
		/// </summary>
		public UIUserGridLastView this[string GridKey]
		{
			get
			{
				foreach (UIUserGridLastView o in List)
				{
					if(o.GridKey == GridKey)
						return o;
				}
				UIUserGridLastView n=UIUserGridLastView.NewItem(GridKey);
				List.Add(n);
				return n;
			}
		}

		public bool Contains(string GridKey)
		{
			foreach (UIUserGridLastView o in List)
			{
				if(o.GridKey == GridKey)
					return true;
			}
			return false;
		}

		#endregion

		#region Factory Methods

		public static UIUserGridLastViews GetItems(Guid UserID)
		{
			return (UIUserGridLastViews)DataPortal.Fetch(new Criteria(UserID));
		}

		private UIUserGridLastViews()
		{	/* require use of factory methods */
			AllowSort=false;
			AllowFind=true;
			AllowEdit=true;
			AllowNew=true;
			AllowRemove=true;
		}

		#endregion

		#region Criteria 

		[Serializable()]
		private class Criteria
		{
			public Guid UserID;

			public Criteria(Guid _UserID)
			{
				UserID=_UserID;
			}
		}

		#endregion

		#region Data Access

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria) Criteria;

			SafeDataReader dr=null;
			try
			{
				DBCommandWrapper dbWrapper = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aUIUserGridLastView WHERE aUserID=@UserID");
				dbWrapper.AddInParameter("@UserID", DbType.Guid,crit.UserID);

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbWrapper));
				while(dr.Read())
				{
					List.Add(UIUserGridLastView.GetItem(dr));
				}
			}
			finally
			{
				if(dr!=null)
					dr.Close();
			}
		}

		protected override void DataPortal_Update()
		{
			using(System.Data.IDbConnection cn=DBUtil.DB.GetConnection())
			{
				cn.Open();	
				System.Data.IDbTransaction tr= cn.BeginTransaction();
				try
				{
					foreach(UIUserGridLastView o in deletedList)
						o.Update(tr);
					deletedList.Clear();
					foreach(UIUserGridLastView o in List)
						o.Update(tr);
					tr.Commit();
				}
				catch
				{
					tr.Rollback();
					throw;
				}
			}
		}

		#endregion

	}
}
