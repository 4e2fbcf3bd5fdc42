/*
 * Holds one region's workorder status notification setting (active flag, message, status ID,
 * report ID and owning region) as a CSLA child object, plus a collection that loads and saves a
 * region's set of these. Items come only from factory methods: NewItem for a new row and GetItem
 * for a reader row, each gated by the user's Object.Region right. Setters mark the item dirty on
 * change and throw when it was fetched under too low a right. The collection's Update first writes
 * the items in its deleted list, then the live ones. Each item's Update chooses delete, insert or
 * update in the AREGIONNOTIFYSTAT table from its IsDeleted and IsNew flags, inside the caller's
 * transaction.
 */
using System;
using System.Security;
using System.Xml.Serialization;
using CSLA;
using CSLA.Data;
using System.Data;

using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class RegionWoStatusNotifyItem : BusinessBase
    {
        //********************************************************
        //DECLARATIONS
        //********************************************************
        private bool bReadOnly;

        private Guid mID;
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;

        private bool mActive;
        /// <summary>
        /// Default text for a new item until the caller sets its own message.
        /// </summary>
        private string mNotifyWOStatMSG = "Your workorder status message here";
        private Guid mNotifyWOStatusID = Guid.Empty;
        private Guid mWoReportID = Guid.Empty;
        private Guid mRegionID;

        /// <summary>
        /// Private, so instances come only from NewItem and GetItem. Each gets a fresh ID and a
        /// creation time taken from the working clock; the modified date stays empty until a save
        /// or a fetch fills it.
        /// </summary>
        private RegionWoStatusNotifyItem()
        {
            //this is private to disallow object usage without factory 
            //methods on this class
            bReadOnly = false;
            mID = Guid.NewGuid();
            // As a child, the item is saved through the collection's Update and the parent's
            // transaction rather than on its own.
            MarkAsChild();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }
        //********************************************************
        //PROPERTIES
        //********************************************************

        //AUDIT INFO
        public string Created
        {
            // Text form of the audit date; fetched dates were converted to local time in Fetch.
            get { return mCreated.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }

        public Guid ID
        {
            get { return mID; }
        }

        //VALUE PROPS
        public bool Active
        {
            get { return mActive; }
            set
            {
                // Every value setter follows this pattern. A read-only item throws, and assigning
                // the current value again does not mark the item dirty, so it does not trigger a
                // save.
                if (bReadOnly)
                    ThrowSetError();
                else if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }

        public string NotifyWOStatMSG
        {
            get { return mNotifyWOStatMSG; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else if (mNotifyWOStatMSG != value)
                {
                    mNotifyWOStatMSG = value;
                    MarkDirty();
                }
            }
        }

        public Guid NotifyWOStatusID
        {
            get { return mNotifyWOStatusID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else if (mNotifyWOStatusID != value)
                {
                    mNotifyWOStatusID = value;
                    MarkDirty();
                }
            }
        }

        public Guid WoReportID
        {
            get { return mWoReportID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else if (mWoReportID != value)
                {
                    mWoReportID = value;
                    MarkDirty();
                }
            }
        }

        public Guid RegionID
        {
            get { return mRegionID; }
            set
            {
                if (bReadOnly)
                    ThrowSetError();
                else if (mRegionID != value)
                {
                    mRegionID = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// The message names Region because edit permission comes from the Region right, not a
        /// right of this item type.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Region")));
        }

        #region "OVERRIDES - TOSTRING, EQUALS, GETHASHCODE"

        public override string ToString()
        {
            return "RegionWoStatusNotifyItem" + mID.ToString();
        }

        /// <summary>
        /// Two items are equal when they are the same exact type and share an ID, whatever their
        /// other values.
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType()))
                return false;

            RegionWoStatusNotifyItem o = (RegionWoStatusNotifyItem)obj;
            return this.mID == o.ID;
        }

        public override int GetHashCode()
        {
            // Built from the same ID that Equals compares, so equal items hash alike.
            return ("RegionWoStatusNotifyItem" + mID.ToString()).GetHashCode();
        }

        #endregion


        //********************************************************
        //FACTORY METHODS
        //********************************************************
        internal static RegionWoStatusNotifyItem NewItem(Region obj)
        {
            // Creating needs a Region right above 2. For example, right 3 may create, right 2 may
            // only read fetched items, and right 1 or lower may do neither.
            if (AyaBizUtils.Right("Object.Region") > 2)
            {
                var ret = new RegionWoStatusNotifyItem();
                // Goes through the setter, so the new item is marked dirty whenever the region ID
                // differs from the empty default, and the collection's Update will insert it.
                ret.RegionID = obj.ID;
                return ret;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.Region")));
        }

        internal static RegionWoStatusNotifyItem GetItem(SafeDataReader dr)
        {
            // Reading needs a Region right above 1, one level lower than creating.
            if (AyaBizUtils.Right("Object.Region") > 1)
            {
                RegionWoStatusNotifyItem ret = new RegionWoStatusNotifyItem();
                ret.Fetch(dr);
                return ret;
            }
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),
                    LocalizedTextTable.GetLocalizedTextDirect("O.Region")));
        }



        //********************************************************
        //Private methods
        //********************************************************
        /// <summary>
        /// Load object from underlying database
        /// </summary>
        /// <param name="dr">SafeDataReader object</param>
        private void Fetch(SafeDataReader dr)
        {
            //LOAD ALL DATA
            //load audit info 
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");

            mID = dr.GetGuid("aID");
            mNotifyWOStatMSG = dr.GetString("ANOTIFYWOSTATMSG");
            mNotifyWOStatusID = dr.GetGuid("ANOTIFYWOSTATUSID");
            mActive = dr.GetBoolean("AACTIVE");
            mWoReportID = dr.GetGuid("AWOREPORTID");
            mRegionID = dr.GetGuid("AREGIONID");


            //Permission level check
            bReadOnly = AyaBizUtils.Right("Object.Region") < 3;

            // Loaded rows count as existing and clean, so Update skips them until a setter changes
            // something.
            MarkOld();
        }




        internal void Update(IDbTransaction tr)
        {
            // Clean items cost no database work, including clean items that were never saved.
            if (!this.IsDirty)
                return;

            // Runs before any write, including a delete, so a row changed elsewhere since it was
            // loaded stops this save.
            if (!IsNew)
            {
                //Primitive optimistic concurrency check
                DBUtil.CheckSafeToUpdate(mModified.Date, mID,"AREGIONNOTIFYSTAT");
            }
            // Only a row already stored needs a DELETE; a new item that was deleted is simply
            // dropped. MarkNew afterwards records that no row exists for this object.
            if (this.IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM AREGIONNOTIFYSTAT WHERE aID = @ID;");
                    cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                this.MarkNew();
            }
            else
            {
                // One timestamp serves both the database and mModified, so the next concurrency
                // check compares against what was actually written.
                DateTime newModifTime = DBUtil.CurrentWorkingDateTime;
                DBCommandWrapper cm = null;
                if (IsNew)
                {
                    //Insert
                    cm = DBUtil.GetCommandFromSQL("" +
                        "INSERT INTO AREGIONNOTIFYSTAT (aID, " +
                        "aCreated, " +
                        "aModified, " +
                        "aCreator," +
                        "aModifier, " +
                        "AREGIONID, AACTIVE, ANOTIFYWOSTATMSG, ANOTIFYWOSTATUSID, AWOREPORTID )  " +
                        "VALUES (@ID,@Created,@Modified,@CurrentUserID,@CurrentUserID, " +
                        "@AREGIONID, @AACTIVE, @ANOTIFYWOSTATMSG, @ANOTIFYWOSTATUSID, @AWOREPORTID)");
                }
                else
                {
                    //Update
                    cm = DBUtil.GetCommandFromSQL("" +
                        "UPDATE AREGIONNOTIFYSTAT SET  " +
                        "AID=@ID, " +
                        "AMODIFIER=@CURRENTUSERID,  " +
                        "AMODIFIED=@MODIFIED,  " + 
                        " AREGIONID=@AREGIONID, AACTIVE=@AACTIVE, ANOTIFYWOSTATMSG=@ANOTIFYWOSTATMSG, ANOTIFYWOSTATUSID=@ANOTIFYWOSTATUSID, AWOREPORTID=@AWOREPORTID " +
                        " WHERE AID=@ID");
                }
                //Properties												                


                cm.AddInParameter("@ID", System.Data.DbType.Guid, mID);
                // Insert and update share one parameter set. The update text does not refer to
                // @CREATED, so the creation time is written only on insert.
                cm.AddInParameter("@CURRENTUSERID", System.Data.DbType.Guid, CurrentUserID);
                // Dates are stored as UTC here and turned back into local time by Fetch.
                cm.AddInParameter("@CREATED", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                cm.AddInParameter("@MODIFIED", System.Data.DbType.DateTime, DBUtil.ToUTC(newModifTime));

                cm.AddInParameter("@AREGIONID", DbType.Guid, mRegionID);
                cm.AddInParameter("@AACTIVE", DbType.Boolean, mActive);
                cm.AddLargeStringInParameter("@ANOTIFYWOSTATMSG", mNotifyWOStatMSG);
                cm.AddInParameter("@ANOTIFYWOSTATUSID", DbType.Guid, mNotifyWOStatusID);
                cm.AddInParameter("@AWOREPORTID", DbType.Guid, mWoReportID);
                
                // Runs on the caller's transaction, so the write commits or rolls back with the
                // parent's save.
                DBUtil.DB.ExecuteNonQuery(cm, tr);
                MarkOld();
                // Set after MarkOld, so that later saves use the new time in their concurrency
                // check.
                mModified.Date = newModifTime;
            }
        }
    }//end RegionWoStatusNotifyItem



    /// <summary>
    /// Child collection of a region's notification items. It allows find, edit, add and remove but
    /// not sorting, and is saved through Update inside the parent's transaction.
    /// </summary>
    [Serializable()]
    public class RegionWoStatusNotifyItems : BusinessCollectionBase
    {//START COLLECTION
        //********************************************************
        //INDEXER
        //********************************************************
        public RegionWoStatusNotifyItem this[int Item]
        {
            get { return (RegionWoStatusNotifyItem)List[Item]; }
        }

        //********************************************************
        //CONSTRUCTOR
        //********************************************************
        private RegionWoStatusNotifyItems()
        {
            MarkAsChild();
            AllowSort = false;
            AllowFind = true;
            AllowEdit = true;
            AllowNew = true;
            AllowRemove = true;
        }//end constructor


        //********************************************************
        //INDEXER item by name or ID
        //********************************************************
        public RegionWoStatusNotifyItem this[string sID]
        {
            get
            {
                // new Guid throws FormatException on malformed text; a well-formed ID that is not
                // in the list gives null.
                Guid id = new Guid(sID);
                foreach (RegionWoStatusNotifyItem i in List)
                    if (i.ID == id)
                        return i;
                return null;
            }
        }


        //********************************************************
        //PUBLIC METHODS
        //********************************************************
        //********************************************************
        //REMOVE ITEM METHODS
        //********************************************************
        public void Remove(RegionWoStatusNotifyItem obj)
        {
            List.Remove(obj);
        }

        public void Remove(string sID)
        {
            Guid id = new Guid(sID);
            // Stops after the first match, which also keeps List from being changed while the
            // foreach is still enumerating it.
            foreach (BusinessBase i in List)
                if (i is RegionWoStatusNotifyItem)
                    if (((RegionWoStatusNotifyItem)i).ID == id)
                    {
                        List.Remove(i);
                        break;
                    }

        }
        public void Remove(Guid ID)
        {
            foreach (BusinessBase i in List)
                if (i is RegionWoStatusNotifyItem)
                    if (((RegionWoStatusNotifyItem)i).ID == ID)
                    {
                        List.Remove(i);
                        break;
                    }
        }



        //********************************************************
        //ITEM RETRIEVAL
        //To get existing item just use the indexer, this only gets new items
        //********************************************************

        public RegionWoStatusNotifyItem Add(Region obj)
        {
            // NewItem's rights check runs before List.Add, so a user without the create right
            // leaves the collection unchanged.
            RegionWoStatusNotifyItem ret = RegionWoStatusNotifyItem.NewItem(obj);
            List.Add(ret);
            return ret;
        }
        //********************************************************
        //Supporting collection props and methods
        //********************************************************

        //********************************************************
        //CONTAINS METHODS to see if already in collection
        //********************************************************
        public bool Contains(RegionWoStatusNotifyItem obj)
        {
            foreach (RegionWoStatusNotifyItem i in List)
            {
                // Equals compares IDs, so a different instance carrying the same ID counts as
                // contained.
                if (i.Equals(obj))
                    return true;
            }

            return false;
        }//end Contains
        public bool Contains(string sID)
        {
            Guid id = new Guid(sID);
            foreach (RegionWoStatusNotifyItem j in List)
                if (j.ID == id)
                    return true;
            return false;
        }//end Contains


        //********************************************************
        //CONTAINSDELETED
        //********************************************************
        public bool ContainsDeleted(RegionWoStatusNotifyItem obj)
        {
            // Searches only the items waiting for deletion, not the live list.
            foreach (RegionWoStatusNotifyItem i in deletedList)
                if (i.Equals(obj))
                    return true;
            return false;
        }//end ContaisDeleted

        public bool ContainsDeleted(string sID)
        {
            Guid id = new Guid(sID);
            foreach (RegionWoStatusNotifyItem j in deletedList)
                if (j.ID == id)
                    return true;
            return false;
        }//end ContaisDeleted



        //********************************************************
        //FACTORY METHODS
        //********************************************************
        internal static RegionWoStatusNotifyItems NewItems()
        {
            return new RegionWoStatusNotifyItems();
        }

        /// <summary>
        /// Reads rows until the reader is exhausted. Each row goes through GetItem's rights check,
        /// so an empty result never throws but a user without the read right fails on the first
        /// row.
        /// </summary>
        internal static RegionWoStatusNotifyItems GetItems(SafeDataReader dr)
        {
            RegionWoStatusNotifyItems ret = new RegionWoStatusNotifyItems();
            ret.Fetch(dr);
            return ret;
        }


        //********************************************************
        //FETCH/UPDATE
        //********************************************************
        /// <summary>
        /// Load object from underlying database
        /// </summary>
        /// <param name="dr">SafeDataReader object</param>
        private void Fetch(SafeDataReader dr)
        {
            while (dr.Read())
            {
                List.Add(RegionWoStatusNotifyItem.GetItem(dr));
            }
        }



        internal void Update(IDbTransaction tr)
        {
            //Do deletions first in case newly added ones
            //conflict in some unique way... corner case data or such
            //so needs to throw now if would collide
            foreach (RegionWoStatusNotifyItem i in deletedList)
                i.Update(tr);
            // Cleared once the deletes are written, so a later save does not send them again; each
            // of those items had already been marked new by its own Update.
            deletedList.Clear();
            // Each live item decides for itself whether to insert, update or skip, based on its
            // IsNew and IsDirty flags.
            foreach (RegionWoStatusNotifyItem i in List)
                i.Update(tr);
        }
    }//end RegionWoStatusNotifyItems collection


}//end GARRATO.GarroNex.BLL namespace
