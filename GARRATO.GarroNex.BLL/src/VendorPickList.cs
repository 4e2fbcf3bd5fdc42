using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using CSLA.Security;
using System.Security.Principal;
using CSLA;
using CSLA.Validation;
using CSLA.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// List of vendors which can be filtered by vendor type
    /// </summary>
    [Serializable()]
    public class VendorPickList : ReadOnlyCollectionBase
    {
        public VendorPickListInfo this[int Item]
        {
            get { return (VendorPickListInfo)List[Item]; }
        }


        #region Factory Methods
        protected VendorPickList() { }


        /// <summary>
        ///  Returns a read-only list of vendors
        /// </summary>
        public static VendorPickList GetList()
        {
            return (VendorPickList)DataPortal.Fetch(new Criteria(VendorTypes.All));
        }

        /// <summary>
        ///  Returns a read-only list of vendors by type
        /// </summary>
        public static VendorPickList GetList(VendorTypes type)
        {
            return (VendorPickList)DataPortal.Fetch(new Criteria(type)); ;
        }


        /// <summary>
        /// Returns a list of any vendor names that have more than one occurance
        /// if any duplicate names exist the operation is invalid
        /// </summary>
        public static List<string> DuplicateNameCheck()
        {
            VendorPickList theList = VendorPickList.GetList();
            return theList.DuplicateNames;
        }

        #endregion

        #region common

        //NOTE: THIS SINGLE ELEMENT IS WHAT DIVIDES THIS FROM SIMPLELIST!
        [Serializable()]
        public struct VendorPickListInfo
        {
            internal Guid mID;
            public Guid ID
            {
                get
                {
                    return this.mID;
                }
            }

            internal string mName;
            public string Name
            {
                get
                {
                    return this.mName;
                }
            }

            internal bool mActive;
            public bool Active
            {
                get
                {
                    return this.mActive;
                }
            }

            internal VendorTypes mVendorType;
            public VendorTypes VendorType
            {
                get
                {
                    return this.mVendorType;
                }
            }




            /// <summary>
            /// Check if struct elements are different than another instance of the struct based on object ID's
            /// </summary>
            /// <param name="obj"></param>
            /// <returns></returns>
            public bool Equals(VendorPickListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }





        }
        #endregion

        //NOTE: THIS criteria object is customized for this list and includes the conditional fetch parameters
        [Serializable()]
        private class Criteria
        {
            public VendorTypes Type;

            public Criteria(VendorTypes _Type
                )
            {
                this.Type = _Type;

            }
        }




        /// <summary>
        /// Checks for membership by comparing ID's
        /// </summary>
        public bool Contains(VendorPickListInfo obj)
        {
            foreach (VendorPickListInfo o in this)
            {
                if (o.Equals(obj))
                    return true;
            }
            return false;
        }


        public bool Contains(Guid ID)
        {
            foreach (VendorPickListInfo o in this)
            {
                if (o.ID.Equals(ID))
                    return true;
            }
            return false;
        }


        public VendorPickListInfo this[Guid ItemID]
        {
            get
            {
                foreach (VendorPickListInfo o in this)
                {
                    if (o.mID == ItemID)
                    {
                        return o;
                    }

                }
                throw new System.ArgumentException("VendorPickList: ID not found:\r\n" + ItemID.ToString());
            }
        }



        /// <summary>
        /// List of duplicate names
        /// if there are any then this operation should not be made available on the server acknowledgements to
        /// http://stackoverflow.com/questions/18967203/how-to-get-list-of-duplicates-in-c-sharp
        /// </summary>
        public List<string> DuplicateNames
        {
            get
            {
                List<string> NameList = new List<string>();
                List<string> DuplicateList = new List<string>();
                foreach (VendorPickListInfo o in this)
                {
                    if (DuplicateList.Contains(o.Name))
                    {
                        NameList.Add(o.Name);
                    }
                    else
                    {
                        DuplicateList.Add(o.Name);
                    }
                }
                return NameList;
            }
        }


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                if (crit.Type == VendorTypes.All)
                {
                    dr = DBUtil.GetReaderFromSQLString("SELECT aID, AACTIVE, aName, aVendorType FROM aVendor");
                }

                else
                {
                    GARRATO.Data.DBCommandWrapper cm = null;
                    cm = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aID, AACTIVE, aName, aVendorType FROM aVendor WHERE aVendorType=@VendorType");

                    cm.AddInParameter("@VendorType", System.Data.DbType.Int16, (int)crit.Type);

                    dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));

                }
                while (dr.Read())
                {
                    VendorPickListInfo info = new VendorPickListInfo();
                    info.mID = dr.GetGuid("aID");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    info.mName = dr.GetString("aName");
                    info.mVendorType = (VendorTypes)dr.GetInt16("aVendorType");
                    this.InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
