/*
 * Holds client notes as an editable CSLA collection, either all notes of one client or the notes
 * named in a list of IDs, newest note date first. Items are found by position, by Guid or by Guid
 * string, and removal by object or ID moves them to the base class's deleted list. Static
 * properties give reporting code the list's report key, record type, base object type and ID
 * field. Saving runs every deletion and then every remaining note's Update in one transaction,
 * rolling back and rethrowing on failure.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using System.Security.Principal;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ClientNote collection business object (mini object).
    /// </summary>
    [Serializable()]
    public class ClientNotes : BusinessCollectionBase
    {
        #region Criteria

        /// <summary>
        /// A non-null IDList takes precedence in DataPortal_Fetch; ClientID is used only when
        /// IDList is null.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ClientID;
            public System.Collections.Generic.List<System.Guid> IDList;
            
            public Criteria(Guid _ClientID, System.Collections.Generic.List<System.Guid> _IDList)
            {
                ClientID = _ClientID;
                IDList = _IDList;
            }
        }

        #endregion

        #region Business Properties and Methods

        public string LocaleKey
        {
            get { return "ClientNote.Label.List"; }
        }

        public ClientNote this[int Item]
        {
            get
            {
                return ((ClientNote)(List[Item]));
            }
        }

        /// <summary>
        /// Linear search that returns null when no note has that ID.
        /// </summary>
        public ClientNote this[Guid id]
        {
            get
            {
                foreach (ClientNote le in List)
                {
                    if (le.ID == id)
                    {
                        return le;
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// The string must parse as a Guid, or the Guid constructor throws before any lookup.
        /// </summary>
        public ClientNote this[System.String sid]
        {
            get
            {
                Guid id = new Guid(sid);

                return this[id];
            }
        }

        public void Remove(ClientNote obj)
        {
            List.Remove(obj);
        }

        /// <summary>
        /// Does nothing when no note has that ID; a match goes through Remove(ClientNote), which
        /// moves it to the deleted list.
        /// </summary>
        public void Remove(Guid ID)
        {
            ClientNote tmp = null;

            //look through the list to see if object is in collection
            foreach (ClientNote obj in List)
            {
                if (obj.ID == ID)
                {
                    tmp = obj;
                    break;
                }
            }

            //if it was there....remove it
            if (tmp != null)
            {
                Remove(tmp);
            }
        }

        public void Remove(System.String sID)
        {
            Remove(new Guid(sID));
        }

        /// <summary>
        /// Throws unless the user has the create right, through ClientNote.NewItem.
        /// </summary>
        public ClientNote Add()
        {
            ClientNote obj = ClientNote.NewItem();
            List.Add(obj);
            return obj;
        }

        public void Add(ClientNote obj)
        {
            List.Add(obj);
        }

        /// <summary>
        /// Compares through ClientNote.Equals, which matches on ID only.
        /// </summary>
        public bool Contains(ClientNote obj)
        {
            foreach (object o in List)
            {
                if ((((ClientNote)o).Equals(obj)))
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsDeleted(ClientNote obj)
        {
            foreach (object o in deletedList)
            {
                if ((((ClientNote)o).Equals(obj)))
                {
                    return true;
                }
            }
            return false;
        }

        public static string ReportKey
        {
            get
            {
                return "ClientNoteList";
            }
        }

        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }

        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.ClientNote;
            }
        }

        public static Type ListRecordType
        {
            get
            {
                return typeof(ClientNote);
            }
        }

        public static string IDField
        {
            get
            {
                return "ID";
            }
        }

        public static string IDFieldDetailed
        {
            get
            {
                // The detailed form uses the same ID field as the plain one.
                return IDField;
            }
        }

        #endregion

        #region Factory Methods

        private ClientNotes()
        {
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }

        public static ClientNotes GetItems(Guid ClientID)
        {
            ClientNotes tmp = new ClientNotes();
            // Passing a null IDList makes the fetch select by client.
            return (ClientNotes)DataPortal.Fetch(new Criteria(ClientID, null));
        }

        /// <summary>
        /// An empty list yields an empty collection without touching the database; a null list
        /// throws on the Count check.
        /// </summary>
        public static ClientNotes GetListFromIDList(System.Collections.Generic.List<System.Guid> IDList)
        {
            //empty results list
            if (IDList.Count == 0)
            {
                return new ClientNotes();
            }
            else
            {

                return (ClientNotes)DataPortal.Fetch(new Criteria(Guid.Empty, IDList));
            }

        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
          
            try
            {

                if (crit.IDList != null)
                {
                    System.Text.StringBuilder str = new System.Text.StringBuilder();

                    str.Append("SELECT * FROM ACLIENTNOTE WHERE aClientNote.aID in (");

                    // Each ID is written upper-case in braces and quotes, followed by a comma; for
                    // two IDs the text ends in '{…}','{…}', and the length cut below drops the
                    // last comma before the closing parenthesis.
                    foreach (System.Guid g in crit.IDList)
                    {
                        str.Append("\'");
                        str.Append("{");
                        str.Append(g.ToString().ToUpperInvariant());
                        str.Append("}");
                        str.Append("\',");
                    }

                    //remove the last comma
                    str.Length = str.Length - 1;
                    str.Append(") order by anotedate desc");

                    dr = DBUtil.GetReaderFromSQLString(str.ToString());
                }
                else
                {
                    // Otherwise every note of the client is read, with ClientID bound to @ID.
                    dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aClientNote WHERE aClientID=@ID order by anotedate desc", crit.ClientID);
                }


                while (dr.Read())
                {
                    // Each row passes through ClientNote.GetItem, so the retrieve right is checked
                    // per row and each note comes back read-only when the right is below 3.
                    List.Add(ClientNote.GetItem(dr));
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


        /// <summary>
        /// Deletions go first, then every remaining note's Update, which skips notes that are not
        /// dirty.
        /// </summary>
        protected override void DataPortal_Update()
        {
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();

                try
                {
                    //process deletions
                    foreach (ClientNote obj in deletedList)
                    {
                        obj.Update(tr);
                    }

                    // Cleared once the deletions have run, so they are not issued again on a later
                    // save.
                    deletedList.Clear();

                    //process inserts and updates
                    foreach (ClientNote obj in this)
                    {
                        obj.Update(tr);
                    }

                    // Nothing is committed until every note has saved.
                    tr.Commit();

                }
                catch //exception will be handled by DataPortal
                {
                    tr.Rollback();
                    throw;
                }
            }
        }

        #endregion

    }
}
