/*
 * Lists the object types that have custom field labels by reading distinct localized text keys
 * that end in ".Label.Custom1" and making one entry per key. GetList goes through DataPortal.Fetch
 * with an empty Criteria. Each entry keeps the key's prefix as Key and, as its display name, the
 * localized text for "O." plus that prefix.
 */
using System;
using System.Collections.Generic;
using System.Data;
using DevExpress.XtraPrinting;
using System.Data.SqlClient;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// CustomizableObjectList  (Read Only list).
    /// </summary>
    [Serializable()]
    public class CustomizableObjectList : ReadOnlyCollectionBase
    {

        #region Properties

         #endregion

        #region Factory Methods
        protected CustomizableObjectList()
        {
        }

        public CustomizableObjectListInfo this[Int32 Item]
        {
            get { return ((CustomizableObjectListInfo) (List[Item])); }
        }

        public static CustomizableObjectList GetList()
        {
            return (CustomizableObjectList)DataPortal.Fetch(new Criteria());
        }

        public static CustomizableObjectList GetEmptyList()
        {
            return new CustomizableObjectList();
        }
        #endregion

        #region Data Access
        /// <summary>
        /// Carries no data; it exists because DataPortal.Fetch needs a criteria object and creates
        /// an instance of its enclosing type.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {

            }
        }

        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {


            SafeDataReader dr = null;
            try
            {


                DBCommandWrapper dbCmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT DISTINCT aKey FROM aLocalizedText WHERE aKey LIKE @aCUSTOMCRIT");

                // Only the Custom1 label is matched, so each object type yields one key; % matches
                // any prefix.
                dbCmd.AddInParameter("@aCUSTOMCRIT", DbType.String, "%.Label.Custom1");

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCmd));
                while (dr.Read())
                {
                    CustomizableObjectListInfo temp;
                    // Example: aKey "Contract.Label.Custom1" gives Key "Contract" and a name
                    // looked up under "O.Contract".
                    temp.mKey = dr.GetString("aKey").Replace(".Label.Custom1", "");
                    temp.mName = LocalizedTextTable.GetLocalizedTextDirect("O." + temp.mKey);
                    this.InnerList.Add(temp);
                }

            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion

        #region list item structure
        [Serializable()]
        public struct CustomizableObjectListInfo
        {
            public String LT_ObjectCustomField_Label_ObjectName { get { return mName; } }
            internal string mName;
            
            public string Key { get { return mKey; } }
            internal string mKey;

            /// <summary>
            /// Compares only Key, so two entries with the same key but different names count as
            /// equal.
            /// </summary>
            public Boolean Equals(CustomizableObjectListInfo obj)
            {
                return Key.Equals(obj.Key);
            }
         
        }
        #endregion

    }
}
