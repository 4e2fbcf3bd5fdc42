/*
 * Models one stored file as a CSLA business object that keeps its bytes in memory and persists
 * them to the aFile table. SetContent records the original length and keeps a compressed copy only
 * when compression makes it smaller. GetContent and WriteToDisk then decompress only when the
 * stored length differs from that original length. Static factory methods check the user's right
 * level before creating, fetching or deleting through DataPortal, which calls the DataPortal_
 * overrides. After a fetch, a right level below 3 turns every property setter into a
 * SecurityException.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.IO;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The file object
    /// </summary>
    [Serializable()]
    public class AyaFile : BusinessBase
    {
        #region Business Methods
        /// <summary>
        /// Identity of the file; Equals, GetHashCode and ToString all derive from it alone, and
        /// Fetch and Delete use it as the key.
        /// </summary>
        private Guid mID;
        private SmartDate mCreated;
        private SmartDate mModified;
        //object creator and modifier
        private Guid mCreator;
        private Guid mModifier;
        private Guid mRootObjectID=Guid.Empty;
        private RootObjectTypes mRootObjectType;
        private AyaFileType mFileType;
        private string mName;
        /// <summary>
        /// Holds either the raw bytes or their compressed form; which one is told only by comparing
        /// its length with mFileSize.
        /// </summary>
        private byte[] mContent;
        /// <summary>
        /// Length of the uncompressed content, set by SetContent or read from AFileSize on fetch.
        /// </summary>
        private int mFileSize;
        private int mFileSizeStored;

        /// <summary>
        /// Set only at the end of DataPortal_Fetch, so new objects and the fetch itself can always
        /// assign properties.
        /// </summary>
        private bool bReadOnly;
        //
        //CONSTRUCTION
        //
        private AyaFile()
        {
            // A fresh Guid lets a new object be saved by INSERT without asking the database for a
            // key.
            mID = Guid.NewGuid();

            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();

            mCreator = Guid.Empty;
            mModifier = Guid.Empty;

            // Going through the setter changes mName from null to an empty string, so the
            // NameRequired rule is broken and a new file stays invalid until it is named.
            this.Name = "";

            this.RootObjectID = Guid.Empty;
            this.RootObjectType = RootObjectTypes.Nothing;
            mFileType = AyaFileType.WikiFile;

            mFileSize = 0;
        }

        public Guid ID { get { return mID; } }
        public string Created { get { return mCreated.ToString(); } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        public Guid RootObjectID
        {
            get { return mRootObjectID; }
            set
            {
                // The return after ThrowSetError is never reached, because that helper always
                // throws.
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRootObjectID != value)
                {
                    mRootObjectID = value;
                    // The rule is broken whenever the file is attached to no root object, that is,
                    // when the ID is Guid.Empty.
                    BrokenRules.Assert("RootObjectID", "Error.Object.RequiredFieldEmpty,AyaFile.Label.RootObjectID", "RootObjectID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }

        public RootObjectTypes RootObjectType
        {
            get { return mRootObjectType; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRootObjectType != value)
                {
                    mRootObjectType = value;
                    BrokenRules.Assert("RootObjectType", "Error.Object.RequiredFieldEmpty,AyaFile.Label.RootObjectType", "RootObjectType", value == RootObjectTypes.Nothing);
                    MarkDirty();
                }
            }
        }

        public AyaFileType FileType
        {
            get { return mFileType; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mFileType != value)
                {
                    mFileType = value;
                    MarkDirty();
                }
            }
        }

        public string Name
        {
            get { return mName; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;
                    // Two independent rules: an empty name and a name over 255 characters each
                    // mark the object invalid; a 255-character name passes both.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,AyaFile.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,AyaFile.Label.Name", "Name", (value.Length > 255));
                    MarkDirty();
                }
            }
        }

        public int FileSize
        {
            get { return mFileSize; }
        }

        public int FileSizeStored
        {
            get { return mFileSize; }
        }

        /// <summary>
        /// With a 1000-byte file stored as 400 compressed bytes, the lengths differ and the data is
        /// decompressed; a stored length of 1000 means the raw bytes were kept. Calling this before
        /// any content is set or fetched throws, since mContent is still null.
        /// </summary>
        public MemoryStream GetContent()
        {
            //decompress or return?
            if (mContent.Length == mFileSize)
                return new MemoryStream(mContent);
            else
                return new MemoryStream(AyaBizUtils.Decompress(mContent));
        }

        public void SetContent(Stream mStream)
        {
            //max 50MB for WIKI or service request or other type upload
            long m = AyaBizUtils.GlobalSettings.MaxFileSizeMB * 1048576;
            if (m > (50 * 1048576)) m = (50 * 1048576);

            if (mStream.Length > m)
                throw new AyAyaFileTooLargeException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("AyaFile.Error.FileTooLarge"), AyaBizUtils.FileSizeDisplay(m)));

            mFileSize = (int)mStream.Length;
            // Rewinds so the whole stream is read even if the caller left its position at the end.
            mStream.Position = 0;

            //read file in
            Byte[] bData = new Byte[mStream.Length];
            mStream.Read(bData, 0, (int)mStream.Length);

            mContent = AyaBizUtils.Compress(bData);
            // Compressed bytes are kept only when strictly smaller than the original; otherwise
            // the raw copy is kept so that GetContent sees equal lengths and skips decompression.
            if (mContent.Length >= mFileSize)
                mContent = bData;

            this.MarkDirty();
        }

        /// <summary>
        /// Same size limit and compression rule as the stream overload, applied to an array already
        /// in memory.
        /// </summary>
        public void SetContent(Byte[] bData)
        {
            //max 50MB for WIKI or service request or other type upload
            long m = AyaBizUtils.GlobalSettings.MaxFileSizeMB * 1048576;
            if (m > (50 * 1048576)) m = (50 * 1048576);

            if (bData.Length > m)
                throw new AyAyaFileTooLargeException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("AyaFile.Error.FileTooLarge"), AyaBizUtils.FileSizeDisplay(m)));

            mFileSize = bData.Length;
            mContent = AyaBizUtils.Compress(bData);
            if (mContent.Length >= mFileSize)
                mContent = bData;

            this.MarkDirty();
        }

	/// <summary>
	/// sPath must be non-empty after trimming, because its last character is indexed to add a
	/// trailing separator. The returned string is the folder with the chosen name appended, not the
	/// normalized form.
	/// </summary>
	public string WriteToDisk(string sPath,string sName)
	{
		FileStream Stream=null;

                sPath = sPath.Trim();
                if (sPath[sPath.Length - 1] != Path.DirectorySeparatorChar)
                    sPath += Path.DirectorySeparatorChar;

		string sFolder=Path.GetFullPath(sPath);

		// An empty or null sName falls back to the stored file name.
		if(string.IsNullOrEmpty(sName))
			sPath+=mName;
		else
			sPath+=sName;

		string sFullPath=Path.GetFullPath(sPath);
		// The resolved path must be longer than the folder and start with it, case-insensitively.
		// For example, folder C:\out\ with name ..\x.txt resolves to C:\x.txt, which fails the
		// prefix test and throws.
		if(sFullPath.Length<=sFolder.Length || !sFullPath.StartsWith(sFolder, StringComparison.OrdinalIgnoreCase))
			throw new ArgumentException("File name must refer to a file within the target folder", "sName");

		try
		{
			Stream=File.Create(sPath);
		// Same length test as GetContent: equal lengths mean mContent is raw and is written
		// directly.
		if(mContent.Length==mFileSize)
			{
				Stream.Write(mContent,0,mContent.Length);
				Stream.Close();
			}
		else
			{
				Byte[] bData=AyaBizUtils.Decompress(mContent);
				Stream.Write(bData,0,bData.Length);
				Stream.Close();
			}
		}//TRY
		finally //make SURE the stream is CLEANLY closed
		{
			// Dispose runs even when Write throws, so the file handle is released on every path.
			if(Stream!=null)
				Stream.Dispose();
		}
		return sPath;//return full path name of file
	}

        public string mimeType
        {
            // The MIME type comes only from the extension of the stored name, so renaming the file
            // changes it.
            get { return AyaMimeTypeMap.GetMimeType(System.IO.Path.GetExtension(mName)); }
        }

        //HELPER METHODS
        private void ThrowSetError()
        {
            // Both message parts are localized: the error template and the object's display name.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.AyaFile")));
        }
        public override string ToString()
        {
            return "AyaFile" + mID.ToString();
        }

        #region Standard stuff
        public override bool Equals(object obj)
        {
            // Objects of a different runtime type never compare equal, even with the same ID.
            if (obj == null || this.GetType() != obj.GetType())
                return false;
            AyaFile c = (AyaFile)obj;
            return mID == c.mID;
        }

        public override int GetHashCode()
        {
            // Hashes the same string ToString builds, so two files with equal IDs hash alike, as
            // Equals requires.
            return ("AyaFile" + mID.ToString()).GetHashCode();
        }

        #endregion
        #endregion

        //SHARED METHODS
        #region Shared

        /// <summary>
        /// Create a new instance of the file object
        /// </summary>
        public static AyaFile NewItem()
        {
            // Creation needs a right level above 2, the same threshold used by CanWrite.
            if (AyaBizUtils.Right("Object.AyaFile") > 2)
                return new AyaFile();

            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.AyaFile")));
        }

        /// <summary>
        /// Criteria for object retreival, e.g. the object's ID
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Exactly one of the two IDs is meant to be non-empty; DataPortal_Delete picks its
            /// query by testing WikiPageID first.
            /// </summary>
            public Guid ID { get; set; }
            public Guid WikiPageID { get; set; }
            public Criteria(Guid ID, Guid WikiPageID)
            {
                this.ID = ID;
                this.WikiPageID = WikiPageID;
            }
        }

        /// <summary>
        /// Retrieve a single file by it's ID
        /// </summary>
        /// <param name="ID">The ID of the object you wish to retreive</param>
        public static AyaFile GetItem(Guid ID)
        {
            // Guid.Empty for WikiPageID sends DataPortal_Delete and Fetch down the single-ID path.
            return (AyaFile)DataPortal.Fetch(new Criteria(ID, Guid.Empty));
        }

        /// <summary>
        /// Delete a single file by it's ID
        /// </summary>
        /// <param name="ID">The ID of the object you wish to delete</param>
        public static void DeleteItem(Guid ID)
        {
            DataPortal.Delete(new Criteria(ID, Guid.Empty));
        }

        //delete all embedded wiki image files attached to a wiki page id
        public static void DeleteAllEmbeddedImagesInWikiPage(Guid WikiPageID)
        {
            // Passing Guid.Empty as ID makes DataPortal_Delete remove every row rooted at the page
            // ID whose file type is 1.
            DataPortal.Delete(new Criteria(Guid.Empty, WikiPageID));
        }

        public static string GetAndWriteFileToDisk(Guid ID, string sPath, string sName)
        {
            // Fetches the record, including its full content, then writes it with WriteToDisk's
            // folder check and name fallback.
            return AyaFile.GetItem(ID).WriteToDisk(sPath, sName);
        }

        #region Security
        public static bool CanRead
        {
            get
            {
                // Reading needs a right level above 1, one level below what writing needs.
                if (AyaBizUtils.Right("Object.AyaFile") > 1)
                    return true;
                else
                    return false;
            }
        }
        public static bool CanWrite
        {
            get
            {
                if (AyaBizUtils.Right("Object.AyaFile") > 2)
                    return true;
                else
                    return false;
            }
        }
        #endregion

        public static Guid GetIDFromName(string Name)
        {
            // Looks up the ID of the record whose ANAME column matches Name.
            return GuidFetcher.GetItem("AFILE", "ANAME", Name);
        }
        #endregion

	#region CSLA required overrides (DataPortal_x methods)
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // No matching row makes ThrowFetchError raise an exception, so the code below
                // always has a row to read.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aFile WHERE aID=@ID;", crit.ID);
                if (!dr.Read())
                    DBUtil.ThrowFetchError("AyaFile ID: " + crit.ID.ToString());

                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                // Assigning through the setters rather than the fields re-runs the broken-rule
                // checks on loaded data; this works because bReadOnly is still false until the end
                // of the fetch.
                Name = dr.GetString("aName");
                mFileSize = (int)dr.GetInt32("AFileSize");
                RootObjectID = dr.GetGuid("aRootObjectID");
                RootObjectType = (RootObjectTypes)dr.GetInt16("aRootObjectType");
                FileType = (AyaFileType)dr.GetInt16("aFileType");
                // The stored byte count sizes the buffer, so GetBytes copies exactly the persisted
                // content, compressed or not.
                mFileSizeStored = (int)dr.GetInt32("aFObjectSize");
                mContent = new byte[mFileSizeStored];
                //read into savebyte
                dr.GetBytes("aFObject", 0, mContent, 0, mContent.Length);

                if (dr != null)					//MUST close before doing any other db operation in here on same connection
                    dr.Close();
            }//END TRY
            finally
            {
                if (dr != null)
                    dr.Close();
            }
            // Clears the new and dirty flags that the setters raised while loading.
            MarkOld();

            // A right level of 1 or 2 allows reading but makes every later setter throw.
            bReadOnly = AyaBizUtils.Right("Object.AyaFile") < 3;
        }

        protected override void DataPortal_Update()
        {
            // Existing rows are checked against the last modified time to detect concurrent edits
            // before anything is written.
            if (!this.IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aFile");//Throws DBConcurrencyException

            if (this.IsDeleted)
                throw new NotSupportedException("AyaFile->Update->Delete: not supported for this object, call the static/shared AyaFile.DeleteItem() method instead");

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            //do an insert or an update depending on if item is new or not
            DBCommandWrapper cmd = null;
            // New objects are inserted with the current user as both creator and modifier; updates
            // leave the created and creator columns untouched.
            if (this.IsNew)
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aFile (aID, aCreated,aModified,aCreator,aModifier, aRootObjectID, aRootObjectType, aFileType, aName, aFileSize, aFObject,aFObjectSize) VALUES (@ID,@Created,@Modified,@CurrentUserID,@CurrentUserID, @RootObjectID,@RootObjectType, @FileType, @Name,@FileSize,@FObject,@FObjectSize)");
            else
                cmd = DBUtil.GetCommandFromSQL("UPDATE aFile SET aID=@ID, aModified=@Modified,aModifier=@CurrentUserID, aRootObjectID=@RootObjectID,aRootObjectType=@RootObjectType, aFileType=@FileType, aName=@Name, aFileSize=@FileSize, aFObject=@FObject,aFObjectSize=@FObjectSize WHERE aID=@ID");
            
            cmd.AddInParameter("@ID", System.Data.DbType.Guid, mID);
            cmd.AddInParameter("@Name", System.Data.DbType.String, this.mName);
            cmd.AddInParameter("@RootObjectID", System.Data.DbType.Guid,mRootObjectID);
            cmd.AddInParameter("@RootObjectType", System.Data.DbType.Int16, (int)mRootObjectType);
            cmd.AddInParameter("@Filetype", System.Data.DbType.Int16, (int)this.mFileType);
            cmd.AddInParameter("@FileSize", System.Data.DbType.Int32, this.mFileSize);
            cmd.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, this.CurrentUserID);
            // Dates are held locally in the object and converted to UTC for storage, the reverse
            // of DBUtil.ToLocal in the fetch.
            cmd.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            cmd.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow));
            cmd.AddInParameter("@FObject", System.Data.DbType.Object, this.mContent);
            // Records the length of mContent as stored, so a later fetch can size its buffer and
            // GetContent can tell compressed from raw.
            cmd.AddInParameter("@FObjectSize", System.Data.DbType.Int32, this.mContent.GetLength(0));
            //execute the SQL in a transaction and update object state
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);//ExecuteNonQuery throws error if not successful
                    // The object is marked old before Commit, so a failing Commit still reaches
                    // the catch block and rolls back.
                    MarkOld();//Mark the business object old so it can be edited again
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    //Exception causes object to remain new/dirty so it can be tried again
                    throw;
                }
                finally
                {
                    cn.Close();//close connection          
                }
                // Runs only after a successful commit, so the next concurrency check compares
                // against the time that was just written.
                mModified.Date = dtNow;
            }//using
        }

        protected override void DataPortal_Delete(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            DBCommandWrapper cmd = null;
            // A non-empty WikiPageID takes priority over ID and deletes all matching rows in one
            // statement.
            if (crit.WikiPageID != Guid.Empty)
            {
                cmd = DBUtil.GetCommandFromSQL("DELETE FROM aFile WHERE aRootObjectID = @ID AND aFileType=1");
                cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.WikiPageID);
            }
            else
            {
                cmd = DBUtil.GetCommandFromSQL("DELETE FROM aFile WHERE aID = @ID;");
                cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ID);
            }
            using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    // Deleting an ID with no row affects nothing and completes without error
                    // unless ExecuteNonQuery raises one.
                    DBUtil.DB.ExecuteNonQuery(cmd, tr);//ExecuteNonQuery throws error if not successful
                    tr.Commit();
                }
                catch
                {
                    tr.Rollback();
                    //Exception causes object to remain new/dirty so it can be tried again
                    throw;
                }
                finally
                {
                    cn.Close();//close connection
                }
            }//using
        }
        #endregion

        /// <summary>
        /// Overriding property return of broken rules base object because
        /// simple rule for class is not applicable because no parent passed
        /// to populate the foreign key fields, such as contract id on
        /// workorder objects
        /// These all need overridden due to weird behaviour
        /// if base.IsValid etc. are referred to directly rather
        /// than the return values of the virtual bases in the
        /// classes below this one for some reason.
        /// </summary>
        public override bool IsValid { get { return base.IsValid; } }
        public override bool IsDirty { get { return base.IsDirty; } }    
    }
}
