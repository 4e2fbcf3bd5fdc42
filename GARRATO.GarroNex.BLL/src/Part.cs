/*
 * Models one inventory part as a CSLA business object: it holds the part's fields, checks broken
 * rules as values are assigned, and loads, inserts, updates and deletes the aPart row together
 * with its assigned documents. Callers get instances only through NewItem, GetItem or GetItemMRU,
 * which compare the user's right level against a threshold and then construct the object or fetch
 * it through DataPortal. DataPortal in turn runs DataPortal_Fetch, DataPortal_Update or
 * DataPortal_Delete. The bReadOnly flag is set at the end of a fetch from the user's right level,
 * and while it is true every property setter throws a SecurityException. A save writes the row,
 * the document collection and the search keywords inside one database transaction, and static
 * helpers build search results and display text and look up IDs by column value.
 */
using System;
using System.Security;
using System.Collections.Generic;
using System.Data.Common;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Marked serializable so that CSLA's DataPortal can copy the object and its nested Criteria
    /// across a process or network boundary when the portal is remote.
    /// </summary>
    [Serializable()]
    public class Part : BusinessBase
    {
        #region Business Methods

        /// <summary>
        /// Guards every property setter: DataPortal_Fetch sets it to true when the user's right
        /// level for Object.Part is below 3, and from then on each assignment calls ThrowSetError
        /// instead of changing the field.
        /// </summary>
        private bool bReadOnly = false;

        #region Property vars
        /// <summary>
        /// Primary key of the aPart row; Equals, GetHashCode and ToString are all derived from it,
        /// so two instances with the same ID compare equal even if their other fields differ.
        /// </summary>
        private Guid mID;
        private SmartDate mCreated;
        /// <summary>
        /// Empty for a new part; after a fetch or a save it holds the last modification time, which
        /// DataPortal_Update passes to DBUtil.CheckSafeToUpdate before overwriting an existing row.
        /// </summary>
        private SmartDate mModified;
        private bool mActive;
        private Guid mCreator;
        private Guid mModifier;
        /// <summary>
        /// Child collection of assigned documents; it is saved inside the same transaction as the
        /// part row, and its IsDirty and IsValid feed the overrides at the end of the class.
        /// </summary>
        private AssignedDocs mDocs;
        /// <summary>
        /// Starts as null and becomes "" when the constructor assigns through the PartNumber
        /// property, which also records the required-field rule as broken.
        /// </summary>
        private string mPartNumber;
        private decimal mCost;
        private Guid mUnitOfMeasureID;
        private decimal mRetail;
        private Guid mPartCategoryID;
        private Guid mWholesalerID;
        private Guid mManufacturerID;
        private Guid mAlternativeWholesalerID;
        private Guid mPartAssemblyID;
        private bool mTrackSerialNumber;
        #endregion

        #region Overkill cruft
        /// <summary>
        /// These text fields start as "" rather than null so that getters, the keyword list built
        /// in DataPortal_Update and the length checks in the setters have a string to work on for a
        /// fresh part.
        /// </summary>
        private string mName = "";
        private string mNotes = "";
        private string mAlert = "";
        private string mManufacturerNumber = "";
        private string mWholesalerNumber = "";
        private string mAlternativeWholesalerNumber = "";
        private string mUPC = "";

        /// <summary>
        /// Ten free-form fields, each limited by a broken rule to 500 characters and each saved as
        /// a large string parameter.
        /// </summary>
        private string mCustom1 = "";
        private string mCustom2 = "";
        private string mCustom3 = "";
        private string mCustom4 = "";
        private string mCustom5 = "";
        private string mCustom6 = "";
        private string mCustom7 = "";
        private string mCustom8 = "";
        private string mCustom9 = "";
        private string mCustom0 = "";
        #endregion

        #region Constructor
        /// <summary>
        /// Private so that instances are made only by NewItem, Duplicate (through NewItem) or by
        /// DataPortal before DataPortal_Fetch fills the fields.
        /// </summary>
        private Part()
        { /* require use of factory methods */
            bReadOnly = false;
            mID = Guid.NewGuid();
            // Assigned through the property, not the field: mPartNumber is null, so the change
            // check passes and the PartNumberRequired rule is recorded as broken because the
            // length is 0, leaving a new part invalid until a number is entered.
            PartNumber = "";
            // Also goes through the property; mActive starts as false, so assigning true counts as
            // a change and marks the new object dirty.
            Active = true;
            // The creation stamp comes from DBUtil.CurrentWorkingDateTime rather than the machine
            // clock, the same source used for the modification stamp when saving.
            mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = System.Guid.Empty;
            mModifier = System.Guid.Empty;
            // A new part starts with an empty document collection; DataPortal_Fetch replaces it
            // with the stored documents.
            mDocs = AssignedDocs.NewItems();
        }
        #endregion

        #region Properties
        public Guid ID
        {
            get { return mID; }
        }

        /// <summary>
        /// Exposes the SmartDate as text; an empty SmartDate yields whatever SmartDate.ToString
        /// returns for it.
        /// </summary>
        public string Created
        {
            get { return mCreated.ToString(); }
        }

        public string Modified
        {
            get { return mModified.ToString(); }
        }

        public Guid Creator
        {
            get { return mCreator; }
        }

        public Guid Modifier
        {
            get { return mModifier; }
        }
        /// <summary>
        /// Name
        /// </summary>
        public string Name
        {
            get { return mName; }
            set
            {
                // Every setter in this class starts with this check, so a read-only object rejects
                // any assignment with a SecurityException before the field is touched.
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                // Assigning the current value does nothing: it neither re-runs the rules nor marks
                // the object dirty.
                if (mName != value)
                {
                    mName = value;
                    // Asserting with the condition false clears the rule again, so a name of 256
                    // characters breaks NameLength and shortening it to 255 repairs it; a null
                    // value cannot be assigned because its Length is read here.
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Part.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Active
        /// </summary>
        public bool Active
        {
            get { return mActive; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mActive != value)
                {
                    mActive = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Notes
        /// </summary>
        public string Notes
        {
            get { return mNotes; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mNotes != value)
                {
                    mNotes = value;

                    MarkDirty();
                }
            }

        }

        /// <summary>
        /// Alert
        /// </summary>
        public string Alert
        {
            get { return mAlert; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAlert != value)
                {
                    mAlert = value;

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// AssignedDocs
        /// </summary>
        public AssignedDocs Docs
        {
            // Read-only reference; callers change the documents through the collection itself, and
            // those changes make the part dirty through the IsDirty override.
            get { return mDocs; }
        }

        /// <summary>
        /// AlternativeWholesalerID
        /// </summary>
        public Guid AlternativeWholesalerID
        {
            get { return mAlternativeWholesalerID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAlternativeWholesalerID != value)
                {
                    mAlternativeWholesalerID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// ManufacturerID
        /// </summary>
        public Guid ManufacturerID
        {
            get { return mManufacturerID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mManufacturerID != value)
                {
                    mManufacturerID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// PartCategoryID
        /// </summary>
        public Guid PartCategoryID
        {
            get { return mPartCategoryID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartCategoryID != value)
                {
                    mPartCategoryID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// UnitOfMeasureID
        /// </summary>
        public Guid UnitOfMeasureID
        {
            get { return mUnitOfMeasureID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mUnitOfMeasureID != value)
                {
                    mUnitOfMeasureID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// WholesalerID
        /// </summary>
        public Guid WholesalerID
        {
            get { return mWholesalerID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWholesalerID != value)
                {
                    mWholesalerID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// AlternativeWholesalerNumber
        /// </summary>
        public string AlternativeWholesalerNumber
        {
            get { return mAlternativeWholesalerNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mAlternativeWholesalerNumber != value)
                {
                    mAlternativeWholesalerNumber = value;

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Cost
        /// </summary>
        public decimal Cost
        {
            // No rule limits the range here, so zero and negative amounts are accepted as they
            // are.
            get { return mCost; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCost != value)
                {
                    mCost = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// PartNumber - required
        /// </summary>
        public string PartNumber
        {
            get { return mPartNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartNumber != value)
                {
                    mPartNumber = value;
                    // Both rules are re-evaluated on every change: for example "" breaks
                    // PartNumberRequired, and then "A1" clears it while PartNumberLength stays
                    // clear because 2 is not above 255.
                    BrokenRules.Assert("PartNumberRequired", "Error.Object.RequiredFieldEmpty,Part.Label.PartNumber", "PartNumber", value.Length == 0);
                    BrokenRules.Assert("PartNumberLength", "Error.Object.FieldLengthExceeded255,Part.Label.PartNumber", "PartNumber", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Retail
        /// </summary>
        public decimal Retail
        {
            get { return mRetail; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mRetail != value)
                {
                    mRetail = value;

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// WholesalerNumber
        /// </summary>
        public string WholesalerNumber
        {
            get { return mWholesalerNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mWholesalerNumber != value)
                {
                    mWholesalerNumber = value;

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// ManufacturerNumber
        /// </summary>
        public string ManufacturerNumber
        {
            get { return mManufacturerNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mManufacturerNumber != value)
                {
                    mManufacturerNumber = value;

                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// UPC
        /// </summary>
        public string UPC
        {
            get { return mUPC; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mUPC != value)
                {
                    mUPC = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// TrackSerialNumber
        /// </summary>
        public bool TrackSerialNumber
        {
            get { return mTrackSerialNumber; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mTrackSerialNumber != value)
                {
                    mTrackSerialNumber = value;
                    // The serial-number lookup runs only for a part that is already stored;
                    // turning tracking off while PartHasSerialNumbers reports existing serial
                    // numbers breaks TrackSerialNumberRequired, and any other change clears that
                    // rule.
                    if (!IsNew &&
                        value == false &&
                        PartHasSerialNumbers.GetItem(mID)
                    )
                    { BrokenRules.Assert("TrackSerialNumberRequired", "Part.Error.MustTrackSerial", "TrackSerialNumber", true); }
                    else
                    { BrokenRules.Assert("TrackSerialNumberRequired", "Part.Error.MustTrackSerial", "TrackSerialNumber", false); }

                    // Turning tracking on for a stored part that has stock breaks
                    // TrackSerialHasInventory; for example a quantity on hand of 5 with value true
                    // breaks it, and setting the value back to false clears it on the next change.
                    if (!IsNew &&
                        value != false &&
                        PartInventoryValuesFetcher.GetItem(mID).QuantityOnHand > 0
                    )
                    { BrokenRules.Assert("TrackSerialHasInventory", "Part.Error.TrackSerialHasInventory", "TrackSerialNumber", true); }
                    else
                    { BrokenRules.Assert("TrackSerialHasInventory", "Part.Error.TrackSerialHasInventory", "TrackSerialNumber", false); }
                    // Both rules are asserted on every change so that a rule broken by an earlier
                    // value does not stay broken after the value is reversed; new parts skip both
                    // database lookups and always clear both rules.
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// PartAssemblyID
        /// </summary>
        public Guid PartAssemblyID
        {
            get { return mPartAssemblyID; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mPartAssemblyID != value)
                {
                    mPartAssemblyID = value;
                    MarkDirty();
                }

            }
        }


        /// <summary>
        /// Custom0 to Custom9 share this pattern, each with its own named length rule so that a
        /// broken rule points at the exact field.
        /// </summary>
        public string Custom1
        {
            get { return mCustom1; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom1 != value)
                {
                    mCustom1 = value;
                    // The length limit is 500 rather than the 255 used for Name and PartNumber; a
                    // 501-character value breaks Custom1Length until it is shortened.
                    BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom1", "Custom1", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom2
        {
            get { return mCustom2; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom2 != value)
                {
                    mCustom2 = value;
                    BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom2", "Custom2", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom3
        {
            get { return mCustom3; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom3 != value)
                {
                    mCustom3 = value;
                    BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom3", "Custom3", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom4
        {
            get { return mCustom4; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom4 != value)
                {
                    mCustom4 = value;
                    BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom4", "Custom4", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom5
        {
            get { return mCustom5; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom5 != value)
                {
                    mCustom5 = value;
                    BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom5", "Custom5", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom6
        {
            get { return mCustom6; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom6 != value)
                {
                    mCustom6 = value;
                    BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom6", "Custom6", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom7
        {
            get { return mCustom7; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom7 != value)
                {
                    mCustom7 = value;
                    BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom7", "Custom7", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom8
        {
            get { return mCustom8; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom8 != value)
                {
                    mCustom8 = value;
                    BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom8", "Custom8", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom9
        {
            get { return mCustom9; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom9 != value)
                {
                    mCustom9 = value;
                    BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom9", "Custom9", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        public string Custom0
        {
            get { return mCustom0; }
            set
            {
                if (bReadOnly)
                {
                    ThrowSetError();
                    return;
                }
                if (mCustom0 != value)
                {
                    mCustom0 = value;
                    BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Part.Label.Custom0", "Custom0", value.Length > 500);
                    MarkDirty();
                }
            }

        }
        #endregion

        //duplicatable duplicate using existing properties
        #region Duplication
        public bool CanDuplicate
        {
            // Duplication is refused for a user without write rights on parts, and for an object
            // with unsaved changes, one never saved, or one that breaks a rule, so a copy is
            // always taken from a stored, valid state.
            get
            {
                if (!AyaBizUtils.CanWrite(RootObjectTypes.Part) ||
                    IsDirty || IsNew || !IsValid) { return false; }
                else { return true; }
            }
        }
        /// <summary>
        /// Builds an unsaved copy by assigning each property of this part to a part from NewItem,
        /// so each setter's rules run again on the copy; the copy gets its own new ID and an empty
        /// document collection, and creation rights are checked by NewItem.
        /// </summary>
        public Part Duplicate()
        {
            Part P = Part.NewItem();
            P.Alert = this.Alert;
            P.AlternativeWholesalerID = this.AlternativeWholesalerID;
            P.AlternativeWholesalerNumber = this.AlternativeWholesalerNumber;
            P.Cost = this.Cost;
            P.Custom0 = this.Custom0;
            P.Custom1 = this.Custom1;
            P.Custom2 = this.Custom2;
            P.Custom3 = this.Custom3;
            P.Custom4 = this.Custom4;
            P.Custom5 = this.Custom5;
            P.Custom6 = this.Custom6;
            P.Custom7 = this.Custom7;
            P.Custom8 = this.Custom8;
            P.Custom9 = this.Custom9;
            P.ManufacturerID = this.ManufacturerID;
            P.ManufacturerNumber = this.ManufacturerNumber;
            P.Name = this.Name;
            P.Notes = this.Notes;
            P.PartAssemblyID = this.PartAssemblyID;
            P.PartCategoryID = this.PartCategoryID;
            // The part number is not copied; the current working date and time, as text, is used
            // instead so that the copy does not carry the source's number.
            P.PartNumber = DBUtil.CurrentWorkingDateTime.ToString();
            P.Retail = this.Retail;
            // On the new copy IsNew is true, so this assignment skips both serial-number lookups
            // and clears both rules.
            P.TrackSerialNumber = this.TrackSerialNumber;
            P.UnitOfMeasureID = this.UnitOfMeasureID;
            P.UPC = this.UPC;
            P.WholesalerID = this.WholesalerID;
            P.WholesalerNumber = this.WholesalerNumber;

            return P;

        }

        #endregion

        #region Map
        /// <summary>
        /// Cache for CanWiki: null means the wiki check has not run yet for this instance.
        /// </summary>
        private bool? bCanWiki=null;

        public bool CanWiki
        {
            get
            {
                // The first read asks WikiPage.ShowWikiLink and stores the answer; later reads
                // reuse it, so a change on the wiki side is not seen by this instance.
                if (bCanWiki == null)
                    bCanWiki = GARRATO.GarroNex.BLL.WikiPage.ShowWikiLink(RootObjectTypes.Part, mID);
                return (bool)bCanWiki;

            }

        }

        #endregion

        #region Helper routines
        /// <summary>
        /// Shared by every setter; the message is a localized template filled with the localized
        /// name of the part object type.
        /// </summary>
        private void ThrowSetError()
        { throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.Part"))); }

        #endregion

        #endregion

        #region Common

        #region Admin
        /// <summary>
        /// Text is "Part" followed by the ID, the same string GetHashCode hashes.
        /// </summary>
        public override string ToString()
        {
            return "Part" + this.mID.ToString();
        }

        public override bool Equals(object obj)
        {
            // Objects of a different runtime type, including subclasses, are never equal, even
            // with the same ID.
            if (obj == null || GetType() != obj.GetType()) return false;
            Part p = (Part)obj;
            return mID == p.mID;
        }

        public override int GetHashCode()
        {
            // Hashes the same "Part" plus ID string as ToString, so parts that Equals treats as
            // equal always give equal hash codes.
            return ("Part" + this.mID.ToString()).GetHashCode();
        }

        /// <summary>
        /// Builds a search hit for one part without loading a full Part object: it reads only the
        /// text, date and user columns, forms the description and the text to search, and lets
        /// ExtractAndRank score that text against the terms.
        /// </summary>
        public static BLL.SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // A user whose right level is below 2 gets an empty result, the same result as for a
            // missing row.
            if (AyaBizUtils.Right("Object.Part") < 2)
            { return new BLL.SearchResult(); }

            BLL.SearchResult sResult = new BLL.SearchResult();

            StringBuilder sbForExtract = new StringBuilder();

            SafeDataReader dr = null;
            try
            {
                // The ID is bound as the @ID parameter rather than concatenated into the SQL text.
                dr = DBUtil.GetReaderFromSQLString("SELECT "
                + "aCreated, aModified, aCreator, aModifier, aName, AALERT, aNotes, aPartNumber, aManufacturerNumber, aWholesalerNumber, "
                + " AALTERNATIVEWHOLESALERNUMBER, aUPC, aCustom3, "
                + " aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, "
                + " aCustom9, aCustom0, aCustom2, aCustom1 "

                + "FROM aPart WHERE (aID = @ID)", ID);

                // No matching row returns an empty result; the finally block below still closes
                // the reader.
                if (!dr.Read())
                {
                    return new BLL.SearchResult();
                }

                // The description is the part number followed by the name with a space prefix,
                // each passed through AyaBizUtils.SS with those prefix and suffix arguments.
                sResult.Description = AyaBizUtils.SS("", dr.GetString("aPartNumber"), "")
                + AyaBizUtils.SS(" ", dr.GetString("aName"), "");

                // The searchable text starts with the description and then adds alert, notes, the
                // three supplier or manufacturer numbers, the UPC and all ten custom fields, each
                // separated by a single space.
                sbForExtract.Append(sResult.Description);
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("AALERT"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aNotes"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aManufacturerNumber"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aWholesalerNumber"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("AALTERNATIVEWHOLESALERNUMBER"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aUPC"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom0"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom1"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom2"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom3"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom4"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom5"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom6"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom7"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom8"));
                sbForExtract.Append(" ");
                sbForExtract.Append(dr.GetString("aCustom9"));  

                // Dates are converted to local time, matching how DataPortal_Fetch loads the same
                // columns.
                sResult.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                sResult.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                sResult.Creator = dr.GetGuid("aCreator");
                sResult.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                // The empty catch also absorbs the null reference when the reader was never
                // opened, so an exception from the query itself is the one that reaches the
                // caller.
                try { dr.Close(); }
                catch { }
            }

            //now extract and rank
            ExtractAndRank ear = new ExtractAndRank();
            // Trimming removes the leading or trailing spaces left when the first or last pieces
            // are empty.
            ear.Process(sbForExtract.ToString().Trim(), searchTerms);
            sResult.Extract = ear.Extract;
            sResult.Rank = ear.Ranking;

            // A part is its own root object, so the ancestor fields point back at this part's ID
            // and type.
            sResult.AncestorRootObjectID = ID;
            sResult.AncestorRootObjectType = RootObjectTypes.Part;


            return sResult;
        }
        #endregion

        #region Factory Methods

        /// <summary>
        /// Factory method. Creates a new <see cref="Part"/> object.
        /// </summary>
        /// <returns>A reference to the created <see cref="Part"/> object.</returns>
        public static Part NewItem()
        {
            // Creation needs a right level above 2; otherwise a SecurityException with the
            // localized not-authorized-to-create text is thrown.
            if (AyaBizUtils.Right("Object.Part") > 2)
            {
                return new Part();
            }
            else
            {
                throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.Part")));
            }


        }

        /// <summary>
        /// Factory method. Loads a <see cref="Part"/> object, based on given parameters.
        /// </summary>
        /// <param name="_ID">The ID of the Part to fetch.</param>
        /// <returns>A reference to the fetched <see cref="Part"/> object.</returns>
        public static Part GetItem(Guid _ID)
        {
            // Ordinary loads always ask for the part to be added to the most-recently-used list;
            // use GetItemMRU with false to skip that.
            return GetItemMRU(_ID, true);
        }

        public static Part GetItemMRU(Guid _ID, bool TrackMRU)
        {
            // The special new-object ID returns a fresh unsaved part instead of a fetch, so the
            // creation right check in NewItem applies rather than the retrieve check.
            if (_ID == AyaBizUtils.NewObjectGuid) { return NewItem(); }
            // Retrieving needs a right level above 1, one step lower than creating; a user at
            // exactly 2 can load parts but the fetch then marks them read-only because 2 is below
            // 3.
            if (AyaBizUtils.Right("Object.Part") > 1)
            {
                // DataPortal creates the object and calls DataPortal_Fetch with this criteria; the
                // TrackMRU flag travels inside it.
                return (Part)DataPortal.Fetch(new Criteria(_ID, TrackMRU));
            }
            else
                throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.Part")));
        }


        #endregion

        #region Routines and shared functions

        //this has to be in 1 spot only (preferably BLL)
        //so that any changes affect all area's that show it
        public static string PartDisplayFormatter(string Name, string Number, string UPC, string Manufacturer, string Category, string Assembly, PartDisplayFormats Format)
        {
            // Each case concatenates the pieces it names, with " - " passed to AyaBizUtils.SS as
            // the suffix of every piece but the last; for NumberName with "P100" and "Valve" the
            // calls are SS("", "P100", " - ") and SS("", "Valve", "").
            switch (Format)
            {
                case PartDisplayFormats.Name:
                    return AyaBizUtils.SS("", Name, "");
                case PartDisplayFormats.NameNumber:
                    return AyaBizUtils.SS("", Name, " - ") + AyaBizUtils.SS("", Number, "");
                case PartDisplayFormats.NameUPC:
                    return AyaBizUtils.SS("", Name, " - ") + AyaBizUtils.SS("", UPC, "");
                case PartDisplayFormats.Number:
                    return AyaBizUtils.SS("", Number, "");
                case PartDisplayFormats.NumberName:
                    return AyaBizUtils.SS("", Number, " - ") + AyaBizUtils.SS("", Name, "");
                case PartDisplayFormats.UPC:
                    return AyaBizUtils.SS("", UPC, "");
                case PartDisplayFormats.NumberNameManufacturer:
                    return AyaBizUtils.SS("", Number, " - ") +
                        AyaBizUtils.SS("", Name, " - ") + AyaBizUtils.SS("", Manufacturer, "");
                case PartDisplayFormats.ManufacturerName:
                    return AyaBizUtils.SS("", Manufacturer, " - ") +
                        AyaBizUtils.SS("", Name, "");
                case PartDisplayFormats.ManufacturerNumber:
                    return AyaBizUtils.SS("", Manufacturer, " - ") +
                        AyaBizUtils.SS("", Number, "");
                case PartDisplayFormats.CategoryNumberName:
                    return AyaBizUtils.SS("", Category, " - ") +
                        AyaBizUtils.SS("", Number, " - ") +
                        AyaBizUtils.SS("", Name, "");
                case PartDisplayFormats.AssemblyNumberName:
                    return AyaBizUtils.SS("", Assembly, " - ") +
                        AyaBizUtils.SS("", Number, " - ") +
                        AyaBizUtils.SS("", Name, "");
                case PartDisplayFormats.NameNumberManufacturer:
                    return AyaBizUtils.SS("", Name, " - ") +
                        AyaBizUtils.SS("", Number, " - ") +
                        AyaBizUtils.SS("", Manufacturer, "");
                case PartDisplayFormats.NameCategoryNumberManufacturer:
                    return AyaBizUtils.SS("", Name, " - ") +
                        AyaBizUtils.SS("", Number, " - ") +
                        AyaBizUtils.SS("", Category, " - ") +
                        AyaBizUtils.SS("", Manufacturer, "");

                // Any format value not listed falls through to a fixed English error string rather
                // than throwing, so the caller gets text in all cases.
                default:
                    return "Error: Global part display format not set";
            }
        }


        public static bool Exists(Guid ID, string PartNumber)
        {
            // The check is delegated to PartExistanceChecker with both the ID and the part number;
            // this class does not query the database for it.
            return PartExistanceChecker.PartExists(ID, PartNumber);
        }


        #endregion

        #region Delete

        /// <summary>
        /// Factory method. Deletes a <see cref="Part"/> object, based on given parameters.
        /// </summary>
        /// <param name="_ID">The ID of the Part to delete.</param>
        public static void DeleteItem(System.Guid _ID)
        {
            // Deleting needs a right level above 3, the highest threshold used in this class.
            if (AyaBizUtils.Right("Object.Part") > 3)
            {
                // TrackMRU is passed as true but DataPortal_Delete does not read it; the delete
                // always removes the ID from the MRU list.
                DataPortal.Delete(new Criteria(_ID, true));
            }
            else
                throw new System.Security.SecurityException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.Part")));

        }

        #endregion

        #region Lookup Type Objects

        public static Guid GetIDFromName(string Name)
        {
            // Returns the ID of the aPart row whose ANAME matches the argument, as looked up by
            // GuidFetcher; the other lookups below differ only in the column searched.
            return GuidFetcher.GetItem("APART", "ANAME", Name);
        }
        public static Guid GetIDFromPartNumber(string PartNumber)
        {
            return GuidFetcher.GetItem("APART", "APARTNUMBER", PartNumber);
        }

        public static Guid GetIDFromManufacturerNumber(string ManufacturerNumber)
        {
            return GuidFetcher.GetItem("APART", "AMANUFACTURERNUMBER", ManufacturerNumber);
        }

        public static Guid GetIDFromWholesalerNumber(string WholesalerNumber)
        {
            return GuidFetcher.GetItem("APART", "AWHOLESALERNUMBER", WholesalerNumber);
        }

        public static Guid GetIDFromAlternativeWholesalerNumber(string AlternativeWholesalerNumber)
        {
            return GuidFetcher.GetItem("APART", "AALTERNATIVEWHOLESALERNUMBER", AlternativeWholesalerNumber);
        }

        public static Guid GetIDFromUPCCode(string UPC)
        {
            return GuidFetcher.GetItem("APART", "AUPC", UPC);
        }


        #endregion

        #region Data Access
        /// <summary>
        ///     Loads a <see cref="Part"/> object from the database, based on given criteria.
        /// </summary>
        /// <param name="Criteria">The criteria holding the ID of the Part to fetch.</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Cleared first because PartNumber below is assigned through its property, whose
            // setter would throw if the flag were still set.
            bReadOnly = false;
            Criteria crit = (Criteria)Criteria;

            SafeDataReader dr = null;
            try
            {
                // SELECT * is read by column name below, so the order of the table's columns does
                // not matter.
                dr = DBUtil.GetReaderFromSQLString
                ("SELECT * FROM aPart WHERE aID=@ID;"
                , crit.ID);

                // A missing row is reported through DBUtil.ThrowFetchError with the requested ID
                // in the message.
                if (!dr.Read())
                {
                    DBUtil.ThrowFetchError("Part ID: " + crit.ID.ToString());
                }
                mID = dr.GetGuid("aID");
                mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                mCreator = dr.GetGuid("aCreator");
                mModifier = dr.GetGuid("aModifier");
                mCustom1 = dr.GetString("aCustom1");
                mCustom2 = dr.GetString("aCustom2");
                mCustom3 = dr.GetString("aCustom3");
                mCustom4 = dr.GetString("aCustom4");
                mCustom5 = dr.GetString("aCustom5");
                mCustom6 = dr.GetString("aCustom6");
                mCustom7 = dr.GetString("aCustom7");
                mCustom8 = dr.GetString("aCustom8");
                mCustom9 = dr.GetString("aCustom9");
                mCustom0 = dr.GetString("aCustom0");

                mActive = dr.GetBoolean("AACTIVE");
                mName = dr.GetString("aName");
                mNotes = dr.GetString("aNotes");
                mAlert = dr.GetString("AALERT");
                mAlternativeWholesalerID = dr.GetGuid("AALTERNATIVEWHOLESALERID");
                mAlternativeWholesalerNumber = dr.GetString("AALTERNATIVEWHOLESALERNUMBER");
                mCost = dr.GetDecimal("aCost");
                mManufacturerID = dr.GetGuid("aManufacturerID");
                mManufacturerNumber = dr.GetString("aManufacturerNumber");
                mPartAssemblyID = dr.GetGuid("aPartAssemblyID");
                mPartCategoryID = dr.GetGuid("aPartCategoryID");
                // Unlike the other fields this one goes through the property, so the required and
                // length rules are evaluated against the stored value; the dirty mark it sets is
                // cleared by MarkOld below.
                PartNumber = dr.GetString("aPartNumber");
                mRetail = dr.GetDecimal("aRetail");
                mTrackSerialNumber = dr.GetBoolean("aTrackSerialNumber");
                mUnitOfMeasureID = dr.GetGuid("aUnitOfMeasureID");
                mUPC = dr.GetString("aUPC");
                mWholesalerID = dr.GetGuid("aWholesalerID");
                mWholesalerNumber = dr.GetString("aWholesalerNumber");

                // The part reader must be closed before the same helper opens a second reader for
                // the assigned documents.
                dr.Close();
                // Documents are selected by the part's ID together with the fixed root-object-type
                // value written in the SQL.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=14);", crit.ID);
                // The collection reads its rows from the reader passed in; the part type is given
                // both as root type and as owner type.
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Part, RootObjectTypes.Part);
                dr.Close();

            }
            finally
            {
                // Closes the document reader, or the part reader when an error stopped the method
                // earlier; a second close or a null reader is ignored by the empty catch.
                try { dr.Close(); }
                catch { }
            }

            // Marks the loaded object as not new and not dirty, undoing the dirty mark left by the
            // PartNumber assignment above.
            MarkOld();

            // The part is added to the MRU list only when the caller asked for it and the
            // application setting allows automatic MRU updates.
            if (crit.TrackMRU && AyaBizUtils.AllowAutomaticMRUOnUpdate)
            {
                AyaBizUtils.MRU.Add(RootObjectTypes.Part, mID);
            }
            // Set last so that the loading code above is never blocked by it; a right level below
            // 3 leaves the loaded part viewable but every setter throws.
            bReadOnly = AyaBizUtils.Right("Object.Part") < 3;


        }


        /// <summary>
        ///     Updates in the database all changes made to the <see cref="Part"/> object.
        /// </summary>
        protected override void DataPortal_Update()
        {
            if (!base.IsNew)
            {
                //Guard against someone else making changes
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPart");
            }
            // Deletion is done only through DeleteItem; a part marked for deletion and then saved
            // raises a localized ApplicationException.
            if (base.IsDeleted)
            {
                throw new ApplicationException(string.Format(BLL.LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), BLL.LocalizedTextTable.GetLocalizedTextDirect("O.Part")));
            }

            // Captured once so that the stored @Modified value and the in-memory mModified set
            // after the save refer to the same moment.
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper insertCommand = null;

            // New parts get an INSERT that also writes aCreated and aCreator, while existing parts
            // get an UPDATE that leaves the creation columns unchanged.
            if (base.IsNew)
            {
                insertCommand = DBUtil.GetCommandFromSQL("INSERT INTO aPart" +
                        " (aID, AACTIVE, aName, aNotes, AALERT, aPartNumber, aPartCategoryID, aManufacturerID, aWholesalerID," +
                        " aManufacturerNumber, aWholesalerNumber, AALTERNATIVEWHOLESALERID, AALTERNATIVEWHOLESALERNUMBER," +
                        " aCost, aRetail, aUnitOfMeasureID, aPartAssemblyID, aUPC, aTrackSerialNumber," +
                        " aCreated,aModified,aCreator,aModifier," +
                        " aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0)" +
                        " VALUES (@ID,@Active,@Name,@Notes,@Alert,@PartNumber,@PartCategoryID," +
                        "@ManufacturerID, @WholesalerID,@ManufacturerNumber,@WholesalerNumber," +
                        "@AlternativeWholesalerID, @AlternativeWholesalerNumber,@Cost,@Retail,@UnitOfMeasureID," +
                        "@PartAssemblyID,@UPC,@TrackSerialNumber,@Created, @Modified, @CurrentUserID,@CurrentUserID," +
                        " @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0)"
                        );

            }
            else
            {
                // The current user is written only to aModifier here, and aModified takes the new
                // timestamp.
                insertCommand = DBUtil.GetCommandFromSQL("UPDATE aPart SET aID=@ID, AACTIVE=@Active, aName=@Name, aNotes=@Notes, AALERT=@Alert, aPartNumber=@PartNumber, " +
                    "aPartCategoryID=@PartCategoryID, aManufacturerID=@ManufacturerID, aWholesalerID=@WholesalerID," +
                    " aManufacturerNumber=@ManufacturerNumber, aWholesalerNumber=@WholesalerNumber, AALTERNATIVEWHOLESALERID=@AlternativeWholesalerID, AALTERNATIVEWHOLESALERNUMBER=@AlternativeWholesalerNumber," +
                    " aCost=@Cost, aRetail=@Retail, aUnitOfMeasureID=@UnitOfMeasureID, aPartAssemblyID=@PartAssemblyID," +
                    " aUPC=@UPC, aTrackSerialNumber=@TrackSerialNumber, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0" +

                    " WHERE aID=@ID");
            }
            // The same parameter list serves both statements, bound by name, so each parameter
            // added here must match a name used in the SQL.
            insertCommand.AddInParameter("@ID", DbType.Guid, mID);
            insertCommand.AddInParameter("@Active", DbType.Boolean, mActive);
            // Notes, alert and the custom fields use the large-string binding, while the shorter
            // number and name fields use DbType.String.
            insertCommand.AddLargeStringInParameter("@Notes", mNotes);
            insertCommand.AddInParameter("@Name", DbType.String, mName);
            insertCommand.AddLargeStringInParameter("@Alert", mAlert);
            insertCommand.AddInParameter("@AlternativeWholesalerID", DbType.Guid, mAlternativeWholesalerID);
            insertCommand.AddInParameter("@AlternativeWholesalerNumber", DbType.String, mAlternativeWholesalerNumber);
            insertCommand.AddInParameter("@Cost", DbType.Decimal, mCost);
            insertCommand.AddInParameter("@ManufacturerID", DbType.Guid, mManufacturerID);
            insertCommand.AddInParameter("@ManufacturerNumber", DbType.String, mManufacturerNumber);
            insertCommand.AddInParameter("@PartAssemblyID", DbType.Guid, mPartAssemblyID);
            insertCommand.AddInParameter("@PartCategoryID", DbType.Guid, mPartCategoryID);
            insertCommand.AddInParameter("@PartNumber", DbType.String, mPartNumber);
            insertCommand.AddInParameter("@Retail", DbType.Decimal, mRetail);
            insertCommand.AddInParameter("@TrackSerialNumber", DbType.Boolean, mTrackSerialNumber);
            insertCommand.AddInParameter("@UnitOfMeasureID", DbType.Guid, mUnitOfMeasureID);
            insertCommand.AddInParameter("@UPC", DbType.String, mUPC);
            insertCommand.AddInParameter("@WholesalerID", DbType.Guid, mWholesalerID);
            insertCommand.AddInParameter("@WholesalerNumber", DbType.String, mWholesalerNumber);
            insertCommand.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
            // mCreated is converted to UTC and its DBValue is bound, so an empty creation date is
            // passed in the form SmartDate gives for an empty value rather than as a date.
            insertCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
            // Stored in UTC; on the next fetch DBUtil.ToLocal converts it back to local time.
            insertCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
            insertCommand.AddLargeStringInParameter("@Custom1", mCustom1);
            insertCommand.AddLargeStringInParameter("@Custom2", mCustom2);
            insertCommand.AddLargeStringInParameter("@Custom3", mCustom3);
            insertCommand.AddLargeStringInParameter("@Custom4", mCustom4);
            insertCommand.AddLargeStringInParameter("@Custom5", mCustom5);
            insertCommand.AddLargeStringInParameter("@Custom6", mCustom6);
            insertCommand.AddLargeStringInParameter("@Custom7", mCustom7);
            insertCommand.AddLargeStringInParameter("@Custom8", mCustom8);
            insertCommand.AddLargeStringInParameter("@Custom9", mCustom9);
            insertCommand.AddLargeStringInParameter("@Custom0", mCustom0);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                // The row write, the document changes and the keyword index are committed
                // together, so a failure in any of them leaves none of them saved.
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    // The part row is written before the documents and keywords that refer to its
                    // ID.
                    DBUtil.DB.ExecuteNonQuery(insertCommand, tr);
                    //Assigned Docs
                    mDocs.Update(tr);
                    // Keyword processing receives IsNew, so it must run before MarkOld below
                    // changes that flag; the keywords come from AyaBizUtils.Break over the name,
                    // notes, part and supplier numbers, UPC, alert and all custom fields.
                    DBUtil.ProcessKeywords(tr, mID, RootObjectTypes.Part, IsNew, AyaBizUtils.Break(false, new string[] { mName, mNotes, mPartNumber
                        , mManufacturerNumber, mWholesalerNumber, mAlternativeWholesalerNumber, mUPC, mAlert,
                         mCustom1, mCustom2, mCustom3, mCustom4, mCustom5,
                     mCustom6, mCustom7, mCustom8, mCustom9, mCustom0    
                    }));

                    // Marks the object as saved and clean before the commit; if anything above
                    // throws, the catch rolls back and rethrows, so the caller sees the original
                    // exception.
                    MarkOld();
                    tr.Commit();
                }
                catch
                {
                    // Rolls back the row, documents and keywords together, and the bare throw
                    // keeps the original exception and stack trace.
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }

            // Updates the in-memory modification time only after the transaction has finished, so
            // the next save's CheckSafeToUpdate compares against the time just written.
            mModified.Date = dtNow;
            // A successful save also records the part in the MRU list when the application setting
            // allows it.
            if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
            {
                AyaBizUtils.MRU.Add(RootObjectTypes.Part, mID);
            }

        }

        /// <summary>
        /// Deletes the <see cref="Part"/> object from the database, based on given criteria.
        /// </summary>
        /// <param name="Criteria">The criteria holding the ID of the Part to delete.</param>
        protected override void DataPortal_Delete(object Criteria)
        {
            // Deletion works from the criteria only, so it needs the ID and not a loaded Part
            // object.
            Criteria crit = (Criteria)Criteria;
            DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aPart WHERE aID = @ID;");
            deleteCommand.AddInParameter("@ID", DbType.Guid, crit.ID);
            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                // The row, its keywords and its assigned documents are removed in one transaction
                // so that none of them is left behind by a partial delete.
                IDbTransaction tr = cn.BeginTransaction();
                try
                {
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, tr);
                    // Keywords and documents are removed by the part type and ID, matching how
                    // DataPortal_Update stored them.
                    DBUtil.RemoveKeywords(tr, RootObjectTypes.Part, crit.ID);
                    DBUtil.RemoveDocs(tr, RootObjectTypes.Part, crit.ID);
                    tr.Commit();

                }
                catch
                {
                    // On any failure all three deletions are undone and the exception is rethrown,
                    // so the MRU removal below is skipped.
                    tr.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }
            // Runs only after a successful commit, so the MRU list keeps the part when the delete
            // fails.
            AyaBizUtils.MRU.Remove(RootObjectTypes.Part, crit.ID);

        }

        #region Criteria class

        /// <summary>
        /// Serializable because DataPortal may carry the criteria across the same boundary as the
        /// business object.
        /// </summary>
        [System.Serializable()]
        private class Criteria
        {
            public System.Guid ID;
            /// <summary>
            /// Read only by DataPortal_Fetch; DeleteItem also sets it, but DataPortal_Delete
            /// ignores it.
            /// </summary>
            public bool TrackMRU;
            public Criteria(System.Guid _ID, bool _TrackMRU)
            {
                this.ID = _ID;
                this.TrackMRU = _TrackMRU;

            }
        }
        #endregion
        #endregion

        #region Validation
        /// <summary>
        /// A part with valid fields but an invalid document collection still counts as invalid,
        /// which also blocks CanDuplicate.
        /// </summary>
        public override bool IsValid
        {
            get { return base.IsValid && mDocs.IsValid; }
        }
        /// <summary>
        /// Changing only the documents makes the part dirty, so a save writes the row and the
        /// documents even when no part field changed.
        /// </summary>
        public override bool IsDirty
        {
            get { return base.IsDirty || mDocs.IsDirty; }
        }
        #endregion

        #endregion
    }
}
