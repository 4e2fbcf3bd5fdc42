/*
 * Represents one security group, a named set of user rights, as an editable business object whose
 * create, fetch, save and delete go through the data portal. NewItem, GetItem and DeleteItem check
 * the current user's right level for Object.SecurityGroup first. They then either build a group
 * whose rights all start at NoAccess or hand a Criteria to DataPortal. DataPortal_Fetch reads the
 * group row and its aUserRight rows and decides whether the object is read-only. DataPortal_Update
 * inserts, updates or deletes the group and saves the child rights in the same transaction. The
 * group whose ID equals GarroNexAdministratorID is loaded read-only and refuses deletion on both
 * delete paths.
 */
using CSLA;
using CSLA.Core;
using CSLA.Data;


using GARRATO.Data;
using GARRATO.Profile;
using System.Data;
using System;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// A method for managing sets of user rights
    /// </summary>
    [Serializable()]
    public class SecurityGroup : BusinessBase
    {

        #region Data Access - Structure

        /// <summary>
        /// Carries only the group ID to DataPortal.Fetch and DataPortal.Delete.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }


        #endregion




        #region Db Field Properties
        /// <summary>
        /// Set by DataPortal_Fetch. While it is true the Name setter throws instead of changing the
        /// name; new objects start writable.
        /// </summary>
        private bool bReadOnly;//Flag for read only mode
        private Guid mID;
        private String mName;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Child collection of rights; IsValid and IsDirty fold its state into the group's own.
        /// </summary>
        private UserRights mRights;
        #endregion


        #region Business Methods

        /// <summary>
        /// Private so objects come from NewItem or the data portal. Name goes through its setter
        /// rather than the field: mName starts null, so assigning an empty string counts as a
        /// change, breaks the NameRequired rule and marks the object dirty, leaving a new group
        /// invalid until it gets a name. mModified is an empty SmartDate because nothing has been
        /// saved yet.
        /// </summary>
        private SecurityGroup()
        {
            bReadOnly = false;
            mID = Guid.NewGuid();
            Name = "";
            mRights = UserRights.NewItems();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate(); //has no date, is empty
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

        public Guid ID { get { return mID; } }
        /// <summary>
        /// Created and Modified are exposed as strings from SmartDate.ToString, not as dates.
        /// </summary>
        public String Created { get { return mCreated.ToString(); } }
        public String Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        public String Name
        {
            get { return mName; }
            set
            {
                // Checked first, so a read-only object throws SecurityException before the value
                // or the rules change.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }

                // Rules and dirty state change only when the value differs, so assigning the same
                // name leaves IsDirty alone. Both rules are checked again on each change: an empty
                // name breaks NameRequired, 256 characters break NameLength, and a name of 1 to
                // 255 characters clears both.
                if (mName != value)
                {
                    mName = value;
                    //required
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,SecurityGroup.Label.Name", "Name", (value.Length == 0));
                    //length
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,SecurityGroup.Label.Name", "Name", (value.Length > 255));
                    MarkDirty();
                }
            }
        }




        /// <summary>
        /// The rights / security levels associated with this group
        /// </summary>
        public UserRights Rights
        {
            get { return mRights; }
        }

        /// <summary>
        /// True if this group is for GarroNex adminstrators (This group cannot be altered or destroyed)
        /// </summary>
        public Boolean IsGarroNexAdministrator
        {
            // Compares by ID alone, so any instance loaded with the administrator group's ID
            // reports true.
            get
            {
                return mID.Equals(GarroNexAdministratorID);
            }
        }

        /// <summary>
        /// Whether item can be duplicated
        /// </summary>
        public Boolean CanDuplicate
        {
            // False when the user lacks write rights for security groups, or when the group has
            // unsaved changes, has never been saved or fails its rules, including those of its
            // rights through the overridden IsDirty and IsValid.
            get
            {
                //Rights
                if (!AyaBizUtils.CanWrite(RootObjectTypes.SecurityGroup))
                    return false;

                //Handles all non-processable conditions
                if (IsDirty || IsNew || !IsValid)
                    return false;
                return true;
            }
        }

        /// <summary>
        /// Duplicate this object
        /// </summary>
        /// <returns></returns>
        public SecurityGroup Duplicate()
        {
            // Goes through NewItem, so duplicating needs create rights and starts from the full
            // set of rights at NoAccess. The loop then copies this group's level for each right,
            // looked up by its Right key on the copy. The copy is named with the current working
            // date and time, which passes the Name rules, and is returned unsaved.
            SecurityGroup dupe = SecurityGroup.NewItem();
            dupe.Name = DBUtil.CurrentWorkingDateTime.ToString();

            foreach (UserRight ur in this.Rights)
            {
                dupe.Rights[ur.Right].SecurityLevel = ur.SecurityLevel;
            }

            return dupe;
        }


        private void ThrowSetError()
        {
            // Builds the message from two localized text entries: the not-authorized-to-change
            // format and the display name of the object type.
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));
        }

        public override String ToString()
        {
            return "SecurityGroup" + mID.ToString();
        }

        public override Boolean Equals(Object obj)
        {

            //Handle equals for non objects or objects that have destroyed by caching
            if ((obj == null) || (this.GetType() != obj.GetType()))
                return false;

            // After the exact-type check above the cast cannot fail. Equality is by ID only, so an
            // edited copy and a freshly loaded copy of the same group compare equal.
            SecurityGroup s = (SecurityGroup)obj;

            if (mID == s.mID)
                return true;
            return false;
        }

        /// <summary>
        /// Return object hash code
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Hashes the same type-plus-ID string that ToString returns, so hash codes agree with
            // Equals, which also compares only mID.
            return ("SecurityGroup" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Static Methods


        /// <summary>
        /// GarroNex Administrator User
        /// </summary>
        public static Guid GarroNexAdministratorID
        {
            // A new Guid is built from this constant on each read. DataPortal_Fetch,
            // DataPortal_Update and DataPortal_Delete compare against the same constant written
            // out again rather than this property, so changing it means changing those too.
            get { return new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"); }
        }

        /// <summary>
        /// Returns a new SecurityGroup object
        /// </summary>
        public static SecurityGroup NewItem()
        {
            //Right Handler
            if (AyaBizUtils.Right("Object.SecurityGroup") <= 2)
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));

            // Creation needs a right level above 2. Every right is then added explicitly at
            // NoAccess with the new group as parent, so a fresh group grants nothing until levels
            // are raised. Duplicate depends on this set, since it copies levels into rights looked
            // up by name on the new group.
            SecurityGroup obj = new SecurityGroup();

            obj.Rights.Add(obj, "Object.Client", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ClientGroup", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ClientServiceRequest", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Contract", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ContractRate", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.DispatchZone", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Global", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.HeadOffice", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.LocalizedText", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Part", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PartAssembly", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PartCategory", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PartByWarehouseInventory", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PartWarehouse", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderPreventiveMaintenance", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Priority", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Project", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PurchaseOrder", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderQuote", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Rate", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.RateUnitChargeDescription", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Region", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.LoanItem", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemLoan", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ScheduleMarker", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.SecurityGroup", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderService", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.TaskGroup", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Task", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.TaskGroupTask", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.TaxCode", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Unit", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UnitMeterReading", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UnitModel", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UnitOfMeasure", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.User", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UserCertification", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UserCertificationAssigned", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UserSkill", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UserSkillAssigned", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Vendor", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderCategory", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItem", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemLabor", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemMiscExpense", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemOutsideService", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemPart", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemScheduledUser", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemTask", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemTravel", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemType", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.UnitServiceType", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderStatus", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ScheduleableUserGroupUser", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ScheduleableUserGroup", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Memo", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.PartInventoryAdjustment", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ScheduleForm", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.ServiceBank", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Report", SecurityLevelTypes.NoAccess);

            obj.Rights.Add(obj, "Object.WorkorderService.CloseByDate", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Notification", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.GridFilter", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.Workorder.Close", SecurityLevelTypes.NoAccess);

            obj.Rights.Add(obj, "Object.WikiPage", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.AyaFile", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.GlobalWikiPage", SecurityLevelTypes.NoAccess);
            obj.Rights.Add(obj, "Object.WorkorderItemUnit", SecurityLevelTypes.NoAccess);

            return obj;
        }

        /// <summary>
        /// Fetching needs a right level above 1, one step below NewItem's above 2 and DeleteItem's
        /// above 3. Editing a fetched group needs at least 3, as DataPortal_Fetch decides.
        /// </summary>
        public static SecurityGroup GetItem(Guid _ID)
        {
            //Right Handler
            if (AyaBizUtils.Right("Object.SecurityGroup") <= 1)
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));

            return (SecurityGroup)DataPortal.Fetch(new Criteria(_ID));
        }


        /// <summary>
        /// If doing batch deletions, better performance to use this excluding the overhead of creating the object on the client
        /// just to delete it, if there are reasons to insure the delete meets with business rules pass in the ID
        /// and get back an object to verify it's status.
        /// This method should really only be use when your sure the delete will work
        /// </summary>
        public static void DeleteItem(Guid _ID)
        {
            // Deletes by ID without loading the group, so no dirty, new or rule checks run.
            // DataPortal_Delete still refuses the administrator group and removes the rights rows
            // together with the group in one transaction.
            if (AyaBizUtils.Right("Object.SecurityGroup") <= 3)
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));

            DataPortal.Delete(new Criteria(_ID));
        }

        /// <summary>
        /// Pass in a security group or group name(non case sensitive) and will return the ID owned by that name (or Guid.Empty if not found)
        /// NOTE: This REQUIRES read access to all Security Groups
        /// </summary>
        public static Guid GetIDFromName(String Name)
        {
            // Table and column names are passed as upper-case strings to GuidFetcher, which
            // performs the lookup.
            return GuidFetcher.GetItem("ASECURITYGROUP", "ANAME", Name);
        }
        #endregion

        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            // Cleared before the fields load because Name is assigned through its setter below,
            // which would throw if the object were still read-only.
            bReadOnly = false;

            Criteria crit = (Criteria)Criteria;

            //------------------------------------------------------   
            SafeDataReader reader = null;
            try
            {
                reader = DBUtil.GetReaderFromSQLString("SELECT * FROM aSecurityGroup WHERE aID=@ID;",crit.ID);
                // When the ID has no row, DBUtil.ThrowFetchError is called with the ID in its
                // message.
                if (!reader.Read())
                    DBUtil.ThrowFetchError("SecurityGroup ID: " + crit.ID.ToString());
                mID = reader.GetGuid("aID");
                // Stored dates pass through DBUtil.ToLocal here, and DataPortal_Update passes them
                // through DBUtil.ToUTC when saving.
                mCreated = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(reader.GetSmartDate("aModified"));
                mCreator = reader.GetGuid("aCreator");
                mModifier = reader.GetGuid("aModifier");
                // Using the setter runs the Name rules and marks the object dirty. MarkOld after
                // the rights load sets it back to an unchanged, existing object.
                Name = reader.GetString("aName");
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }

            // The second query reuses the reader variable after the finally above has closed the
            // first reader. UserRights.GetItems builds the child collection from this group's
            // aUserRight rows.
            try
            {
                reader = DBUtil.GetReaderFromSQLString("SELECT * FROM aUserRight WHERE aSecurityGroupID=@ID;", crit.ID);
                mRights = UserRights.GetItems(reader);
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }

            //Mark read now done edit and setup base rules
            MarkOld();
            //----------------------------
            //Set read only
            //Not allowed to edit GarroNex admin
            if (mID == new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"))
            {
                // The administrator group is read-only for every user whatever their rights, and
                // returns before the rights check. Any other group is writable only when the
                // user's level is 3 or more.
                bReadOnly = true;
                return;
            }
            //Set rights based on their level
            bReadOnly = (AyaBizUtils.Right("Object.SecurityGroup") < 3);
        }

        protected override void DataPortal_Update()
        {

            #region Perform checks required for existing records (not new)
            // For an existing group DBUtil.CheckSafeToUpdate receives the loaded modified date,
            // the ID and the table before any write, including a delete; a new group skips this
            // call.
            if (!IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aSecurityGroup");
            }
            #endregion

            #region Delete Record
            if (IsDeleted)
            {
                // A group that was never saved has nothing in the database, so deletion goes
                // straight to MarkNew.
                if (!IsNew)
                {
                    // The administrator group cannot be deleted; the check throws before any
                    // command is built.
                    if (mID == new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"))
                        throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDeleteDefaultObject"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));
                    //------------------------------------------------------   
                    //Delete
                    DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aSecurityGroup WHERE aID = @ID;");
                    deleteCommand.AddInParameter("@ID", DbType.Guid, mID);

                    DBCommandWrapper deleteCommand2 = DBUtil.GetCommandFromSQL("DELETE FROM aUserRight WHERE aSecurityGroupID = @ID;");
                    deleteCommand2.AddInParameter("@ID", DbType.Guid, mID);


                    //Get this whole list of update commands on board within a transaction to make sure the work is done integrally
                    using (IDbConnection Connection = DBUtil.DB.GetConnection())
                    {
                        Connection.Open();
                        IDbTransaction Transaction = Connection.BeginTransaction();
                        try
                        {
                            // Rights rows are deleted before the group row, and both run in one
                            // transaction, so a failure in either rolls back both.
                            DBUtil.DB.ExecuteNonQuery(deleteCommand2, Transaction);
                            DBUtil.DB.ExecuteNonQuery(deleteCommand, Transaction);
                            Transaction.Commit();
                        }
                        catch
                        {
                            Transaction.Rollback();
                            throw;
                        }
                        finally
                        {
                            Connection.Close();
                        }
                    }
                }

                //mark as new since the Delete part of the App considers everything done at this point
                MarkNew();
                return;
            }
            #endregion

            #region Create Record

            DateTime dateTime = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper updateCommand = null;

            // The insert writes the current user as both creator and modifier. The update changes
            // only name, modifier and modified date, so the created fields keep their stored
            // values.
            if (IsNew)
            {
                updateCommand = DBUtil.GetCommandFromSQL("INSERT INTO aSecurityGroup (aID, aName, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            #endregion

            #region Update Record
            else
            {
                updateCommand = DBUtil.GetCommandFromSQL("UPDATE aSecurityGroup SET aID=@ID, aName=@Name, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }
            #endregion

            #region Update Remainder, Common to update and create

            // All five parameters are added in both cases even though the update SQL does not use
            // @Created. Created is stored through ToUTC, and Modified is the working time taken
            // once above, also through ToUTC.
            updateCommand.AddInParameter("@ID", DbType.Guid, mID);
            updateCommand.AddInParameter("@Name", DbType.String, mName);
            updateCommand.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
            updateCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            updateCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dateTime));
            //------------------------------------------------------   
            //Get this whole list of update in transaction to make sure all gets done, child are responsible for their own transactions

            using (IDbConnection Connection = DBUtil.DB.GetConnection())
            {
                Connection.Open();
                IDbTransaction Transaction = Connection.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(updateCommand, Transaction);
                    // Child rights save with the same transaction, so the group row and its rights
                    // commit or roll back together.
                    mRights.Update(this, Transaction);
                    // MarkOld clears the new and dirty flags before the commit. mModified receives
                    // the saved time only after the commit succeeds, so a failed save keeps the
                    // date that is passed to CheckSafeToUpdate on the next attempt.
                    MarkOld();
                    Transaction.Commit();
                    //Set modified time
                    mModified.Date = dateTime;
                }
                catch
                {
                    // Rollback then rethrow, so the caller sees the original exception and neither
                    // command's changes remain.
                    Transaction.Rollback();
                    throw;
                }
                finally
                {
                    Connection.Close();
                }//end using
            }//end using
            #endregion
        }

        protected override void DataPortal_Delete(object Criteria)
        {
            // Same administrator guard and two-step transactional delete as the IsDeleted path in
            // DataPortal_Update, but working from the ID alone and without the CheckSafeToUpdate
            // call.
            Criteria crit = (Criteria)Criteria;


            //Cannot destroy the administrator
            if (crit.ID == new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}"))
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDeleteDefaultObject"), LocalizedTextTable.GetLocalizedTextDirect("O.SecurityGroup")));
            //------------------------------------------------------   
            DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aSecurityGroup WHERE aID = @ID;");
            deleteCommand.AddInParameter("@ID", DbType.Guid, crit.ID);

            DBCommandWrapper deleteCommand2 = DBUtil.GetCommandFromSQL("DELETE FROM aUserRight WHERE aSecurityGroupID = @ID;");
            deleteCommand2.AddInParameter("@ID", DbType.Guid, crit.ID);


            //Get this whole list of update commands on board within a transaction to make sure the work is done integrally
            using (IDbConnection Connection = DBUtil.DB.GetConnection())
            {
                Connection.Open();
                IDbTransaction Transaction = Connection.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(deleteCommand2, Transaction);
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, Transaction);
                    Transaction.Commit();
                }
                catch
                {
                    Transaction.Rollback();
                    throw;
                }
                finally
                {
                    Connection.Close();
                }
            }

        }//end datportal delete
        #endregion





        #region Valid / Dirty
        /// <summary>
        /// Add support for valid / dirty check on children
        /// </summary>
        public override bool IsValid
        {
            get
            {
                // A group is valid only when its own rules and its rights collection are both
                // valid; CanDuplicate sees this combined value.
                return base.IsValid && mRights.IsValid;
            }
        }
        /// <summary>
        /// Add support for valid / dirty check on children
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                // Changing only a right's level makes the group dirty even though the group row is
                // unchanged, so saving also rewrites the group row before passing the rights to
                // Update.
                return base.IsDirty || mRights.IsDirty;
            }
        }
        #endregion

    }//end class    

}//end namespace
