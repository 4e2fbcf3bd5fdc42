/*
 * Holds a read-only list of tax codes loaded through the data portal. GetList with no argument
 * keeps every code, while GetList with IDs keeps active codes plus the inactive ones listed, so
 * codes already in use still show. DataPortal_Fetch always reads the whole table sorted by name
 * and filters in memory. The indexers find an entry by position, ID or name, and an unknown ID or
 * name throws ArgumentException.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read only list of tax codes
    /// </summary>
    [Serializable()]
    public class TaxCodeList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// One row copied by value; the fields are internal so only this assembly's fetch fills
        /// them.
        /// </summary>
        [Serializable()]
        public struct TaxCodeListInfo
        {
            internal Guid mID;
            internal string mName;
            internal bool mActive;
            internal decimal mTaxA;
            internal decimal mTaxB;
            internal bool mTaxAExempt;
            internal bool mTaxBExempt;
            internal bool mTaxOnTax;

            public Guid ID { get { return mID; } }
            public string Name { get { return mName; } }
            public bool Active { get { return mActive; } }
            public decimal TaxA { get { return mTaxA; } }
            public decimal TaxB { get { return mTaxB; } }
            public bool TaxAExempt { get { return mTaxAExempt; } }
            public bool TaxBExempt { get { return mTaxBExempt; } }
            public bool TaxOnTax { get { return mTaxOnTax; } }

            /// <summary>
            /// Equality is by ID alone; Contains relies on this.
            /// </summary>
            public bool Equals(TaxCodeListInfo obj)
            {
                return mID.Equals(obj.mID);
            }
        }

        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// A null Include turns filtering off; a non-null list keeps only active codes plus the
            /// listed IDs.
            /// </summary>
            public List<Guid> Include;
            public Criteria(List<Guid> include)
            {
                Include = include;
            }
        }

        protected TaxCodeList()
        {
            AllowFind = true;
        }

        public TaxCodeListInfo this[int Item]
        {
            get { return (TaxCodeListInfo)List[Item]; }
        }

        public TaxCodeListInfo this[Guid ItemID]
        {
            get
            {
                foreach (TaxCodeListInfo item in List)
                {
                    if (item.mID == ItemID)
                        return item;
                }
                throw new ArgumentException("TaxCodeList: TaxCodeID not found:\r\n" + ItemID.ToString());
            }
        }

        /// <summary>
        /// The name must match exactly, including case; if names repeat, the first in name order
        /// wins.
        /// </summary>
        public TaxCodeListInfo this[string Name]
        {
            get
            {
                foreach (TaxCodeListInfo item in List)
                {
                    if (item.mName == Name)
                        return item;
                }
                throw new ArgumentException("TaxCodeList: TaxCode name not found:\r\n" + Name);
            }
        }

        public bool Contains(TaxCodeListInfo obj)
        {
            foreach (TaxCodeListInfo item in List)
            {
                if (item.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// All tax codes
        /// </summary>
        public static TaxCodeList GetList()
        {
            // A null ID list means no filtering, so inactive codes are included too.
            return (TaxCodeList)DataPortal.Fetch(new Criteria(null));
        }

        /// <summary>
        /// Active tax codes plus the ones whose IDs are given (inactive codes already in use)
        /// </summary>
        public static TaxCodeList GetList(List<Guid> IncludeIDs)
        {
            return (TaxCodeList)DataPortal.Fetch(new Criteria(IncludeIDs));
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // The whole table is read each time; the choice of rows is made in the loop below.
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aTaxCode ORDER BY aName"))
            {
                while (dr.Read())
                {
                    TaxCodeListInfo info = new TaxCodeListInfo();
                    info.mID = dr.GetGuid("aID");
                    info.mName = dr.GetString("aName");
                    info.mActive = dr.GetBoolean("aActive");
                    info.mTaxA = dr.GetDecimal("aTaxA");
                    info.mTaxB = dr.GetDecimal("aTaxB");
                    info.mTaxAExempt = dr.GetBoolean("aTaxAExempt");
                    info.mTaxBExempt = dr.GetBoolean("aTaxBExempt");
                    info.mTaxOnTax = dr.GetBoolean("aTaxOnTax");
                    // Suppose a code is inactive: it is kept only if Include is null or holds its
                    // ID, so an empty Include list gives active codes only.
                    if (crit.Include == null || info.mActive || crit.Include.Contains(info.mID))
                        InnerList.Add(info);
                }
            }
        }
    }
}
