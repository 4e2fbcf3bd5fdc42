using System;
using System.Text;
using System.Security.Principal;
using System.Security;
using CSLA;
using CSLA.Data;
using CSLA.Validation;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ContactTitle
	/// </summary>
	[Serializable()]
    public class ContactTitle : BusinessBase  
    {        
        #region Constructor

        /// <summary>
        /// Creates a new object.
        /// </summary>
        /// <dtcomment>
        /// This is the only way to create new items.
        /// It instantiates the object properly and
        /// sets all defaults.
        /// </dtcomment>
        /// <returns>The new object.</returns>    	
        private ContactTitle()
        {
            /* require use of factory methods */
            MarkAsChild();
            bReadOnly = false;
            mID = Guid.NewGuid();
            Name = "";
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
       
        }
        #endregion

        #region Properties
private bool bReadOnly;



        private Guid mID;
        private string mName;
        private SmartDate mCreated; 
        private SmartDate mModified; 
        private Guid mCreator;
        private Guid mModifier;

        public Guid ID
        {
            get
            {
                return mID;
            }
        }



        public string Created
        {
            get
            {
                return mCreated.ToString();
            }
        }
        public string Modified
        {
            get
            {
                return mModified.ToString();
            }
        }
        public Guid Creator
        {
            get
            {
                return mCreator;
            }
        }
        public Guid Modifier
        {
            get
            {
                return mModifier;
            }
        }

        public string Name
        {
            get
            {
                return mName;
            }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
        		if (mName != value)
        		{
        		    mName  = value;
                    base.BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,ContactTitle.Label.Name", "Name", (value.Length == 0));
                    base.BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,ContactTitle.Label.Name", "Name", (value.Length > 255));
                    
        			MarkDirty();
        		}
            }
        }

        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ContactTitle")));
        }


        /// <summary>
        /// Returns the object as a text string
        /// </summary>
        /// <returns>The ToString value of the object</returns>
        public override string ToString()
        {
            return ("ContactTitle" + mID.ToString());
        }
        #endregion

        #region "Equals and GetHashCode" 
        /// <summary>
        /// Determines whether the specified Object is equal to the current Object.
        /// </summary>
        /// <param name="obj">The Object to compare with the current Object.</param>
        /// <returns>true if the specified Object is equal to the current Object; otherwise, false.</returns>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (this.GetType() != obj.GetType()))
            {
                return false;
            }
            else
            {
                ContactTitle cmpTo;
                cmpTo = (ContactTitle)obj;
                return (mID == cmpTo.mID);
            }
        }

        /// <summary>
        /// Serves as a hash function for a particular type. 
        /// </summary>
        /// <returns>A hash code for the current Object.</returns>		
        public override int GetHashCode()
        {
            return ("ContactTitle" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods

        internal static ContactTitle NewItem()
        {
            return new ContactTitle();
        }
        internal static ContactTitle GetItem(SafeDataReader dr)
        {
            ContactTitle obj = new ContactTitle();
            obj.Fetch(dr);
            return obj;
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Fetches an instance with data
        /// </summary>
        /// <param name="dr">The data reader object</param>
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            Name = dr.GetString("aName");
            MarkOld();
            bReadOnly = false;

        }

        /// <summary>
        /// Inserts or updates an instance
        /// </summary>
        /// <param name="tr">Optional transaction object, null if not needed</param>
        internal void Update(System.Data.IDbTransaction tr)
        {            
            if (!IsDirty)
            {
                return;
            }
            if (!this.IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aContactTitle");
            }
            GARRATO.Data.DBCommandWrapper command = null;
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    command = DBUtil.GetCommandFromSQL("DELETE FROM aContactTitle WHERE aID = @ID;");
                    command.AddInParameter("@ID", System.Data.DbType.Guid, this.mID);
                    DBUtil.DB.ExecuteNonQuery(command, tr);
                }
                MarkNew();
                return;
            }
            DateTime dNow = DBUtil.CurrentWorkingDateTime;
            command = null;
            if (this.IsNew)
            {
                command = DBUtil.GetCommandFromSQL(@"INSERT INTO aContactTitle (aID, aName, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@Name,@Created,@Modified,@CurrentUserID,@CurrentUserID)");
            }
            else
            {
                command = DBUtil.GetCommandFromSQL(@"UPDATE aContactTitle SET aID=@ID, aName=@Name, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            command.AddInParameter("@Name", System.Data.DbType.String, mName);
			command.AddInParameter("@ID", System.Data.DbType.Guid, mID);
			command.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, CurrentUserID);
			command.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
			command.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(dNow));
			DBUtil.DB.ExecuteNonQuery(command, tr);
			MarkOld();
			mModified.Date = dNow;

        }
        #endregion
	}
}
