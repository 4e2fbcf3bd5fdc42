/*
 * Loads a read-only list of quote template rows through DataPortal: each row is a workorder of
 * type 6 joined to its quote and, when one exists, its region. Each public factory packs a filter
 * XML string, an optional workorder ID list and a row cap into a Criteria object, and
 * DataPortal.Fetch hands it to DataPortal_Fetch. That method fills the ~MAXRECS~ placeholder, then
 * adds either an ID list or the grid column criteria with a region filter, and appends the sort
 * order taken from the XML. Each row read becomes a TemplateQuoteListInfo in InnerList. An empty
 * ID list returns an empty list and runs no query.
 */
using System;
using System.Data;
using System.Text;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    public partial class TemplateQuoteList : ReadOnlyCollectionBase
    {
        /// <summary>
        /// Carries the fetch options through DataPortal, so it has to stay serializable. A null
        /// IDList selects the XML-criteria branch, and a MaxRecords of zero or less means no TOP
        /// clause.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Passes MaxRecords through unchanged. A positive value limits the result with TOP, and a
        /// non-null IDList makes Filter supply only the sort order.
        /// </summary>
        internal static TemplateQuoteList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return ((TemplateQuoteList)(DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords))));
        }
        /// <summary>
        /// Get a list of quote templates for the grid by xml criteria
        /// </summary>
        /// <returns>list from <see cref="DataPortal"/></returns>
        public static TemplateQuoteList GetList(String xmlCriteria)
        {
            // A null ID list with -1 selects the unfiltered-by-ID branch with no TOP clause, so
            // only the grid column criteria, the region filter and the sort order from the XML
            // shape the query.
            return ((TemplateQuoteList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, -1))));
        }
        /// <summary>
        /// Get a list for one item
        /// </summary>
        /// <param name="WorkorderID">ID of workorder</param>
        /// <returns>TemplateQuoteList</returns>
        public static TemplateQuoteList GetListForSingleItem(Guid WorkorderID)
        {
            return TemplateQuoteList.GetListFromIDList(new List<Guid>(new Guid[] { WorkorderID }));
        }
        /// <summary>
        /// Get a list from a list of ID's
        /// </summary>
        /// <param name="IDList">ID's of workorders</param>
        /// <returns>TemplateQuoteList</returns>

        public static TemplateQuoteList GetListFromIDList(List<Guid> IDList)
        {
            // Without this check, trimming the trailing comma would remove the opening parenthesis
            // of "in (" instead and produce invalid SQL.
            if (IDList.Count == 0)
            {
                return new TemplateQuoteList();
            }
            else
            {
                // The empty CriteriaXML is still passed on, because the ID branch derives its sort
                // order from it.
                return ((TemplateQuoteList)(DataPortal.Fetch(new Criteria("", IDList, -1))));
            }
        }
        /// <summary>
        /// Get an empty list that can be populated by client during creation
        /// </summary>
        /// <returns>Empty list</returns>
        public static TemplateQuoteList GetEmptyList()
        {
            return new TemplateQuoteList();
        }
        /// <summary>
        /// Populate the report list
        /// </summary>
        /// <param name="Criteria">criteria object</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper dbCommand = null;
                // The ~MAXRECS~ placeholder sits right after SELECT and is replaced below before
                // any criteria are appended.
                string sqlstring = "SELECT ~MAXRECS~ aWorkorder.aID AS aWorkorderID, aWorkorderQuote.aQuoteNumber, aWorkorder.aTemplateDescription, aWorkorder.aRegionID, aRegion.aName AS aRegionName, " +
                " aWorkorder.ACreated as CREATED FROM  AWORKORDER " +
                "  INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID)" +
                " LEFT OUTER JOIN aRegion ON aWorkorder.aRegionID = aRegion.aID" +
                " WHERE (aWorkorder.aWorkorderType = 6) ";

                #region Critiera sql replacements
                if (crit.MaxRecords > 0)
                {
                    // For example, MaxRecords 50 gives "SELECT TOP 50 aWorkorder.aID AS
                    // aWorkorderID, ...".
                    sqlstring = sqlstring.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    sqlstring = sqlstring.Replace("~MAXRECS~", "");
                }
                #endregion

                #region criteria

                // The ID branch applies neither the grid column criteria nor the region filter;
                // only the sort order comes from the XML.
                if (crit.IDList != null)
                {
                    //criteria supplied is a list of ID's
                    StringBuilder s = new StringBuilder();
                    s.Append(" AND (aWorkorder.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        // Each ID is written as a quoted, braced, upper-case string followed by a
                        // comma, for example '{0A1B...}', to match how the IDs are compared as
                        // text here.
                        s.Append("'");
                        s.Append("{");
                        s.Append(g.ToString().ToUpperInvariant());
                        s.Append("}");
                        s.Append("',");
                    }
                    // Drops the last comma. This is safe only because the factories never send an
                    // empty list down this path.
                    s.Length -= 1;
                    s.Append(")) ");

                    dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(sqlstring + s.ToString() + " "+ AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                else
                {
                    // The region filter wraps the whole statement, after the column criteria and
                    // the sort order have been appended, and uses "aWorkorder" as the table it
                    // filters on.
                    dbCommand = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sqlstring + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML),"aWorkorder",""));
                }
                #endregion
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommand));

                while (dr.Read())
                {
                    TemplateQuoteListInfo info;
                    // The quote number cell and the description cell both carry the workorder ID,
                    // so either cell refers to the same workorder.
                    info.mQuoteWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.Workorder);

                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    info.mDescription = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetString("aTemplateDescription"), RootObjectTypes.Workorder);

                    // Reads the column aliased CREATED in the SELECT and converts the stored date
                    // to local time.
                    info.mDateCreated = DBUtil.ToLocal(dr.GetSmartDate("Created"));
                    InnerList.Add(info);
                }
            }
            finally
            {
                // Closes the reader even when the query or a row conversion throws.
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
