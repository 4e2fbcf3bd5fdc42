using System;
using System.Text;
using System.ComponentModel;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Minor Class xContactPhone.
    /// This is a generated <see cref="xContactPhone"/> business object. 
    /// </summary>
    [Serializable()]
    public class xContactPhone : BusinessBase
    {

        #region "Declarations"
        //Private declarations 

        private bool bReadOnly = false;
        private System.Guid mID;
        private System.Guid mCreator;
        private System.Guid mModifier;
        private SmartDate mCreated;
        private SmartDate mModified;
        private System.Guid mContactID;
        private bool mPhoneDefault;
        private ContactPhoneTypes mContactPhoneType;
        private string mPhoneNumber = "";
        private string mPhoneAreaCode = "";
        private string mPhoneCountryCode = "";
        private string mPhoneExtension = "";
        #endregion

        #region "Constructor"
        private xContactPhone()
        {// require use of factory methods
            bReadOnly = false;
            /* workaround for possible .NET bug where it is not calling MarkAsChild in generated code so we do it here */
            MarkAsChild();
            mID = System.Guid.NewGuid();
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
        }
        #endregion
        #region "Properties"
        /// <summary>
        /// Created Date
        /// </summary> 
        public string Created { get { return mCreated.ToString(); } }
    
        /// <summary>
        /// Creator Guid
        /// </summary> 
        public System.Guid Creator { get { return mCreator; } }
    
        /// <summary>
        /// Modified Date
        /// </summary> 
        public string Modified { get { return mModified.ToString(); } }
    
        /// <summary>
        /// Modifier Guid
        /// </summary> 
        public System.Guid Modifier { get { return mModifier; } }
    
        /// <summary>
        /// ID
        /// </summary> 
        public System.Guid ID { get { return mID; } }

        /// <summary>
        /// Sets and gets the ContactPhoneType property.
        /// </summary>
        public ContactPhoneTypes ContactPhoneType
        {
            get { return mContactPhoneType; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mContactPhoneType != value)
	            {
	                mContactPhoneType = value;
                    MarkDirty();
	            }
	        }
        }
    
    
        /// <summary>
        /// Returns ContactPhone Label as string
        /// </summary>
        public string ContactPhoneTypeString
        {
            get { return GetContactPhoneTypeString(this.ContactPhoneType); }
        }
    

        /// <summary>
        /// Returns Full Phone as single string type PhoneNumber
        /// </summary>
        public string FullPhoneRecord
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(AyaBizUtils.SS("", this.ContactPhoneTypeString, ": "));
                sb.Append(AyaBizUtils.SS("+", PhoneCountryCode, " "));
                sb.Append(AyaBizUtils.SS("(", PhoneAreaCode, ") "));
                sb.Append(AyaBizUtils.SS("", PhoneNumber, " "));
                sb.Append(AyaBizUtils.SS("[", PhoneExtension, "]"));
                return sb.ToString();
            }//eoc
        }
        public string NumberOnlyFullPhoneRecord
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(AyaBizUtils.SS("+", PhoneCountryCode, " "));
                sb.Append(AyaBizUtils.SS("(", PhoneAreaCode, ") "));
                sb.Append(AyaBizUtils.SS("", PhoneNumber, " "));
                sb.Append(AyaBizUtils.SS("[", PhoneExtension, "]"));
                return sb.ToString();
            }//eoc
        }

        /// <summary>
        /// Sets and gets the PhoneCountryCode property.
        /// </summary>
        public string PhoneCountryCode
        {
            get { return mPhoneCountryCode; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneCountryCode != value)
	            {
	                mPhoneCountryCode = value;
                    MarkDirty();
	            }
	        }
        }
    
        /// <summary>
        /// Sets and gets the PhoneExtension property.
        /// </summary>
        public string PhoneExtension
        {
            get { return mPhoneExtension; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneExtension != value)
	            {
	                mPhoneExtension = value;
                    MarkDirty();
	            }
	        }
        }
    
        /// <summary>
        /// Sets and gets the ContactID property.
        /// </summary>
        public System.Guid ContactID
        {
            get { return mContactID; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mContactID != value)
	            {
	                mContactID = value;
                    MarkDirty();
	            }
	        }
        }
    
        /// <summary>
        /// Sets and gets the PhoneAreaCode property.
        /// </summary>
        public string PhoneAreaCode
        {
            get { return mPhoneAreaCode; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneAreaCode != value)
	            {
	                mPhoneAreaCode = value;
                    MarkDirty();
	            }
	        }
        }
    
        /// <summary>
        /// Sets and gets the PhoneNumber property.
        /// </summary>
        public string PhoneNumber
        {
            get { return mPhoneNumber; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneNumber != value)
	            {
	                mPhoneNumber = value;
                    MarkDirty();
	            }
	        }
        }
    
        /// <summary>
        /// Sets and gets the PhoneDefault property.
        /// </summary>
        public bool PhoneDefault
        {
            get { return mPhoneDefault; }
            set
	        {
	            if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneDefault != value)
	            {
	                mPhoneDefault = value;
                    MarkDirty();
	            }
	        }
        }
    
        internal bool internalPhoneDefault
        {
           set
           {
               if (bReadOnly)
	            {
	                ThrowSetError();
	                return;
	            }
	            if (mPhoneDefault != value)
	            {
	                mPhoneDefault = value;
                    MarkDirty();
	            }
	        }
        }
    

        //private methods
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.xContactPhone")));
        }
        #endregion

        #region "Misc framework overrides"
        //Base Overrides 
        public override string ToString()
        {//it is up to each item to make it's own ToString and this is only used in some cases but 99% of the time the object itself is used.
            return "ContactPhone" + mID.ToString();
        }
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }
            xContactPhone cast = (xContactPhone)obj;
            return (mID == cast.mID);
        }
        public override int GetHashCode()
        {
            return ("ContactPhone" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region "Search Enhancements (Keyword, Full text etc)"

        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            return default(SearchResult);
        }



        #endregion

        #region "Static factory methods"

        /// <summary>
        /// Factory method. Returns a display string for the ContactPhoneTypesEnum value passed
        /// </summary>
        /// <param name="pType">The <see cref="ContactPhoneTypes">value</see> to retrieve the display string for</param>
        /// <returns></returns>
        public static string GetContactPhoneTypeString(ContactPhoneTypes pType)
        {
            switch (pType)
            {
                case ContactPhoneTypes.Business:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Business");
                case ContactPhoneTypes.Fax:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Fax");
                case ContactPhoneTypes.Home:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Home");
                case ContactPhoneTypes.Mobile:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Mobile");
                case ContactPhoneTypes.Pager:
                    return LocalizedTextTable.GetLocalizedTextDirect("ContactPhone.Label.ContactPhoneType.Pager");
                default://unknown
                    return "UNKNOWN CONTACT PHONE TYPE";
            }//eos
        }//eoc


        #endregion

        #region "Data Access functions"

        /*
            To properly use the security facility UserRight logic and use of CurrentUser object 
            from a data access point of view is taken into account for these methods
        */



        internal static xContactPhone NewItem(xContact obj)
        {
            //Permission cascade check
            if (AyaBizUtils.Right(obj.RootObjectType) > (int)SecurityLevelTypes.ReadOnly)
            {
                xContactPhone thisObject = new xContactPhone();
                thisObject.mContactID = obj.ID;
                return thisObject;
            }
            else
            {//User cannot create this type of record at all
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.xContactPhone")));
            }

        }

        internal static xContactPhone GetItem(CSLA.Data.SafeDataReader dr, RootObjectTypes RootObject)
        {
            //permission cascade check
            if (AyaBizUtils.Right(RootObject) > (int)SecurityLevelTypes.NoAccess)
            {
                xContactPhone thisObject = new xContactPhone();
                thisObject.Fetch(dr,RootObject);
                return thisObject;
            }
            else
            {//user cannot retrieve this type of record at all
                throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.xContactPhone")));
            }
        }
        private void Fetch(CSLA.Data.SafeDataReader dr, RootObjectTypes RootObject)
        {//load data
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mContactID = dr.GetGuid("aContactID");
            mContactPhoneType = (ContactPhoneTypes)dr.GetInt16("aContactPhoneType");
            mID = dr.GetGuid("aID");
            mPhoneAreaCode = dr.GetString("aPhoneAreaCode");
            mPhoneCountryCode = dr.GetString("aPhoneCountryCode");
            mPhoneDefault = dr.GetBoolean("aPhoneDefault");
            mPhoneExtension = dr.GetString("aPhoneExtension");
            mPhoneNumber = dr.GetString("aPhoneNumber");
            bReadOnly = AyaBizUtils.Right(RootObject) < (int)SecurityLevelTypes.ReadWrite;
            //tell business framework that this is old
            MarkOld();
        }

        internal void Update(xContact obj, IDbTransaction tr)
        {
            if (!this.IsNew)
            {
                //Check for stale data before attempting update or delete
                DBUtil.CheckSafeToUpdateInsideTransaction(this.mModified.Date, mID, "aContactPhone", tr);
            }

            if (!this.IsDirty)
                return;

            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    DBCommandWrapper deleteCommand = null;

                    deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aContactPhone WHERE aID=@ID;");
                    deleteCommand.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, tr);

                    //Remove logically links in side table for keywords
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.ContactPhone, this.mID);

                }
                //tell business framework that this is new
                this.MarkNew();
            }
            else
            {

                //save current date/time as object modified date

                System.DateTime UTCTimeNow = DBUtil.CurrentWorkingDateTime;

                DBCommandWrapper command = null;

                if (this.IsNew)
                {//new record

                    command = DBUtil.GetCommandFromSQL("INSERT INTO aContactPhone (aID, aContactID, aPhoneDefault, aContactPhoneType, aPhoneNumber, aPhoneAreaCode, aPhoneCountryCode, aPhoneExtension, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@ContactID,@PhoneDefault,@ContactPhoneType,@PhoneNumber,@PhoneAreaCode, @PhoneCountryCode,@PhoneExtension,@Created,@Modified,@CurrentUserID,@CurrentUserID);");

                }//eo if new rec         

                else
                {//update record

                    command = DBUtil.GetCommandFromSQL("UPDATE aContactPhone SET aID=@ID, aContactID=@ContactID, aPhoneDefault=@PhoneDefault, aContactPhoneType=@ContactPhoneType, aPhoneNumber=@PhoneNumber, aPhoneAreaCode=@PhoneAreaCode, aPhoneCountryCode=@PhoneCountryCode, aPhoneExtension=@PhoneExtension, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");

                }

                command.AddInParameter("@ID", DbType.Guid, mID);
                command.AddInParameter("@CurrentUserID", DbType.Guid, this.CurrentUserID);
                command.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(this.mCreated.Date));
                command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(UTCTimeNow));

                //contactid parent guid
                command.AddInParameter("@ContactID", DbType.Guid, mContactID);
                //contactphonetype 
                command.AddInParameter("@ContactPhoneType", DbType.Int16, (int)mContactPhoneType);
                //phoneareacode 
                command.AddInParameter("@PhoneAreaCode", DbType.String, mPhoneAreaCode);
                //phonecountrycode 
                command.AddInParameter("@PhoneCountryCode", DbType.String, mPhoneCountryCode);
                //phonedefault 
                command.AddInParameter("@PhoneDefault", DbType.Boolean, mPhoneDefault);
                //phoneextension 
                command.AddInParameter("@PhoneExtension", DbType.String, mPhoneExtension);
                //phonenumber 
                command.AddInParameter("@PhoneNumber", DbType.String, mPhoneNumber);

                DBUtil.DB.ExecuteNonQuery(command, tr);

                //Update logically linked keywords
                DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.ContactPhone, this.IsNew, AyaBizUtils.Break(false,mPhoneCountryCode,mPhoneAreaCode,mPhoneExtension,mPhoneNumber));
                
                //tell business framework that this is old
                this.MarkOld();
                //update modified for caller
                this.mModified.Date = UTCTimeNow;

            }//eo section: if this record is marked for deletion
        }//eo Update


        #endregion //"Data Access functions"
        #region "Web services support functions"

        #endregion

    }//eoc
}
