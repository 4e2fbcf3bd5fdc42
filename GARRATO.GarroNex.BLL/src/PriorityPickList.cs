using System;
using System.Collections;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Data.Common;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Priority picklist
    /// </summary>
    [Serializable()]
    public class PriorityPickList : ReadOnlyCollectionBase
    {
        
        /// <summary>
        /// In memory structure for picklist
        /// </summary>
        [Serializable()]
        public struct PriorityPickListInfo
        {

            internal System.Guid mID;
            internal string mName;
            internal Int32 mARGB;
            internal Boolean mActive;

            public Guid ID { get { return mID; } }

            public string Name { get { return mName; } }

            public Int32 Color { get { return mARGB; } }

            public Boolean Active { get { return mActive; } }


            /// <summary>
            /// Equals override for this "struct"
            /// </summary>
            /// <param name="obj"></param>
            /// <returns></returns>
            public bool Equals(PriorityPickListInfo obj)
            {
                return (this.mID.Equals(obj.mID));
            }
        }

        #region "Class criteria"
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }
        #endregion

        #region "base overrides"

        /// <summary>
        /// Get list item
        /// </summary>
        /// <param name="Item">index by int</param>
        /// <value></value>
        /// <returns></returns>
        public PriorityPickListInfo this[int Item]
        {
            get
            {
                return (PriorityPickListInfo)this.List[Item];
            }
        }
        /// <summary>
        /// Get list item
        /// </summary>
        /// <param name="ItemID">index by guid</param>
        /// <returns></returns>
        /// <remarks></remarks>
        public PriorityPickListInfo this[System.Guid ItemID]
        {
            get
            {
                foreach (PriorityPickListInfo item in this.List)
                {
                    if (item.mID == ItemID)
                    {
                        return item;
                    }
                }
                //didn't find it - raise an exception:	
                throw new ArgumentException("PriorityPickList: PriorityID not found:\r\n" + ItemID.ToString());
            }
        }
        /// <summary>
        /// Protected constructor
        /// </summary>
        protected PriorityPickList()
        {
            //Called via CSLA
        }
        /// <summary>
        /// Check for membership
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool Contains(PriorityPickListInfo obj)
        {
            foreach (PriorityPickListInfo item in List)
            {
                if (item.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        #endregion


        /// <summary>
        /// Get a list of Priority
        /// </summary>
        /// <returns></returns>
        public static PriorityPickList GetList()
        {
            return (PriorityPickList)DataPortal.Fetch(new Criteria());
        }


        /// <summary>
        /// Return List of Duplicate Names in Priority
        /// </summary>
        /// <returns>List</returns>
        /// <remarks></remarks>
        public static List<string> DuplicateNameCheck()
        {
            var objList = PriorityPickList.GetList();
            return objList.DuplicateNames;
        }

        /// <summary>
        /// Duplicate name list from picklist
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        public List<string> DuplicateNames
        {
            get
            {
                List<string> retList = new List<string>();
                List<string> NamesChecked = new List<string>();
                foreach (PriorityPickListInfo item in List)
                {
                    if (NamesChecked.Contains(item.Name))
                    {
                        retList.Add(item.Name);
                    }
                    else
                    {
                        NamesChecked.Add(item.Name);
                    }
                }
                return retList;
            }
        }

        /// <summary>
        /// Data portal fetch override
        /// </summary>
        /// <param name="Criteria"></param>
        /// <remarks></remarks>
        protected override void DataPortal_Fetch(object Criteria)
        {

            SafeDataReader dr = null;
            try
            {

                dr = DBUtil.GetReaderFromSQLString("SELECT aID, aName, AARGB, AACTIVE FROM aPriority");
                while (dr.Read())
                {
                    PriorityPickListInfo NewObj = new PriorityPickListInfo();
                    NewObj.mID = dr.GetGuid("aID");
                    NewObj.mName = dr.GetString("aName");
                    NewObj.mARGB = dr.GetInt32("AARGB");
                    NewObj.mActive = dr.GetBoolean("AACTIVE");
                    InnerList.Add(NewObj);

                }
            }
            finally
            {
                if ((dr != null))
                {
                    dr.Close();
                }
            }
        }
    }
}
