/*
 * Loads a read-only list of rate summaries and marks each rate selectable or not, based on the
 * user's region and an optional contract. Each static factory builds a Criteria and passes it to
 * DataPortal.Fetch, which calls DataPortal_Fetch. That method runs one joined query, which can be
 * narrowed to a single rate ID and to a name or account-number search. It turns each row into a
 * RatePickListInfo and collapses rows that repeat a rate ID, so each ID is kept once. The
 * indexers, the Contains overloads and DuplicateNames then read that list.
 */
using System;
using System.Collections;
using System.Data;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// List of rates
	/// </summary>
	[Serializable()]
	public class RatePickList : ReadOnlyCollectionBase
	{

		#region Methods

		protected RatePickList() { /* require use of factory method */ }





		public RatePickListInfo this[int Item]
		{
			get { return (RatePickListInfo)(List[Item]); }
		}
		/// <summary>
		/// Guid.Empty returns a default RatePickListInfo without searching: its ID is Guid.Empty,
		/// its strings are null and its flags are false. Any other ID is looked up with a linear
		/// scan, and an ID that is not in the list throws ArgumentException with the ID in the
		/// message.
		/// </summary>
		public RatePickListInfo this[Guid ItemID]
		{
			get
			{
				if (ItemID == Guid.Empty)
					return new RatePickList.RatePickListInfo();

				foreach (RatePickListInfo RatePickList in List)
				{
					if (RatePickList.mID == ItemID)
						return RatePickList;
				}

				throw new System.ArgumentException("RatePickList: ID not found:\r\n" + ItemID.ToString());
			}
		}
		#endregion

		#region Data Access

		/// <summary>
		/// Finds the presence of duplicate names in the db, used when swatching user before adding a record that has the uniquename flag set
		/// </summary>
		public List<string> DuplicateNames
		{
			get
			{
				List<string> names = new List<string>();
				List<string> compare = new List<string>();

				// A name is added each time it reappears after its first sighting, so the names A,
				// B, A, A yield A, A. The comparison is exact and case-sensitive, because
				// List.Contains uses default string equality.
				foreach (RatePickListInfo RatePickList in List)
				{
					if (compare.Contains(RatePickList.Name))
						names.Add(RatePickList.Name);
					else
						compare.Add(RatePickList.Name);
				}
				return names;
			}
		}
		/// <summary>
		/// Matches by ID only, because RatePickListInfo.Equals compares mID and ignores every other
		/// field.
		/// </summary>
		public bool Contains(RatePickListInfo obj)
		{
			foreach (RatePickListInfo c in List)
			{
				if (c.Equals(obj))
					return true;
			}
			return false;
		}
		public bool Contains(Guid ID)
		{
			foreach (RatePickListInfo c in List)
			{
				if (c.ID.Equals(ID))
					return true;
			}
			return false;
		}
        /// <summary>
        /// Uses no contract, so contract rates come back unselectable. Regional decides whether
        /// rates outside the user's region are marked inactive.
        /// </summary>
        public static RatePickList GetList(bool Regional)
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, false, Regional, Guid.Empty));
        }

        /// <summary>
        /// Selectability follows the contract's ContractRatesOnly setting. The region check never
        /// runs here because Regional is false.
        /// </summary>
        public static RatePickList GetListWithContract(Guid ContractID)
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(string.Empty, ContractID, false, false, Guid.Empty));
        }
        /// <summary>
        /// ForceAllActiveRates skips every contract rule and only removes repeated IDs. Regional is
        /// true, so rates outside the user's region still come back inactive and unselectable.
        /// </summary>
        public static RatePickList GetListAllActiveRates()
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, true, true, Guid.Empty));
        }
        /// <summary>
        /// Limits the query to one rate ID. No contract is passed, so a contract rate fetched this
        /// way is unselectable.
        /// </summary>
        public static RatePickList GetListOfOneSpecificRate(Guid RateID)
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, false, false, RateID));
        }


        public static RatePickList GetListForWorkorder(Guid WorkorderID)
        {
            return GetListForWorkorder(string.Empty, WorkorderID);
        }

        public static RatePickList GetListForWorkorder(string searchTerm, Guid WorkorderID)
        {
            Workorder w = Workorder.GetItemNoMRU(WorkorderID);
            // A workorder with no resolved contract gets the regional list. A workorder with a
            // contract gets that contract's list, in which the region check does not run.
            if (w.ContractResolved() == null)
            {//not under contract just get all active rates that are selectable
                return GetList(searchTerm, true);
            }
            else
            {
                return GetListWithContract(searchTerm, w.ContractIDResolved());
            }
        }

        public static RatePickList GetList(string searchTerm, bool Regional /*include rates from other regions?*/)
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(searchTerm, Guid.Empty, false, Regional, Guid.Empty));
        }

        public static RatePickList GetListWithContract(string searchTerm, Guid ContractID)
        {
            return (RatePickList)DataPortal.Fetch(new Criteria(searchTerm, ContractID, false, false, Guid.Empty));
        }

        /// <summary>
        /// Names come from every rate in the table, one entry per rate ID, and any name shared by
        /// two or more rates is reported.
        /// </summary>
        public static List<string> DuplicateNameCheck()
        {
            return GetList(false).DuplicateNames;
        }

        #endregion

        /// <summary>
        /// Carries the fetch options through the data portal. An empty ContractID means no
        /// contract, an empty SpecificRate means no single-rate filter, and a null or empty
        /// SearchTerm means no text filter.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            // Add members to take param objects for fetch on a record
            public Guid ContractID;
            public bool ForceAllActiveRates;
            public bool Regional;
            public Guid SpecificRate;
            public string SearchTerm;

            public Criteria(string _searchTerm, Guid _ContractID, bool _ForceAllActiveRates, bool _Regional, Guid _SpecificRate)
            {
                ContractID = _ContractID;
                ForceAllActiveRates = _ForceAllActiveRates;
                Regional = _Regional;
                SpecificRate = _SpecificRate;
                SearchTerm = _searchTerm;
            }
        }


        protected override void DataPortal_Fetch(object Criteria)
        {

            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                Contract c = null;
                // The contract is loaded once, before the loop, so its ContractRatesOnly flag can
                // be checked for every row. c stays null when no contract was requested.
                if (crit.ContractID != Guid.Empty)
                {
                    c = Contract.GetItemNoMRU(crit.ContractID);
                }

                //this is to track and remove duplicates when rates are in multiple client groups
                List<Guid> RateIDList = new List<Guid>();

                // The LEFT OUTER JOIN to aContractRate returns one row per matching contract link.
                // A rate tied to several contracts therefore appears several times with different
                // aContractID values, and a rate with no link appears once with a null
                // aContractID.
                string strSQL = @"SELECT aRate.aName, aContractRate.aContractID,  aRate.aID, aRate.AACTIVE, aRate.aCharge, aRate.aCost, aRate.aRegionID,  aRate.aRateType, aRate.aContractRate,aRate.aRateUnitChargeDescriptionID,  aRateUnitChargeDescription.aName AS aUnitName,  aRateUnitChargeDescription.aNamePlural AS aUnitNamePlural, ARATE.AACCOUNTNUMBER, ACLIENTGROUP.ANAME AS ACLIENTGROUPNAME, ARATE.ADESCRIPTION FROM aRate LEFT OUTER JOIN aRateUnitChargeDescription ON aRate.aRateUnitChargeDescriptionID = aRateUnitChargeDescription.aID LEFT OUTER JOIN aContractRate ON aRate.aID = aContractRate.aRateID LEFT OUTER JOIN aClientGroup ON aRate.aClientGroupID = aClientGroup.aID ";

                string strSearchTerm = string.Empty;

                //filter on rate name and account number
                if (!string.IsNullOrEmpty(crit.SearchTerm))
                {
                    strSearchTerm = " ((LOWER(aRate.aName) LIKE @NAMETERM) OR (LOWER(ARATE.AACCOUNTNUMBER) LIKE @ACCOUNTTERM))";
                    // The base query has no WHERE of its own, so the search clause starts with AND
                    // when the single-rate WHERE comes before it, and with WHERE otherwise.
                    if (crit.SpecificRate != Guid.Empty) strSearchTerm = " AND " + strSearchTerm;
                    else strSearchTerm = " WHERE " + strSearchTerm;
                }
                DBCommandWrapper cmd = null;
                if (crit.SpecificRate != Guid.Empty)
                {
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(strSQL + " WHERE (aRate.aID = @ID)" + strSearchTerm);
                    cmd.AddInParameter("@ID", DbType.Guid, crit.SpecificRate);
                }
                else
                {
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(strSQL + strSearchTerm);
                }
                if (!string.IsNullOrEmpty(crit.SearchTerm))
                {
                    // The term is lowercased and wrapped in %, and the columns are compared
                    // through LOWER(), which makes this a case-insensitive substring match. For
                    // example, the term Lab becomes %lab%.
                    cmd.AddInParameter("@NAMETERM", DbType.String, "%" + crit.SearchTerm.ToLower() + "%");
                    cmd.AddInParameter("@ACCOUNTTERM", DbType.String, "%" + crit.SearchTerm.ToLower() + "%");
                }
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));



                //Cache certain variables so we arent constantly pinging the user object to get them
                bool CurrentUserIsInDefaultRegion = User.CurrentUserIsInDefaultRegion;
                Guid CurrentUserRegionID = User.CurrentUserRegionID;

                while (dr.Read())
                {
                    RatePickListInfo i = new RatePickListInfo();
                    i.mID = dr.GetGuid("aID");
                    i.mName = dr.GetString("aName");
                    // aRateType is read as a 16-bit integer and cast directly to RateTypes.
                    i.mRateType = (RateTypes)dr.GetInt16("aRateType");
                    i.mActive = dr.GetBoolean("AACTIVE");

                    i.mCharge = dr.GetDecimal("aCharge");
                    i.mCost = dr.GetDecimal("aCost");

                    i.mUnitNamePlural = dr.GetString("aUnitNamePlural");
                    i.mUnitNameSingle = dr.GetString("aUnitName");
                    i.mIsContract = dr.GetBoolean("aContractRate");
                    i.mRateUnitChargeDescriptionID = dr.GetGuid("aRateUnitChargeDescriptionID");
                    i.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                    i.mDescription = dr.GetString("ADESCRIPTION");
                    i.mRegionID = dr.GetGuid("aRegionID");
                    i.mClientGroupName = dr.GetString("ACLIENTGROUPNAME");
                    //Region filter if this is a regional ratelist and if this rate isn't in user's region then disable it
                    if (crit.Regional && (!CurrentUserIsInDefaultRegion && i.mRegionID != Region.DefaultRegionID && i.mRegionID != CurrentUserRegionID))
                    {
                        // With Regional set, a user outside the default region sees rates from
                        // other regions as inactive. Rates in the default region or in the user's
                        // own region keep their stored active flag, and so does every rate for a
                        // user in the default region.
                        i.mActive = false;
                    }
                    // Selectable starts from the active flag after the region check, so an
                    // inactive rate is never selectable. The contract rules below can only clear
                    // the flag, never set it.
                    i.mSelectable = i.mActive;

                    // In this mode the first row seen for each rate ID is kept, and later rows for
                    // the same ID are dropped.
                    if (crit.ForceAllActiveRates)
                    {
                        if (!RateIDList.Contains(i.ID))
                        {
                            InnerList.Add(i);
                            RateIDList.Add(i.ID);
                        }
                    }
                    else
                    {
                        // When no contract was requested, c is null and every contract rate is
                        // made unselectable in the final else branch.
                        if (c != null)
                        {
                            // With ContractRatesOnly set, only rows linked to this exact contract
                            // stay selectable. Without it, plain rates keep their flag, and
                            // contract rates stay selectable only on rows linked to this contract.
                            if (c != null && c.ContractRatesOnly)
                            {
                                if (!i.mIsContract)
                                    i.mSelectable = false;
                                else
                                {
                                    //has to match the contract
                                    if (dr.GetGuid("aContractID") != crit.ContractID)
                                        i.mSelectable = false;
                                }
                            }
                            else
                            {
                                //Not contract rates only contract
                                if (i.mIsContract && (dr.GetGuid("aContractID") != crit.ContractID))
                                    i.mSelectable = false;
                            }
                        }
                        else
                        {
                            //no contract this object
                            if (i.mIsContract)
                                i.mSelectable = false;
                        }

                        // A rate that arrives in several rows can differ in selectability from row
                        // to row, and a selectable row replaces the entry kept so far. For
                        // example, for a rate linked to contracts A and B, fetched for B without
                        // ContractRatesOnly: the A row is added unselectable, then the B row
                        // removes it and is added selectable, which moves the rate to the end of
                        // the list.
                        if (RateIDList.Contains(i.ID) && i.Selectable)
                        {
                            int index = -1;
                            foreach (RatePickListInfo rpl in InnerList)
                            {
                                if (rpl.ID == i.ID)
                                {
                                    index = InnerList.IndexOf(rpl);
                                    break;
                                }
                            }
                            if (index != -1)
                            {
                                InnerList.RemoveAt(index);
                                RateIDList.Remove(i.ID);
                            }
                        }



                        // A repeated ID reaches this point still in the list only when its new row
                        // is unselectable, so that row is dropped and never overrides the entry
                        // kept earlier.
                        if (!RateIDList.Contains(i.ID))
                        {
                            InnerList.Add(i);
                            RateIDList.Add(i.ID);
                        }
                    }
                }
            }
            finally
            {
                // The reader is closed on every exit, including when the query or a row conversion
                // throws. It is still null if ExecuteReader failed.
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }
        /// <summary>
        /// Holds one rate row as a value type. Its fields are internal, so code in this assembly
        /// such as DataPortal_Fetch fills them, while outside callers see only the read-only
        /// properties.
        /// </summary>
        [Serializable()]
        public struct RatePickListInfo
        {
            internal Guid mID;
            internal string mName;
            internal bool mActive;
            internal RateTypes mRateType;
            internal decimal mCharge;
            internal decimal mCost;
            internal bool mSelectable;
            internal string mUnitNameSingle;
            internal string mUnitNamePlural;
            internal Guid mRateUnitChargeDescriptionID;
            internal string mAccountNumber;
            internal bool mIsContract;
            internal string mDescription;
            internal Guid mRegionID;
            internal string mClientGroupName;

            public string AccountNumber
            {
                get { return mAccountNumber; }
            }

            public string UnitNameSingle
            {
                get { return mUnitNameSingle; }
            }

            public string UnitNamePlural
            {
                get { return mUnitNamePlural; }
            }
            public Guid ID
            {
                get { return mID; }
            }

            public string Name
            {
                get { return mName; }
            }

            public RateTypes RateType
            {
                get { return mRateType; }
            }

            public bool Active
            {
                get { return mActive; }
            }

            public decimal Charge
            {
                get { return mCharge; }
            }

            public decimal Cost
            {
                get { return mCost; }
            }

            public bool Selectable
            {
                get { return mSelectable; }
            }
            public bool IsContract
            {
                get { return mIsContract; }
            }
            public Guid RateUnitChargeDescriptionID
            {
                get { return mRateUnitChargeDescriptionID; }
            }
            public string Description
            {
                get { return mDescription; }
            }
            public Guid RegionID
            {
                get { return mRegionID; }
            }
            public string ClientGroupName
            {
                get { return mClientGroupName; }
            }


            /// <summary>
            /// Compares IDs only, so two entries for the same rate that differ in selectability
            /// count as equal. The compiler picks this overload over object.Equals whenever the
            /// argument is typed as RatePickListInfo.
            /// </summary>
            public bool Equals(RatePickListInfo obj)
            {
                return mID.Equals(obj.mID);
            }
        }
    }
}
