/*
 * Represents one tax code as an editable child object: two rates, an exempt flag for each, and
 * whether B is charged on A. NewItem creates one and GetItem loads one from the parent list's
 * reader. Both check the user's access level for Object.TaxCode. Fetch copies a row and, when the
 * user may not modify codes, makes every setter throw. The parent calls Update with its
 * transaction to delete, insert or update the row, stamping the current user and time.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Tax code: two tax rates (A and B), whether each is exempt and whether B is charged on A.
    /// Child of the TaxCodes list
    /// </summary>
    [Serializable()]
    public class TaxCode : BusinessBase
    {
        /// <summary>
        /// Only Fetch sets this, to true when rights are below ReadCreateModify; while it is true
        /// every setter throws SecurityException, and new codes start editable.
        /// </summary>
        private bool bReadOnly;
        private Guid mID;
        /// <summary>
        /// Times are held in local time and converted to UTC only when written.
        /// </summary>
        private SmartDate mCreated;
        private SmartDate mModified;
        private Guid mCreator;
        private Guid mModifier;
        private string mName = "";
        private bool mActive;
        private decimal mTaxA;
        private decimal mTaxB;
        private bool mTaxAExempt;
        private bool mTaxBExempt;
        private bool mTaxOnTax;

        private TaxCode()
        {
            MarkAsChild();
            bReadOnly = false;
            // A new code gets its key here, so the insert in Update can use it directly.
            mID = Guid.NewGuid();
            Name = "";
            mActive = true;
            // A new code is stamped with the working time at creation; the modified date stays
            // empty until its first save.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
        }

        #region Business properties
        public Guid ID { get { return mID; } }
        public string Created { get { return mCreated.ToString(); } }
        public string Modified { get { return mModified.ToString(); } }
        public Guid Creator { get { return mCreator; } }
        public Guid Modifier { get { return mModifier; } }

        public string Name
        {
            get { return mName; }
            set
            {
                // ThrowSetError always throws, so the return after it is never reached.
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;
                    // Both rules are re-asserted on each change, so they clear once fixed: a
                    // 256-character name breaks NameLength, and shortening it to 255 clears it.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,TaxCode.Label.Name", "Name", value.Length == 0);
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,TaxCode.Label.Name", "Name", value.Length > 255);
                    // MarkDirty runs only when the value differs, so assigning the current value
                    // leaves the code clean.
                    MarkDirty();
                }
            }
        }

        public bool Active
        {
            get { return mActive; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mActive != value) { mActive = value; MarkDirty(); } }
        }

        public decimal TaxA
        {
            get { return mTaxA; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mTaxA != value) { mTaxA = value; MarkDirty(); } }
        }

        public decimal TaxB
        {
            get { return mTaxB; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mTaxB != value) { mTaxB = value; MarkDirty(); } }
        }

        public bool TaxAExempt
        {
            get { return mTaxAExempt; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mTaxAExempt != value) { mTaxAExempt = value; MarkDirty(); } }
        }

        public bool TaxBExempt
        {
            get { return mTaxBExempt; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mTaxBExempt != value) { mTaxBExempt = value; MarkDirty(); } }
        }

        public bool TaxOnTax
        {
            get { return mTaxOnTax; }
            set { if (bReadOnly) { ThrowSetError(); return; } if (mTaxOnTax != value) { mTaxOnTax = value; MarkDirty(); } }
        }

        private void ThrowSetError()
        {
            // The localized message is a format string, and the localized object name is inserted
            // into it.
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.TaxCode")));
        }

        public override string ToString() { return "TaxCode" + mID.ToString(); }

        /// <summary>
        /// Two codes are equal when they have the same type and ID, whatever their other values.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null || GetType() != obj.GetType()) return false;
            return mID == ((TaxCode)obj).mID;
        }

        /// <summary>
        /// The hash is taken from the same text as ToString, so equal IDs give equal hashes.
        /// </summary>
        public override int GetHashCode() { return ("TaxCode" + mID.ToString()).GetHashCode(); }
        #endregion

        #region Factory methods
        internal static TaxCode NewItem()
        {
            // Creating needs a level strictly above ReadCreate, and GetItem needs one above None.
            if (AyaBizUtils.Right("Object.TaxCode") > AyaBizUtils.AccessLevels.ReadCreate)
                return new TaxCode();
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.TaxCode")));
        }

        internal static TaxCode GetItem(SafeDataReader dr)
        {
            if (AyaBizUtils.Right("Object.TaxCode") > AyaBizUtils.AccessLevels.None)
            {
                TaxCode obj = new TaxCode();
                obj.Fetch(dr);
                return obj;
            }
            throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.TaxCode")));
        }

        public static Guid GetIDFromName(string Name)
        {
            // Looks up the ID of the ATAXCODE row whose ANAME matches, through GuidFetcher.
            return GuidFetcher.GetItem("ATAXCODE", "ANAME", Name);
        }
        #endregion

        #region Data access
        private void Fetch(SafeDataReader dr)
        {
            mID = dr.GetGuid("aID");
            // Stored times are converted to local time on load.
            mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
            mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
            mCreator = dr.GetGuid("aCreator");
            mModifier = dr.GetGuid("aModifier");
            // Name is set through its property while bReadOnly is still false, so the setter
            // cannot throw; bReadOnly is set only at the end for that reason.
            Name = dr.GetString("aName");
            mActive = dr.GetBoolean("aActive");
            mTaxA = dr.GetDecimal("aTaxA");
            mTaxB = dr.GetDecimal("aTaxB");
            mTaxAExempt = dr.GetBoolean("aTaxAExempt");
            mTaxBExempt = dr.GetBoolean("aTaxBExempt");
            mTaxOnTax = dr.GetBoolean("aTaxOnTax");
            // MarkOld leaves the loaded code existing and clean, undoing the dirty mark set by the
            // Name setter.
            MarkOld();
            bReadOnly = AyaBizUtils.Right("Object.TaxCode") < AyaBizUtils.AccessLevels.ReadCreateModify;
        }

        internal void Update(IDbTransaction tr)
        {
            if (!IsDirty) return;

            // For stored rows, DBUtil.CheckSafeToUpdate is given the last known modified time and
            // the ID before anything is written.
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aTaxCode");

            // A deleted code that was never stored needs no delete; either way it is marked new
            // and nothing else is written.
            if (IsDeleted)
            {
                if (!IsNew)
                {
                    DBCommandWrapper cm = DBUtil.GetCommandFromSQL("DELETE FROM aTaxCode WHERE aID = @ID;");
                    cm.AddInParameter("@ID", DbType.Guid, mID);
                    DBUtil.DB.ExecuteNonQuery(cm, tr);
                }
                MarkNew();
                return;
            }

            // One timestamp serves both the row and the in-memory modified date, so they match.
            DateTime dtModified = DBUtil.CurrentWorkingDateTime;
            DBCommandWrapper cm2;
            if (IsNew)
                cm2 = DBUtil.GetCommandFromSQL("INSERT INTO aTaxCode (aID, aName, aActive, aTaxA, aTaxB, aTaxAExempt, aTaxBExempt, aTaxOnTax, aCreated, aModified, aCreator, aModifier) " +
                    "VALUES (@ID, @Name, @Active, @TaxA, @TaxB, @TaxAExempt, @TaxBExempt, @TaxOnTax, @Created, @Modified, @CurrentUserID, @CurrentUserID)");
            else
                cm2 = DBUtil.GetCommandFromSQL("UPDATE aTaxCode SET aName=@Name, aActive=@Active, aTaxA=@TaxA, aTaxB=@TaxB, aTaxAExempt=@TaxAExempt, aTaxBExempt=@TaxBExempt, aTaxOnTax=@TaxOnTax, " +
                    "aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");

            cm2.AddInParameter("@ID", DbType.Guid, mID);
            cm2.AddInParameter("@Name", DbType.String, mName);
            cm2.AddInParameter("@Active", DbType.Boolean, mActive);
            cm2.AddInParameter("@TaxA", DbType.Decimal, mTaxA);
            cm2.AddInParameter("@TaxB", DbType.Decimal, mTaxB);
            cm2.AddInParameter("@TaxAExempt", DbType.Boolean, mTaxAExempt);
            cm2.AddInParameter("@TaxBExempt", DbType.Boolean, mTaxBExempt);
            cm2.AddInParameter("@TaxOnTax", DbType.Boolean, mTaxOnTax);
            cm2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // @Created is added for updates too, but only the insert text uses it.
            cm2.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated.Date));
            cm2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtModified));
            DBUtil.DB.ExecuteNonQuery(cm2, tr);

            MarkOld();
            // Keeping the written time here means the next CheckSafeToUpdate compares against this
            // save.
            mModified.Date = dtModified;
        }
        #endregion
    }
}
