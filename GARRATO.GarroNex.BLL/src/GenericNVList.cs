using System;
using System.Collections;
using System.Collections.Generic;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Key / value list read from one table (key field, value field) for combos and value lists;
    /// written from its callers (desktop program and plug-ins). BindableList holds DictionaryEntry items
    /// whose keys are the key field's text.
    /// </summary>
    [Serializable()]
    public class GenericNVList
    {
        private List<DictionaryEntry> mList = new List<DictionaryEntry>();

        protected GenericNVList() { }

        public List<DictionaryEntry> BindableList
        {
            get { return mList; }
        }

        public int Count
        {
            get { return mList.Count; }
        }

        /// <summary>
        /// Fetch the list
        /// </summary>
        /// <param name="TableName">table to read</param>
        /// <param name="KeyField">field for the keys</param>
        /// <param name="ValueField">field for the values shown</param>
        /// <param name="ActiveOnly">only rows whose AACTIVE is set</param>
        /// <param name="Sorted">ordered by value</param>
        /// <param name="Regional">only rows in the current user's region or the default region</param>
        public static GenericNVList GetList(string TableName, string KeyField, string ValueField, bool ActiveOnly, bool Sorted, bool Regional)
        {
            GenericNVList l = new GenericNVList();
            string sql = "SELECT " + KeyField + ", " + ValueField +
                (ActiveOnly ? ", AACTIVE" : "") + (Regional ? ", AREGIONID" : "") + " FROM " + TableName;
            if (Sorted)
                sql += " ORDER BY " + ValueField;

            bool IsAnonRegionUser = Regional ? User.CurrentUserIsInDefaultRegion : true;
            Guid UserRegion = Regional ? User.CurrentUserRegionID : Guid.Empty;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString(sql);
                while (dr.Read())
                {
                    if (ActiveOnly && !dr.GetBoolean(2))
                        continue;
                    if (Regional && !IsAnonRegionUser)
                    {
                        Guid rid = dr.GetGuid(ActiveOnly ? 3 : 2);
                        if (rid != Region.DefaultRegionID && rid != UserRegion)
                            continue;
                    }
                    object k = dr.GetValue(0);
                    if (k is byte[] && ((byte[])k).Length == 16)
                        k = new Guid((byte[])k);
                    l.mList.Add(new DictionaryEntry(k == null ? "" : k.ToString(), dr.GetString(1)));
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            return l;
        }
    }
}
