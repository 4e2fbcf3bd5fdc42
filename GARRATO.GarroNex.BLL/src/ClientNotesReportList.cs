/*
 * Loads client note rows for a report, either every note of one client or only a chosen set of
 * note IDs. GetList passes a client ID with no ID list. GetListFromIDList passes Guid.Empty with
 * the list, and returns an empty list without a database call when the list holds no IDs.
 * DataPortal_Fetch runs one query that joins client and note type names, chooses its WHERE clause
 * by whether IDList is set, and maps each row into a ClientNotesReportListInfo. The creator's ID
 * is resolved to a name through UserPickList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// A Read only list informational for Client notes report, used only in reporting
    /// </summary>
    [Serializable()]
    public class ClientNotesReportList : CSLA.ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct ClientNotesReportListInfo
        {
            internal Guid mID;
            public Guid ID { get { return mID; } }

            internal string mCreator;
            public string LT_Common_Label_Creator { get { return mCreator; } }

            internal SmartDate mCreated;
            /// <summary>
            /// DBValue gives reporting the SmartDate's database form, so an empty date reaches the
            /// report as a database null rather than as a SmartDate.
            /// </summary>
            public object LT_Common_Label_Created { get { return mCreated.DBValue; } }

            internal SmartDate mNoteDate;
            public object LT_ClientNote_Label_NoteDate { get { return mNoteDate.DBValue; } }

            internal string mNotes;
            public string LT_ClientNote_Label_Notes { get { return mNotes; } }

            internal string mClientNoteType;
            public string LT_ClientNoteType_Label_Name { get { return mClientNoteType; } }

            internal string mClient;
            public string LT_O_Client { get { return mClient; } }


            public bool Equals(ClientNotesReportListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }

        /// <summary>
        /// Indexer
        /// </summary>
        public ClientNotesReportListInfo this[int Item]
        {
            get
            {
                return (ClientNotesReportListInfo)(List[Item]);
            }
        }

        /// <summary>
        /// Get ByID
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                // Linear search by ID; an unknown ID yields "Missing: " plus the GUID instead of
                // null or an exception.
                foreach (ClientNotesReportListInfo info in this.List)
                {
                    if (info.mID == ItemID) { return info.mNotes; }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        protected ClientNotesReportList() {/* require new */}

        /// <summary>
        /// Does the list contain an item with the same unique key fields as passed item
        /// </summary>
        public bool Contains(ClientNotesReportListInfo obj)
        {
            foreach (ClientNotesReportListInfo info in this.List)
            {
                if (info.Equals(obj)) { return true; }
            }
            return false;
        }


        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Guid.Empty when IDList is set; DataPortal_Fetch ignores it in that case.
            /// </summary>
            public Guid ClientID;
            //List of ID's passed from UI list selection of notes to print a report for
            public List<Guid> IDList;
            public Criteria(Guid _ClientID, List<Guid> _IDList)
            {
                ClientID = _ClientID;
                IDList = _IDList;
            }
        }

        #region Report context
        public static string ReportKey { get { return "ClientNote"; } }
        #endregion


        /// <summary>
        /// returns all list items
        /// </summary>
        /// <returns></returns>
        public static ClientNotesReportList GetList(Guid ClientID)
        {
            return (ClientNotesReportList)CSLA.DataPortal.Fetch(new Criteria(ClientID, null));
        }

        /// <summary>
        /// Returns a list based on a passed list of ID's, used in reporting
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static ClientNotesReportList GetListFromIDList(List<Guid> IDList)
        {
            //use this for requesting based on an ID list instead
            if (IDList.Count == 0)
                return new ClientNotesReportList();
            // Because of the early return above, any list that reaches the fetch holds at least
            // one ID, so the IN clause always has something between its parentheses.
            return (ClientNotesReportList)CSLA.DataPortal.Fetch(new Criteria(Guid.Empty, IDList));
        }

        protected override void DataPortal_Fetch(object Criteria)
        {

            // Fetched once per call and used below to turn each ACREATOR GUID into a display name.
            UserPickList UPL = UserPickList.GetList(false);

            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                const string getSql = "SELECT ACLIENTNOTE.*, ACLIENT.ANAME AS ACLIENTNAME, ACLIENTNOTETYPE.ANAME AS ACLIENTNOTETYPENAME " +
                 " FROM ACLIENTNOTE " +
                " LEFT OUTER JOIN ACLIENT ON (ACLIENT.AID = ACLIENTNOTE.ACLIENTID) " +
                " LEFT OUTER JOIN ACLIENTNOTETYPE ON (ACLIENTNOTETYPE.AID = ACLIENTNOTE.ACLIENTNOTETYPEID) ";
                // A non-null IDList takes precedence over ClientID.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder in_clause = new System.Text.StringBuilder();
                    // Example: two IDs give " WHERE aClientNote.aID in ('{ID1}','{ID2}') ", with
                    // each GUID upper-cased and wrapped in braces and quotes.
                    in_clause.Append(" WHERE aClientNote.aID in (");
                    foreach (Guid id in crit.IDList)
                    {
                        in_clause.Append("'");
                        in_clause.Append("{");
                        in_clause.Append(id.ToString().ToUpperInvariant());
                        in_clause.Append("}");
                        in_clause.Append("',");
                    }
                    // Drops the comma after the last quoted ID before the closing parenthesis is
                    // added.
                    in_clause.Length -= 1;
                    in_clause.Append(") ");
                    dr = DBUtil.GetReaderFromSQLString(getSql + in_clause.ToString() + "  ORDER BY ANOTEDATE DESC");
                }
                else
                {
                    // Here the client ID goes in as the @ID parameter instead of being written
                    // into the SQL text.
                    dr = DBUtil.GetReaderFromSQLString(getSql + " WHERE aClientID=@ID ORDER BY ANOTEDATE DESC", crit.ClientID);
                }
                while (dr.Read())
                {
                    ClientNotesReportListInfo info = new ClientNotesReportListInfo();

                    info.mID = dr.GetGuid("AID");
                    info.mCreator = UPL[dr.GetGuid("ACREATOR")];
                    // Both dates are converted by DBUtil.ToLocal before they are stored.
                    info.mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED"));
                    info.mNoteDate = DBUtil.ToLocal(dr.GetSmartDate("ANOTEDATE"));
                    info.mNotes = dr.GetString("ANOTES");
                    // These names come from LEFT OUTER JOINs, so a note without a matching type or
                    // client row still appears in the list.
                    info.mClientNoteType = dr.GetString("ACLIENTNOTETYPENAME");
                    info.mClient = dr.GetString("ACLIENTNAME");
                    this.InnerList.Add(info);
                }

            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }



    }
}
