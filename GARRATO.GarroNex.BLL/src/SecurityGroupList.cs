/*
 * Loads security group IDs and names into a read-only list for grids, using SQL whose filter and
 * sort come from an XML criteria string handed to AyaBizUtils. Each row holds one
 * GridNameValueCellItem pairing the group's ID with its name. The indexers look up a name by ID or
 * an ID by name and return a text starting with Missing: instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Core;
using CSLA.Data;
using GARRATO.Profile;


namespace GARRATO.GarroNex.BLL
{

    [Serializable()]
    public class SecurityGroupList : ReadOnlyCollectionBase
    {

        [Serializable()]
        public struct SecurityGroupListInfo
        {
            internal GridNameValueCellItem mName;

            /// <summary>
            /// SqlColumnName names aSecurityGroup.aName and aSecurityGroup.aID as the columns
            /// behind this cell's display text and value.
            /// </summary>
            [SqlColumnName("aSecurityGroup.aName", "aSecurityGroup.aID")]
                public GridNameValueCellItem LT_O_SecurityGroup
            {
                get { return mName; }
            }


            /// <summary>
            /// Rows are equal when their IDs match; the name is ignored.
            /// </summary>
            public Boolean Equals(SecurityGroupListInfo obj)
            {
                if (mName.Value.Equals(obj.mName.Value))
                    return true;
                else
                    return false;
            }
        };

        public SecurityGroupListInfo this[int Item]
        {
            get { return (SecurityGroupListInfo)(List[Item]); }
        }
        /// <summary>
        /// Returns the group's name, or Missing: followed by the ID when no row has that ID.
        /// </summary>
        public String this[Guid ItemID]
        {
            get
            {
                foreach (SecurityGroupListInfo wo in List)
                {
                    if (wo.mName.Value == ItemID)
                        return wo.mName.Display;
                }

                return "Missing: " + ItemID.ToString();
            }
        }
        /// <summary>
        /// An exact, case-sensitive name match returns the ID as text. When two groups share a
        /// name, the first in list order wins.
        /// </summary>
        public String this[String Name]
        {
            get
            {
                foreach (SecurityGroupListInfo wo in List)
                {
                    if (wo.mName.Display == Name)
                        return wo.mName.Value.ToString();
                }
                return "Missing: " + Name;
            }
        }


        protected SecurityGroupList()
        { }

        public Boolean Contains(SecurityGroupListInfo obj)
        {
            foreach (SecurityGroupListInfo child in List)
            {
                if (child.Equals(obj)) return true;
            }
            return false;
        }


        #region Data Access

        #region Factory Methods

        /// <summary>
        /// Returns a empty object if not found
        /// </summary>
        public static SecurityGroupList GetList(String xmlCriteria)
        {
            return (SecurityGroupList)DataPortal.Fetch(new Criteria(xmlCriteria));
        }

        /// <summary>
        /// Builds an empty list without a database call.
        /// </summary>
        public static SecurityGroupList GetEmptyList()
        {
            return new SecurityGroupList();
        }
        #endregion

        #region Data Access - Fetch

        [Serializable()]
        private class Criteria
        {
            public String CriteriaXML;
            public Criteria(String _CriteriaXML)
            {
                CriteriaXML = _CriteriaXML;
            }
        }




        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (SecurityGroupList.Criteria)Criteria;

            SafeDataReader reader = null;

            try
            {
                // GetGridColumnCriteria turns the criteria XML into the condition text, with the
                // true flag passed through, and GetGridSortOrderColumns supplies the ordering,
                // which also sets the order the indexers search in.
                reader = DBUtil.GetReaderFromSQLString("SELECT aSecurityGroup.aID, aSecurityGroup.aName FROM aSecurityGroup " + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

                while (reader.Read())
                {
                    SecurityGroupListInfo displayItem = new SecurityGroupListInfo();

                    // Each row becomes a cell whose value is the group ID and whose display text
                    // is the name, tagged as a SecurityGroup.
                    displayItem.mName = new GridNameValueCellItem(reader.GetGuid("aID"), reader.GetString("aName"), RootObjectTypes.SecurityGroup);

                    InnerList.Add(displayItem);
                }
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }
        }
        #endregion
        #endregion


    }//end ReadOnlyObject
}//end namespace
