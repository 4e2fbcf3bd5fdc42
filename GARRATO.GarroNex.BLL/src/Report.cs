/*
 * Holds one stored report layout: its name, report key, active flag, audit fields and layout
 * bytes, loaded, saved and deleted through the CSLA data portal. Static factories check the user's
 * "Object.Report" right before creating, fetching or deleting. A fetched report becomes read-only
 * for users below read-write, and then every setter throws. The layout lives in a byte array that
 * callers read and replace as streams. A save writes the array and its length in one transaction,
 * then records the save time for the next concurrency check.
 */
using System;
using System.Data;
using System.IO;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// A stored report layout (report designer format) for one report key
	/// </summary>
	[Serializable()]
	public class Report : BusinessBase
	{
        #region Fields

        /// <summary>
        /// Set only by DataPortal_Fetch, from the user's right. The setters and SetReportContent
        /// check it before changing anything.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private bool mActive = true;
        private string mName = "";
        private string mReportKey = "";
        private int mReportSize;
        private byte[] mReportContent = new byte[0];

        #endregion

        #region Business Methods

        public Guid ID { get { return mID; } }
        public string Created { get { return mCreated.ToString(); } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        public bool Active
        {
            get { return mActive; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }

        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mName != value)
                {
                    mName = value;
                    // The rules are evaluated only when the value changes. An empty or null name
                    // breaks NameRequired, and a name over 255 characters breaks NameLength.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Report.Label.Name", "Name", string.IsNullOrEmpty(value));
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Report.Label.Name", "Name", value != null && value.Length > 255);
                    MarkDirty();
                }
            }
        }

        public string ReportKey
        {
            get { return mReportKey; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mReportKey != value)
                {
                    mReportKey = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Size in bytes of the layout
        /// </summary>
        public int ReportSize
        {
            get { return mReportSize; }
            set
            {
                if (bReadOnly) ThrowSetError();
                // A value set here lasts only until the next save, which stores the content length
                // and then resets this field to it.
                if (mReportSize != value)
                {
                    mReportSize = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// The layout as a stream positioned at its start
        /// </summary>
        public MemoryStream GetReportContent()
        {
            // The stream is read-only and wraps the object's own array. It starts at position 0
            // and shows the current content until SetReportContent replaces the array.
            return new MemoryStream(mReportContent, false);
        }

        public void SetReportContent(Stream content)
        {
            if (bReadOnly) ThrowSetError();
            MemoryStream ms = new MemoryStream();
            // A seekable stream is rewound so the whole layout is copied. A non-seekable one is
            // copied from wherever it currently stands.
            if (content.CanSeek) content.Position = 0;
            content.CopyTo(ms);
            mReportContent = ms.ToArray();
            mReportSize = mReportContent.Length;
            MarkDirty();
        }

        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Report")));
        }

        public override string ToString()
        {
            return "Report" + mID.ToString();
        }

        /// <summary>
        /// Equality depends only on the ID and the exact runtime type, so two loaded copies of the
        /// same report compare equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || this.GetType() != obj.GetType())
                return false;
            return mID == ((Report)obj).mID;
        }

        public override int GetHashCode()
        {
            // Hashes the same text ToString returns, so equal IDs give equal hashes.
            return ("Report" + mID.ToString()).GetHashCode();
        }

        #endregion

        #region Static methods

        private Report()
        {
            // A new report gets a fresh ID and a creation time of now. Its name starts empty, so
            // NameRequired is asserted broken until a name is set.
            mID = Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Report.Label.Name", "Name", true);
        }

        public static Report NewItem()
        {
            // Creating needs a right above ReadOnly, fetching above NoAccess and deleting above
            // ReadWrite. These checks rely on the order of the SecurityLevelTypes values.
            if (AyaBizUtils.Right("Object.Report") > (int)SecurityLevelTypes.ReadOnly)
                return new Report();
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Report")));
        }

        /// <summary>True when the current user may open reports (the same right GetItem asks)</summary>
        public static bool UserCanViewReports
        {
            get { return AyaBizUtils.Right("Object.Report") > (int)SecurityLevelTypes.NoAccess; }
        }

        public static Report GetItem(Guid ID)
        {
            if (AyaBizUtils.Right("Object.Report") > (int)SecurityLevelTypes.NoAccess)
                return (Report)DataPortal.Fetch(new Criteria(ID));
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Report")));
        }

        public static void DeleteItem(Guid ID)
        {
            if (AyaBizUtils.Right("Object.Report") > (int)SecurityLevelTypes.ReadWrite)
                DataPortal.Delete(new Criteria(ID));
            else
                throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Report")));
        }

        /// <summary>
        /// Writes the layout of a stored report to a file
        /// </summary>
        public static void ExportLayout(Guid ID, string FileName)
        {
            Report r = GetItem(ID);
            // GetItem applies the view right first. The raw layout bytes are then written,
            // replacing any file of that name.
            File.WriteAllBytes(FileName, r.mReportContent);
        }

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

        #region DAL DATA ACCESS

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // A missing row is passed to DBUtil.ThrowFetchError before any field is read.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aReport WHERE aID=@ID;", crit.ID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("Report ID: " + crit.ID.ToString());

                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mActive = dr.GetBoolean("AACTIVE");
                mName = dr.GetString("aName");
                mReportKey = dr.GetString("aReportKey");
                mReportSize = dr.GetInt32("aReportSize");
                // The array is sized from the stored aReportSize, and exactly that many bytes are
                // read from offset 0. For example, a stored size of 2048 allocates 2048 bytes and
                // copies the first 2048 of the column. A size of 0 leaves an empty array and the
                // content column unread.
                mReportContent = new byte[mReportSize];
                if (mReportSize > 0)
                    dr.GetBytes(dr.GetOrdinal("aReportContent"), 0, mReportContent, 0, mReportSize);
            }
            finally
            {
                if (dr != null) dr.Close();
            }
            // The fields were filled directly, bypassing the setters, so the name rule is asserted
            // again here. MarkOld makes the next save an UPDATE instead of an INSERT.
            BrokenRules.Assert("NameRequired", "", "Name", string.IsNullOrEmpty(mName));
            MarkOld();
            // Read-only is decided after the load, from the right of the user who fetched the
            // report.
            bReadOnly = AyaBizUtils.Right("Object.Report") < (int)SecurityLevelTypes.ReadWrite;
        }

        protected override void DataPortal_Update()
        {
            // A deleted report is removed from the database only if it was ever saved. MarkNew
            // then leaves the object as an unsaved new one.
            if (IsDeleted)
            {
                if (!IsNew)
                    DataPortal_Delete(new Criteria(mID));
                MarkNew();
                return;
            }
            // Only existing rows are checked, before anything is written, using the modified time
            // read at fetch or set by the last save.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aReport");

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cmd;
            // INSERT records the current user as both creator and modifier. UPDATE leaves aCreated
            // and aCreator untouched.
            if (IsNew)
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aReport (aID, AACTIVE, aName, aReportKey, aReportSize, aReportContent, aCreated, aModified, aCreator, aModifier) VALUES (@ID, @Active, @Name, @ReportKey, @ReportSize, @ReportContent, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
            else
                cmd = DBUtil.GetCommandFromSQL("UPDATE aReport SET AACTIVE=@Active, aName=@Name, aReportKey=@ReportKey, aReportSize=@ReportSize, aReportContent=@ReportContent, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            cmd.AddInParameter("@ID", DbType.Guid, mID);
            cmd.AddInParameter("@Active", DbType.Boolean, mActive);
            cmd.AddInParameter("@Name", DbType.String, mName);
            cmd.AddInParameter("@ReportKey", DbType.String, mReportKey);
            cmd.AddInParameter("@ReportSize", DbType.Int32, mReportContent.Length);
            cmd.AddInParameter("@ReportContent", DbType.Binary, mReportContent);
            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // Times are stored in UTC and converted back to local time on fetch.
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    // On failure the transaction is rolled back and the exception rethrown. The
                    // steps after the using block are then skipped, so the object keeps its new or
                    // dirty state.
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
                    cn.Close();
                }
            }
            MarkOld();
            mReportSize = mReportContent.Length;
            // The local save time becomes the new modified time, which the next CheckSafeToUpdate
            // uses.
            mModified.Date = dtNow;
        }

        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // Runs in its own transaction. The data portal calls it for DeleteItem, and
            // DataPortal_Update calls it for a deleted report that was already saved.
            DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aReport WHERE aID=@ID;");
            cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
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
                    cn.Close();
                }
            }
        }

        #endregion
	}
}
