using System;
using CSLA;
using CSLA.Data;
using System.Collections;
using GARRATO.Data;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Summary description for LoanItemPickList.
	/// </summary>
	[Serializable()]
	public class LoanItemPickList : ReadOnlyCollectionBase
	{
		#region Business Methods

		public LoanItemPickListInfo this[int Item] { get { return (LoanItemPickListInfo)List[Item]; } }
		public LoanItemPickListInfo this[System.Guid ItemID]
		{
			get
			{
				foreach (LoanItemPickListInfo e in this.List)
					if (e.mID == ItemID)
						return e;
				throw new ArgumentException("LoanItemPickList: ID not found:\r\n" + ItemID.ToString());
			}
		}
		public decimal RateValue(System.Guid ItemID, LoanItemRates rate)
		{
			if (ItemID == Guid.Empty)
				return 0;
			foreach (LoanItemPickListInfo e in this.List)
				if (e.mID == ItemID)
				{
					switch (rate)
					{
						case LoanItemRates.None:
							return 0;
						case LoanItemRates.Hours:
							return e.RateHour;
						case LoanItemRates.HalfDays:
							return e.RateHalfDay;
						case LoanItemRates.Days:
							return e.RateDay;
						case LoanItemRates.Weeks:
							return e.RateWeek;
						case LoanItemRates.Months:
							return e.RateMonth;
						case LoanItemRates.Years:
							return e.RateYear;
					}
				}
			return 0;
		}
		public bool Contains(LoanItemPickListInfo obj)
		{
			foreach (LoanItemPickListInfo e in this.List)
				if (e.Equals(obj))
					return true;
			return false;
		}

		#endregion

		protected LoanItemPickList() { }

		#region List and struct
		[Serializable()]
		public struct LoanItemPickListInfo
		{
			internal System.Guid mID;
			internal string mSerial;
			internal string mName;
			internal bool mActive;
			internal System.Guid mWorkorderItemLoanID;
			internal decimal mRateHour;
			internal decimal mRateHalfDay;
			internal decimal mRateDay;
			internal decimal mRateWeek;
			internal decimal mRateMonth;
			internal decimal mRateYear;
			internal System.Guid mRegionID;
			public Guid ID{
			get{ return mID;}
			}
			public String Serial{
			get{ return mSerial;}
			}
			public String Name{
			get{ return mName;}
			}
			public Boolean Active{
			get{ return mActive;}
			}
			public Guid WorkorderItemLoanID{
			get{ return mWorkorderItemLoanID;}
			}
			public Decimal RateHour{
			get{ return mRateHour;}
			}
			public Decimal RateHalfDay{
			get{ return mRateHalfDay;}
			}
			public Decimal RateDay{
			get{ return mRateDay;}
			}
			public Decimal RateWeek{
			get{ return mRateWeek;}
			}
			public Decimal RateMonth{
			get{ return mRateMonth;}
			}
			public Decimal RateYear{
			get{ return mRateYear;}
			}
			public Guid RegionID{
			get{ return mRegionID;}
			}
			public bool Equals(LoanItemPickListInfo obj)
			{
				return mID.Equals(obj.mID);
			}
		}
		#endregion

		#region Critiera
		[Serializable()]
		class Criteria
		{
			public System.Guid LoanItemID;
            public bool Regional;
			public System.Guid WorkOrderID;
			public string SearchTerm;
			public Criteria(System.Guid _LoanItemID, bool _Regional, System.Guid _WorkOrderID, string _searchTerm)
			{
				LoanItemID = _LoanItemID;
                Regional = _Regional;
				WorkOrderID = _WorkOrderID;
				SearchTerm = _searchTerm;
			}
		}
		#endregion

		#region Factory Methods

        /// <summary>
        /// Get a list of LoanItems based on the REGION criteria
        /// </summary>
        /// <param name="Regional"></param>
        /// <returns></returns>
        public static LoanItemPickList GetList(bool Regional)
        {
            return (LoanItemPickList)DataPortal.Fetch(new Criteria(System.Guid.Empty, Regional, System.Guid.Empty, string.Empty));
        }
        /// <summary>
        /// Get a list of Loanitems based on the ID of the object.
        /// it is inlcuded to get deleted loanitems for use on the workorders, availabilty checking later etc..
        /// </summary>
        /// <param name="LoanItemID"></param>
        /// <returns></returns>
		public static LoanItemPickList GetOneLoanItem(System.Guid LoanItemID)
		{
            //Note: this it to find inactive LoanItemS from existing workorders
            //that's why it IGNORES the region filter of regional list so it gets everything to make sure this 
            //is found properly - and it's only used for finding something specific that already exists from some kind of referral id
			return (LoanItemPickList)DataPortal.Fetch(new Criteria(LoanItemID, false, System.Guid.Empty, string.Empty));
		}
        /// <summary>
        /// Return list of LoanItems on a workorder
        /// </summary>
        /// <param name="WorkorderID"></param>
        /// <returns></returns>
        public static LoanItemPickList GetListSelectedOnWorkOrder(System.Guid WorkorderID)
        {
            //Note: this is to place LoanItems on a workorder for availability check and inclusion in PM calculation
            //that's why it IGNORES the REGION on the FILTERED LIST Because we want them all
            return (LoanItemPickList)DataPortal.Fetch(new Criteria(System.Guid.Empty, false, WorkorderID, string.Empty));
        }
        public static LoanItemPickList GetList(string searchTerm)
        {
            //Finds Loanitems based on searchterm, usually from an autocomplete search box
            return (LoanItemPickList)DataPortal.Fetch(new Criteria(System.Guid.Empty, false, System.Guid.Empty, searchTerm));
        }
        #endregion

		#region Data Access

		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				if (crit.WorkOrderID != System.Guid.Empty)
                    dr = DBUtil.GetReaderFromSQLString("SELECT ALOANITEM.*  FROM  AWORKORDERITEMLOAN  INNER JOIN AWORKORDERITEM ON (AWORKORDERITEMLOAN.AWORKORDERITEMID = AWORKORDERITEM.AID)  INNER JOIN ALOANITEM ON (AWORKORDERITEMLOAN.ALOANITEMID = ALOANITEM.AID)  WHERE AWORKORDERITEM.AWORKORDERID = @ID ", crit.WorkOrderID);
				else if (crit.LoanItemID != System.Guid.Empty)
					dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aLoanItem WHERE aLoanItem.aID=@ID", crit.LoanItemID);
                else
				{
					//search
					string serialWHERE = string.Empty;
					if (!String.IsNullOrEmpty(crit.SearchTerm))
					{
						string safeTerm = crit.SearchTerm.Replace("'", "''").ToLowerInvariant();
						serialWHERE = " WHERE (LOWER(ALOANITEM.ANAME) LIKE '%" + safeTerm + "%') OR (LOWER(ALOANITEM.ASERIAL) LIKE '%" + safeTerm + "%')";
					}
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aLoanItem " + serialWHERE);
				}

                //CHECK REGION FILTERING IF LOANITEMS ARE TO BE REGIONALIZED
                bool isInDefaultRegion=User.CurrentUserIsInDefaultRegion;
                Guid CurrentUserRegionID=User.CurrentUserRegionID;

                while (dr.Read())
                {
                    LoanItemPickListInfo e = new LoanItemPickListInfo();
                    e.mID = dr.GetGuid("aID");
                    e.mActive = dr.GetBoolean("AACTIVE");
                    e.mWorkorderItemLoanID = dr.GetGuid("aCurrentWorkorderItemLoan");
                    e.mSerial = dr.GetString("aSerial");
                    e.mName = dr.GetString("aName");
                    e.mRegionID = dr.GetGuid("aRegionID");
                    e.mRateHour = dr.GetDecimal("aRateHour");
                    e.mRateHalfDay = dr.GetDecimal("aRateHalfDay");
                    e.mRateDay = dr.GetDecimal("aRateDay");
                    e.mRateWeek = dr.GetDecimal("aRateWeek");
                    e.mRateMonth = dr.GetDecimal("aRateMonth");
                    e.mRateYear = dr.GetDecimal("aRateYear");
                    //Modify isactive according to region if source is 
                    //regional
                    if (crit.Regional)
                    {
                        //if user isn't in default region
                        //and this item isn't in the default region and isn't 
                        //in the users current region then invalidate it
                        if (!isInDefaultRegion && e.mRegionID != Region.DefaultRegionID && e.mRegionID != CurrentUserRegionID)
                        {
                            e.mActive = false;
                        }
                    }

                    base.InnerList.Add(e);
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
