using System;
using System.Data;
using System.Security;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ContractRate  (editable child object).<br/>
    /// A rate that applies to a <see cref="Contract"/>.
    /// </summary>
    [Serializable()]
    public class ContractRate : BusinessBase
    {
        #region Variables  & type

        private bool bReadOnly;
        private Guid mID = Guid.NewGuid();
        private Guid mCreator;
        private Guid mModifier;
        private SmartDate mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
        private SmartDate mModified = new SmartDate();

        private Guid mContractID;

        #endregion

        #region Properties


        private Guid mRateID;
        public Guid RateID
        {
            get { return mRateID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRateID != value)
                {
                    mRateID = value;
                    MarkDirty();
                }
            }
        }


        /// <summary>
        /// Returns a read only string of "Created" date
        /// </summary>
        public String Created { get { return mCreated.ToString(); } }

        /// <summary>
        /// Returns a read only guid of Creator user
        /// </summary>
        public Guid Creator { get { return mCreator; } }

        /// <summary>
        /// Returns a read only string of "last modified" date
        /// </summary>
        public String Modified { get { return mModified.ToString(); } }

        /// <summary>
        /// Returns a read only guid of modifier
        /// </summary>
        public Guid Modifier { get { return mModifier; } }
        #region Child Ids
        /// <summary>
        ///  Returns the ID for internal tracking
        /// </summary>
        public Guid ID { get { return mID; } }
        public Guid ContractID { get { return mContractID; } }


        // End of property definition region
        #endregion


        #endregion

        #region Construction & Destruction

        private ContractRate()
        {
            //Constructor
            bReadOnly = false;

            MarkAsChild();
        }
        private void ThrowSetError()
        {
            //The property can't be set error - security issue
            throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.ContractRate")));
        }

        #endregion

        #region Framework Overrides
        public override String ToString()
        {
            return "ContractRate" + mID.ToString();
        }
        /// <summary> Implements base object Equals </summary>
        public override Boolean Equals(Object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;
            ContractRate l_Inst = (ContractRate)obj;
            return (mID == l_Inst.mID);
        }
        /// <summary> Implements base object GetHashCode </summary>
        public override int GetHashCode()
        {
            return ("ContractRate" + mID.ToString()).GetHashCode();
        }
        #endregion

        #region Factory Methods
        internal static ContractRate NewItem(Contract obj)
        {
            //If user has sufficient rights then allow otherwise throw a security exception to abort creation
            if (AyaBizUtils.Right("Object.ContractRate") > 2)
            {
                //Create
                ContractRate temp = new ContractRate();

                temp.mContractID = obj.ID;
                return temp;
            }
            else
            {
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.ContractRate")));
            }
        }

        internal static ContractRate GetItem(SafeDataReader dr)
        {
            //If user has sufficient rights then allow otherwise throw a security exception
            if (AyaBizUtils.Right("Object.ContractRate") > 1)
            {
                //Retrieve
                ContractRate temp = new ContractRate();

                temp.Fetch(dr);
                return temp;
            }
            else
            {
                throw new SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.ContractRate")));
            }
        }


        #endregion

        #region Data Access

        private void Fetch(SafeDataReader dr)
        {
            //This is private as you can't fetch an item one item at a time without the parent
            //read in values from record into properties

            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mCreator = dr.GetGuid("aCreator");
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mModifier = dr.GetGuid("aModifier");
            mID = dr.GetGuid("aID");

            mContractID = dr.GetGuid("aContractID");
            mRateID = dr.GetGuid("aRateID");

            bReadOnly = AyaBizUtils.Right("Object.ContractRate") < 3;

            MarkOld();
        }

        internal void Update(Contract obj, IDbTransaction tr)
        {
            if (!IsDirty)
                return;

            //save system time to set modified date and mod the in memory object
            DateTime dtModify = DBUtil.CurrentWorkingDateTime;

            if (!this.IsNew)
            {
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aContractRate");
            }

            // if it is a new object then we need to do an insert
            // if it was deleted, we need to do a delete
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    DBCommandWrapper dbCmd = DBUtil.GetCommandFromSQL("DELETE FROM aContractRate WHERE aID = @ID;");

                    dbCmd.AddInParameter("@ID", DbType.Guid, this.mID);

                    DBUtil.DB.ExecuteNonQuery(dbCmd, tr);
                }
                MarkNew();
                return;
            }

            DBCommandWrapper cmd = null;

            if (this.IsNew)
            {
                cmd = DBUtil.GetCommandFromSQL("INSERT INTO aContractRate (aRateID, aContractID, aID, aCreated, aModified, aCreator,aModifier) VALUES (@RateID,@ContractID,@ID, @Created, @Modified, @CurrentUserID,@CurrentUserID)");
            }
            else
            {
                //must be an existing record
                cmd = DBUtil.GetCommandFromSQL("UPDATE aContractRate SET aRateID=@RateID, aContractID=@ContractID, aID=@ID, aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
            }

            cmd.AddInParameter("@ID", DbType.Guid, this.mID);
            cmd.AddInParameter("@ContractID", DbType.Guid, this.mContractID);

            cmd.AddInParameter("@RateID", DbType.Guid, this.mRateID);

            cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);

            //Always want to store dates in universal time so global users can share data accurately
            cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModify));

            DBUtil.DB.ExecuteNonQuery(cmd, tr);

            MarkOld();

            //now we've saved, let's update this BO to reflect the db in terms of dates
            mModified.Date = dtModify;

        }


        #endregion
    }
}
