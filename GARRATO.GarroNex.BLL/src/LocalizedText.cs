using System;
using System.Text;
using System.Data.SqlClient;
using CSLA;
using GARRATO.Data;
using CSLA.Data;


namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The LocalizedText object is for localization for the GarroNex app and varies from the other business objects...
    /// methods are Factory methods instead of constructors, since constructors are not allowed to return null in any case
    /// </summary>
    [Serializable()]
    public class LocalizedText : BusinessBase
    {
        #region Business Methods

        //private security stuff
        private bool bReadOnly;

        //DB related barebones
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;

        //members
        private string mLocale;
        private string mKey;
        private string mDisplayText;
        private string mDisplayTextCustom;
        //locale and key as last read from or written to the database
        private string mOriginalLocale;
        private string mOriginalKey;

        ///<summary>Localized display text, never empty and at most 255 characters</summary>
        public string DisplayText
        {
            get { return mDisplayText; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDisplayText != value)
                {
                    mDisplayText = value;
                    if (string.IsNullOrEmpty(mDisplayText)) { mDisplayText = "?"; }
                    if (mDisplayText.Length > 255) { mDisplayText = mDisplayText.Substring(0, 255); }
                    MarkDirty();
                }
            }
        }
        ///<summary>User edited custom version of the display text</summary>
        public string DisplayTextCustom
        {
            get { return mDisplayTextCustom; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDisplayTextCustom != value)
                {
                    mDisplayTextCustom = value;
                    MarkDirty();
                }
            }
        }
        ///<summary>Key is the text that is replaced in the locale text tables inside garronex</summary>
        public string Key
        {
            get { return mKey; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mKey != value)
                {
                    mKey = value;
                    BrokenRules.Assert("KeyRequired", "Error.Object.RequiredFieldEmpty,LocalizedText.Label.Key", "Key", value.Length == 0);
                    MarkDirty();
                }
            }
        }
        ///<summary>Specifies the locale this text is for</summary>
        public string Locale
        {
            get { return mLocale; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mLocale != value)
                {
                    mLocale = value;
                    BrokenRules.Assert("LocaleRequired", "Error.Object.RequiredFieldEmpty,LocalizedText.Label.Locale", "Locale", value.Length == 0);
                    MarkDirty();
                }
            }
        }

        #region Barebones object variables

        public string Created { get { return mCreated.ToString(); } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Used when a change that should not be there is attempted,
        /// this should only happen when the user interface fails to stop operations
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.User")));

        }


        #endregion

        //override the ToString method to present the locale and key
        public override string ToString()
        {
            return "LocalizedText:" + mLocale + mKey;
        }

        //compare based on unique properties in this case Locale and Key
        public override bool Equals(object obj)
        {

            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }
            LocalizedText newObject = (LocalizedText)obj;
            return (mLocale + mKey == newObject.Locale + newObject.Key);

        }
        public override int GetHashCode()
        {
            return (mLocale + mKey).GetHashCode();
        }

        #endregion

        #region Factory Methods

        /// <summary>
        /// Private constructor to require use of factory methods
        /// </summary>
        /// 
        private LocalizedText()
        {
            DisplayText = "";
            Key = "";
            Locale = "";
            mDisplayTextCustom = "";
            //DB related barebones
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }
        /// <summary>
        /// Constructor used by the factory methods,
        /// optionally marks the object as a child
        /// </summary>
        /// <param name="IsChild"></param>
        private LocalizedText(bool IsChild)
        {
            DisplayText = "";
            Key = "";
            Locale = "";
            mDisplayTextCustom = "";
            if (IsChild) { MarkAsChild(); }
            //DB related barebones
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

        /// <summary>
        /// Returns a new business Item
        /// </summary>
        public static LocalizedText NewItem()
        {
            if (AyaBizUtils.Right("Object.LocalizedText") <= 2) { throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.LocalizedText"))); }
            return new LocalizedText(false);
        }

        /// <summary>
        /// Returns a new business child Item
        /// </summary>
        internal static LocalizedText NewItemChild()
        {
            if (AyaBizUtils.Right("Object.LocalizedText") <= 2) { throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.LocalizedText"))); }
            return new LocalizedText(true);
        }

        /// <summary>
        /// Returns existing business Item
        /// </summary>
        /// <param name="Key">Key of the text to retrieve</param>
        /// <param name="Locale">Locale of the text to retrieve</param>
        public static LocalizedText GetItem(string Key, string Locale)
        {
            return (LocalizedText)DataPortal.Fetch(new Criteria(Locale, Key, false));
        }

        /// <summary>
        /// This method, used by the GetList returns existing
        /// business Item child object data only, called internally (not used in data portal)
        /// (This should be used by business code to build child objects without call to the data portal)
        /// </summary>
        /// <param name="dr">Used internally to fetch child object data</param>
        internal static LocalizedText GetItemChild(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.LocalizedText") <= 1) { throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.LocalizedText"))); }
            LocalizedText newChild = new LocalizedText(true);
            newChild.Fetch(dr);
            return newChild;
        }

        /// <summary>
        /// Deletes the business Item identified by given key and locale
        /// </summary>
        /// <param name="Key">Key of the text to delete</param>
        /// <param name="Locale">Locale of the text to delete</param>
        public static void DeleteItem(string Key, string Locale)
        {
            if (AyaBizUtils.Right("Object.LocalizedText") <= 3) { throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.LocalizedText"))); }
            DataPortal.Delete(new Criteria(Locale, Key, false));
        }

        #endregion

        #region Handling updates

        private static void CheckSafeToUpdate(DateTime LastUpdated, string Locale, string Key, System.Data.IDbTransaction tr)
        {
            DBCommandWrapper cmdCheck = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aModified, aModifier FROM aLocalizedText WHERE aLocale=@Locale AND aKey=@Key");
            cmdCheck.AddInParameter("@Locale", System.Data.DbType.String, Locale);
            cmdCheck.AddInParameter("@Key", System.Data.DbType.String, Key);
            SafeDataReader dr = null;
            if (tr != null) { dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdCheck, tr)); }
            else { dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdCheck)); }
            if (dr.Read())
            {
                //Note:  Have to use UTC since M or L date could be still be DateTime.unspecified Kind and DBUtil always assumes UTC
                if (!DBUtil.DatesAreEqualish(DBUtil.ToUTC(LastUpdated), dr.GetSmartDate("aModified").Date))
                {
                    Guid ModifierKey = dr.GetGuid("aModifier");
                    dr.Close();
                    //Get name of user who did it
                    cmdCheck.Command.Parameters.Clear();
                    cmdCheck.AddInParameter("@ID", System.Data.DbType.Guid, ModifierKey);
                    cmdCheck.Command.CommandText = "SELECT aFirstName, aLastName FROM aUser WHERE aID = @ID";
                    dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdCheck));
                    if (dr.Read())
                    {

                        string ModifierName = dr.GetString("aFirstName") + " " + dr.GetString("aLastName");
                        dr.Close();
                        throw new System.Exception(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Address", ModifierName));
                    }
                    dr.Close();
                    throw new System.Exception(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Address", ModifierKey.ToString()));
                }
                else
                {
                    dr.Close();
                    return;
                }
            }
            //perhaps they just deleted it (conceivable...)
            dr.Close();
        }
        #endregion

        #region Data Access

        /// <summary>
        /// This method is used by the public fetch to build 
        /// business data
        /// </summary>
        /// <param name="dr">Sql db data reader to fetch data from</param>
        void Fetch(SafeDataReader dr)
        {
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Locale = dr.GetString("aLocale");
            Key = dr.GetString("aKey");
            DisplayText = dr.GetString("aDisplayText");
            mDisplayTextCustom = dr.GetString("aDisplayTextCustom");
            mOriginalLocale = mLocale;
            mOriginalKey = mKey;
            bReadOnly = AyaBizUtils.Right("Object.LocalizedText") < 3;
            //Make sure the status is set as old now that object is loaded from the DB
            MarkOld();
        }

        /// <summary>
        /// This method, called by the DataPortal, 
        /// returns existing business Item
        /// </summary>
        /// <param name="Criteria">Locale and key on which to retrieve data</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {

                DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT * FROM aLocalizedText WHERE aLocale=@Locale AND aKey=@Key");
                cmd.AddInParameter("@Locale", System.Data.DbType.String, crit.Locale);
                cmd.AddInParameter("@Key", System.Data.DbType.String, crit.Key);
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                if (!dr.Read())
                {
                    DBUtil.ThrowFetchError("LocalizedText: " + crit.Locale + "." + crit.Key);
                }
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                Locale = dr.GetString("aLocale");
                Key = dr.GetString("aKey");
                DisplayText = dr.GetString("aDisplayText");
                DisplayTextCustom = dr.GetString("aDisplayTextCustom");
                mOriginalLocale = mLocale;
                mOriginalKey = mKey;



            }
            finally
            {
                if (dr != null) { dr.Close(); }
            }
            MarkOld();
            //Note: This only applies when the business object is fetched and does not change within the active lifetime of the object
            //if and when security changes the best way is save context and reload object I guess...
            bReadOnly = AyaBizUtils.Right("Object.LocalizedText") < 3;
        }

        /// <summary>
        /// This method, called by the DataPortal, 
        /// inserts, updates or deletes business Item
        /// </summary>
        protected override void DataPortal_Update()
        {
            //Check to make sure data hasn't been externally modified first
            //if mModified date is null it probably is because it's new... I hope...
            if (!base.IsNew) { CheckSafeToUpdate(mModified.Date, mOriginalLocale, mOriginalKey, null); }
            if (base.IsDeleted)
            {
                //This item is new and the user elected to delete it so fake it
                //meaning do nothing since it was never saved.
                if (!base.IsNew)
                {
                    //Only delete it if it is NOT NEW 
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aLocalizedText WHERE aLocale=@Locale AND aKey=@Key");
                    cmd.AddInParameter("@Locale", System.Data.DbType.String, mOriginalLocale);
                    cmd.AddInParameter("@Key", System.Data.DbType.String, mOriginalKey);
                    using (System.Data.IDbConnection conn = DBUtil.DB.GetConnection())
                    {
                        conn.Open();
                        System.Data.IDbTransaction tr = conn.BeginTransaction();
                        try
                        {
                            DBUtil.DB.ExecuteNonQuery(cmd, tr);
                            tr.Commit();
                        }
                        catch
                        {
                            tr.Rollback();
                            throw;
                        }
                        finally
                        {
                            conn.Close();
                        }
                    }
                }
                //Notify Csla that object was marked new?
                MarkNew();
            }
            else
            {
                DateTime dtNow = DBUtil.CurrentWorkingDateTime;
                DBCommandWrapper cmd = null;

                //Do insert or update depending on whether or not this is a newly created object
                if (base.IsNew)
                {
                    cmd = DBUtil.GetCommandFromSQL("INSERT INTO aLocalizedText (aLocale, aKey, aDisplayText, aDisplayTextCustom, aCreated,aModified,aCreator,aModifier) VALUES (@Locale,@Key,@DisplayText,@DisplayTextCustom, @Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {
                    cmd = DBUtil.GetCommandFromSQL("UPDATE aLocalizedText SET aLocale=@Locale, aKey=@Key, aDisplayText=@DisplayText, aDisplayTextCustom=@DisplayTextCustom, aModifier=@CurrentUserID, aModified=@Modified WHERE aLocale=@OriginalLocale AND aKey=@OriginalKey");
                    cmd.AddInParameter("@OriginalLocale", System.Data.DbType.String, mOriginalLocale);
                    cmd.AddInParameter("@OriginalKey", System.Data.DbType.String, mOriginalKey);
                }

                cmd.AddInParameter("@Locale", System.Data.DbType.String, mLocale);
                cmd.AddInParameter("@Key", System.Data.DbType.String, mKey);
                cmd.AddInParameter("@DisplayText", System.Data.DbType.String, mDisplayText);
                cmd.AddInParameter("@DisplayTextCustom", System.Data.DbType.String, mDisplayTextCustom);
                //only one of these will be applied/used depending on insert or update
                if (CurrentUserID != Guid.Empty) { cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID); }
                else { cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, User.AdministratorID); }
                cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow));
                using (System.Data.IDbConnection conn = DBUtil.DB.GetConnection())
                {
                    conn.Open();
                    System.Data.IDbTransaction tr = conn.BeginTransaction();
                    try
                    {
                        DBUtil.DB.ExecuteNonQuery(cmd, tr);
                        //Notify Csla that object has been saved
                        MarkOld();
                        tr.Commit();
                        mOriginalLocale = mLocale;
                        mOriginalKey = mKey;
                    }
                    catch
                    {
                        tr.Rollback();
                        throw;
                    }
                    finally
                    {
                        conn.Close();
                    }
                    //Update this so the user gets the right values for created and modified as soon as possible
                    //Note: that local time is being used, not the server time, so if clocks are off this could be noticeable
                    //since the db time is set in TransactionManager before insert or update executes
                    mModified.Date = dtNow;
                }
                //If this feature is deployed on the server, forcibly rebuild the stoplist so the server uses this new version
                AyaBizUtils.StopList = null;
                AyaBizUtils.LocaleText = null;
            }

            return;
        }

        /// <summary>
        /// Update method used by core manager update
        /// </summary>
        internal void Update(System.Data.IDbTransaction tr)
        {
            if (!this.IsDirty) { return; }
            //Check to make sure data hasn't been externally modified first
            //if mModified date is null it probably is because it's new... I hope...
            if (!base.IsNew) { CheckSafeToUpdate(mModified.Date, mOriginalLocale, mOriginalKey, tr); }

            if (base.IsDeleted)
            {
                //This item is new and the user elected to delete it so fake it
                //meaning do nothing since it was never saved.
                if (!base.IsNew)
                {
                    //Only delete it if it is NOT NEW 
                    DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aLocalizedText WHERE aLocale=@Locale AND aKey=@Key");
                    cmd.AddInParameter("@Locale", System.Data.DbType.String, mOriginalLocale);
                    cmd.AddInParameter("@Key", System.Data.DbType.String, mOriginalKey);
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                }

                //Notify Csla that object was marked new?
                MarkNew();
                return;
            }
            else
            {
                DateTime dtNow = DBUtil.CurrentWorkingDateTime;
                DBCommandWrapper cmd = null;

                //Do insert or update depending on whether or not this is a newly created object
                if (base.IsNew)
                {
                    cmd = DBUtil.GetCommandFromSQL("INSERT INTO aLocalizedText (aLocale, aKey, aDisplayText, aDisplayTextCustom, aCreated,aModified,aCreator,aModifier) VALUES (@Locale,@Key,@DisplayText,@DisplayTextCustom, @Created,@Modified,@CurrentUserID,@CurrentUserID)");
                }
                else
                {
                    cmd = DBUtil.GetCommandFromSQL("UPDATE aLocalizedText SET aLocale=@Locale, aKey=@Key, aDisplayText=@DisplayText, aDisplayTextCustom=@DisplayTextCustom, aModifier=@CurrentUserID, aModified=@Modified WHERE aLocale=@OriginalLocale AND aKey=@OriginalKey");
                    cmd.AddInParameter("@OriginalLocale", System.Data.DbType.String, mOriginalLocale);
                    cmd.AddInParameter("@OriginalKey", System.Data.DbType.String, mOriginalKey);
                }

                cmd.AddInParameter("@Locale", System.Data.DbType.String, mLocale);
                cmd.AddInParameter("@Key", System.Data.DbType.String, mKey);
                cmd.AddInParameter("@DisplayText", System.Data.DbType.String, mDisplayText);
                cmd.AddInParameter("@DisplayTextCustom", System.Data.DbType.String, mDisplayTextCustom);
                //only one of these will be applied/used depending on insert or update
                cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
                cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
                cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow));
                DBUtil.DB.ExecuteNonQuery(cmd, tr);
                //Notify Csla that object has been saved
                MarkOld();
                mOriginalLocale = mLocale;
                mOriginalKey = mKey;
                mModified.Date = dtNow;
            }
            //If this feature is deployed on the server, forcibly rebuild the stoplist so the server uses this new version
            AyaBizUtils.StopList = null;
            AyaBizUtils.LocaleText = null;


            return;
        }


        /// <summary>
        /// This method, called by the DataPortal, 
        /// simply deletes business Item
        /// </summary>
        /// <param name="Criteria">Locale and key on which to delete data</param>
        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aLocalizedText WHERE aLocale=@Locale AND aKey=@Key");
            cmd.AddInParameter("@Locale", System.Data.DbType.String, crit.Locale);
            cmd.AddInParameter("@Key", System.Data.DbType.String, crit.Key);
            using (System.Data.IDbConnection conn = DBUtil.DB.GetConnection())
            {
                conn.Open();
                System.Data.IDbTransaction tr = conn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    conn.Close();
                }
            }
        }

        #endregion

        [Serializable()]
        private class Criteria
        {
            public string Locale;
            public string Key;
            public bool IsChild;
            public Criteria(string _Locale, string _Key, bool _IsChild)
            {
                Locale = _Locale;
                Key = _Key;
                IsChild = _IsChild;
            }
        }
    }
}
