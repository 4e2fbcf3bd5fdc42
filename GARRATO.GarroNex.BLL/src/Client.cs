/*
 * Represents one client record as an editable CSLA root business object. Private fields hold the
 * row; each setter refuses changes on a read-only instance, records validation rules through
 * BrokenRules and marks the object dirty. Static factory methods check the user's Client right
 * level, then go through DataPortal, which runs DataPortal_Fetch, DataPortal_Update or
 * DataPortal_Delete. These read or write aClient together with its two Address children and the
 * assigned documents. After a save the update path refreshes keywords, the MRU list and
 * contract-expiry notifications, and it deactivates preventive maintenance records when the client
 * was made inactive. Other static helpers build search results and notification text, and
 * bulk-delete a client's workorders or units.
 */
using System;
using System.Data;
using System.Security;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Client business object (editable root)
	/// </summary>
	[Serializable]
    public class Client : BusinessBase
    {
        /// <summary>
        /// Set at the end of DataPortal_Fetch when the user's Client right is below 3. Every setter
        /// checks it first and calls ThrowSetError, so a read-only fetched instance rejects all
        /// edits. Objects built by NewItem are writable because the constructor clears it.
        /// </summary>
        private bool bReadOnly;

        /// <summary>
        /// Primary key. The constructor generates it for new objects and DataPortal_Fetch
        /// overwrites it from aID. NewItem stamps it onto both addresses, and it keys keywords,
        /// documents, MRU entries and notification events. Equals and GetHashCode use only this
        /// value.
        /// </summary>
        private Guid mID;
        private string mName;
        /// <summary>
        /// Both dates are held in local time: the fetch converts stored values with ToLocal, and
        /// DataPortal_Update converts them back with ToUTC before writing. mModified is also what
        /// CheckSafeToUpdate receives on the next save, and it is refreshed after each successful
        /// save.
        /// </summary>
        private SmartDate mCreated;
        private SmartDate mModified;
        private bool mActive;
        /// <summary>
        /// Only filled from the database on fetch. Saving takes the creator and modifier from
        /// base.CurrentUserID, not from these fields.
        /// </summary>
        private Guid mCreator;
        private Guid mModifier;

        private Guid mDispatchZoneID;
        private string mWebAddress = "";
        private string mPopUpNotes = "";
        private Guid mClientGroupID;
        private bool mBillHeadOffice;
        /// <summary>
        /// Starts as Guid.Empty. Turning BillHeadOffice on before a head office is chosen therefore
        /// breaks the HeadOfficeIDRequired rule.
        /// </summary>
        private Guid mHeadOfficeID = Guid.Empty;
        private string mNotes = "";
        private Guid mDefaultServiceTemplateID;
        private Guid mRegionID;
        private string mTechNotes = "";
        private string mAccountNumber = "";

        /// <summary>
        /// Child objects, created by NewItem or loaded in DataPortal_Fetch. They are saved inside
        /// the same transaction as the client row and are counted by the IsValid and IsDirty
        /// overrides. The public properties expose them read-only, so callers edit their fields
        /// rather than replace them.
        /// </summary>
        private Address mGoToAddress;
        private Address mMailToAddress;
        private AssignedDocs mDocs;
        /// <summary>
        /// Unlike the other string fields, the ten custom fields have no initializer, so they are
        /// null on a new object until assigned. Their setters cap them at 500 characters, and
        /// DataPortal_Update writes them as large string parameters so line breaks survive.
        /// </summary>
        private string mCustom1;
        private string mCustom2;
        private string mCustom3;
        private string mCustom4;
        private string mCustom5;
        private string mCustom6;
        private string mCustom7;
        private string mCustom8;
        private string mCustom9;
        private string mCustom0;
        private bool mUsesBanking;
        private Guid mContractID;
        /// <summary>
        /// An empty SmartDate means no expiry date. DataPortal_Update replaces an empty value with
        /// a fixed far-future date in this field before writing it, so after a save the field is no
        /// longer empty.
        /// </summary>
        private SmartDate mContractExpires;
        /// <summary>
        /// Both flags are raised only by their setters and drive post-save work in
        /// DataPortal_Update. A changed expiry adds, updates or removes the ContractExpire
        /// notification event. A change of Active that leaves it false deactivates the client's
        /// preventive maintenance records.
        /// </summary>
        private bool mContractExpiryChanged;
        private bool mActiveChanged;
        private string mContactNotes = "";
        private string mContact = "";
        private string mPhone1 = "";
        private string mPhone2 = "";
        private string mPhone3 = "";
        private string mPhone4 = "";
        private string mPhone5 = "";
        private string mEmail = "";
        private bool mSendNotifications = true;

        //cslacop:suppress
        private bool? bCanWiki;

        /// <summary>
        /// default constructor
        /// </summary>
        private Client()
        {
            // Cleared first because the Name and Active assignments below go through setters that
            // check it.
            bReadOnly = false;
            //init defaults
            this.mID = Guid.NewGuid();
            // Goes through the setter on purpose: mName moves from null to an empty string, which
            // breaks NameRequired. A new client is therefore invalid until it is given a name.
            Name = "";
            // Also goes through the setter: mActive moves from false to true, which marks the
            // object dirty and raises mActiveChanged. Because Active ends up true, the save does
            // not deactivate any PM records.
            Active = true;
            // Assigned directly, so the RegionIDRequired rule is not evaluated for the default
            // region. It only runs when RegionID is later changed.
            mRegionID = Region.DefaultRegionID;
            // The created stamp is the current working time when the object is built in memory,
            // not when it is first saved. mModified stays empty until a save sets it.
            mCreated = new SmartDate(BLL.DBUtil.CurrentWorkingDateTime);
            mModified = new SmartDate();
            mCreator = Guid.Empty;
            mModifier = Guid.Empty;
            mUsesBanking = false;
            mContractID = Guid.Empty;
            mContractExpires = new SmartDate();
        }

        #region Business Properties
        /// <summary>
        /// Get/set the AccountNumber property
        /// </summary>	
        public string AccountNumber
        {
            get { return mAccountNumber; }
            set
            {
                // Every setter in this class follows this pattern. A read-only instance throws
                // before anything changes. An unchanged value returns without marking the object
                // dirty. A new value is stored first and validated afterwards, so an over-long
                // value is still held but leaves the object invalid.
                if (bReadOnly) { ThrowSetError(); return; }
                if (mAccountNumber != value)
                {
                    mAccountNumber = value;
                    // Example: assigning a 256-character account number breaks AccountNumberLength
                    // and IsValid becomes false. Assigning a 255-character value afterwards
                    // re-evaluates the same rule and clears it.
                    BrokenRules.Assert("AccountNumberLength", "Error.Object.FieldLengthExceeded255,Client.Label.AccountNumber", "AccountNumber", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the DispatchZoneID property
        /// </summary>
        public Guid DispatchZoneID
        {
            get { return mDispatchZoneID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDispatchZoneID != value)
                {
                    // No rule is attached, so Guid.Empty is accepted here, unlike RegionID.
                    mDispatchZoneID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the ClientGroupID property
        /// </summary>
        public Guid ClientGroupID
        {
            get { return mClientGroupID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mClientGroupID != value)
                {
                    // Like DispatchZoneID, any Guid, including Guid.Empty, is accepted; only the
                    // change guard and the dirty mark apply.
                    mClientGroupID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the DefaultServiceTemplateID property
        /// </summary>
        public Guid DefaultServiceTemplateID
        {
            get { return mDefaultServiceTemplateID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mDefaultServiceTemplateID != value)
                {
                    // Stored as given with no validation and written to ADEFAULTSERVICETEMPLATEID
                    // on save.
                    mDefaultServiceTemplateID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the HeadOfficeID property
        /// </summary>
        public Guid HeadOfficeID
        {
            get { return mHeadOfficeID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mHeadOfficeID != value)
                {
                    mHeadOfficeID = value;

                    // The BillHeadOffice setter asserts this same rule name against the same
                    // property, and each setter re-evaluates it from both fields, so whichever is
                    // set last decides. Example: BillHeadOffice true with an empty head office
                    // breaks the rule; assigning a non-empty HeadOfficeID then clears it.
                    BrokenRules.Assert("HeadOfficeIDRequired", "Error.Object.RequiredFieldEmpty,O.HeadOffice", "BillHeadOffice", value == Guid.Empty && mBillHeadOffice == true);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the RegionID property
        /// </summary>
        public Guid RegionID
        {
            get { return mRegionID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mRegionID != value)
                {
                    mRegionID = value;
                    // An empty region breaks RegionIDRequired. The region is also what
                    // GetSearchResult checks with InYourRegion before showing this client to a
                    // user.
                    BrokenRules.Assert("RegionIDRequired", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", value == Guid.Empty);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the ID property
        /// </summary>	
        public Guid ID { get { return mID; } }

        /// <summary>
        /// Get the Created property
        /// </summary>
        public string Created { get { return mCreated.ToString(); } }

        /// <summary>
        /// Get the Modified property
        /// </summary>
        public string Modified { get { return mModified.ToString(); } }

        /// <summary>
        /// Get the Creator property
        /// </summary>
        public Guid Creator { get { return mCreator; } }

        /// <summary>
        /// Get the Modifier property
        /// </summary>
        public Guid Modifier { get { return mModifier; } }

        /// <summary>
        /// Get or set the Name property
        /// </summary>
        public string Name
        {
            get
            {
                return mName;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mName != value)
                {
                    mName = value;
                    // Two independent rules: an empty name breaks NameRequired, and one over 255
                    // characters breaks NameLength. DataPortal_Fetch also assigns through this
                    // setter, so both rules reflect the loaded name.
                    BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,Client.Label.Name", "Name", (value.Length == 0));
                    BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,Client.Label.Name", "Name", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the Active property
        /// </summary>
        public bool Active
        {
            get
            {
                return mActive;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mActive != value)
                {
                    // The flag records that Active was edited since load or creation.
                    // DataPortal_Update combines it with the new value and acts only when the
                    // client ended up inactive.
                    mActive = value;
                    //Must mark it as having changed so that PM signals get deactivated if needed
                    mActiveChanged = true;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get the address for goto property
        /// </summary>
        public Address GoToAddress
        {
            // Returned by reference. Callers such as Duplicate edit its fields directly, and
            // DataPortal_Update saves it as the physical address.
            get { return mGoToAddress; }
        }

        /// <summary>
        /// Get the mail to address property
        /// </summary>
        public Address MailToAddress
        {
            // Returned by reference like GoToAddress. It is saved as the postal address, and
            // PopulateBothAddresses may fill it from the goto address.
            get { return mMailToAddress; }
        }

        /// <summary>
        /// Get or set the WebAddress property
        /// </summary>
        public string WebAddress
        {
            get
            {
                return mWebAddress;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mWebAddress != value)
                {
                    mWebAddress = value;
                    // Limited to 255 characters. Web address is one of the fields fed to both
                    // keywords and search text.
                    BrokenRules.Assert("WebAddressLength", "Error.Object.FieldLengthExceeded255,Common.Label.WebAddress", "WebAddress", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the PopUpNotes property
        /// </summary>
        public string PopUpNotes
        {
            get
            {
                return mPopUpNotes;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPopUpNotes != value)
                {
                    mPopUpNotes = value;
                    // No length rule. DataPortal_Update sends pop-up notes as a large string
                    // parameter.
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the BillHeadOffice property
        /// </summary>
        public bool BillHeadOffice
        {
            get
            {
                return mBillHeadOffice;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mBillHeadOffice != value)
                {
                    mBillHeadOffice = value;
                    // Mirror of the check in HeadOfficeID. Example: switching this on for a client
                    // whose head office is still Guid.Empty leaves the object invalid until a head
                    // office is assigned.
                    BrokenRules.Assert("HeadOfficeIDRequired", "Error.Object.RequiredFieldEmpty,O.HeadOffice", "BillHeadOffice", (value == true && mHeadOfficeID == Guid.Empty));
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the Notes property
        /// </summary>
        public string Notes
        {
            get
            {
                return mNotes;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mNotes != value)
                {
                    // Free-text notes have no length rule and are saved as a large string
                    // parameter.
                    mNotes = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get the assigned docs
        /// </summary>
        public AssignedDocs Docs
        {
            get
            {
                // Loaded from AASSIGNEDDOC on fetch, saved through mDocs.Update inside the client
                // transaction, and counted by IsValid and IsDirty.
                return mDocs;
            }
        }

        /// <summary>
        /// Get or set the TechNotes property
        /// </summary>
        public string TechNotes
        {
            get
            {
                return mTechNotes;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mTechNotes != value)
                {
                    // Unlimited like Notes. uiHasTechNotes reports whether anything other than
                    // whitespace is stored here.
                    mTechNotes = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Contact property
        /// </summary>		
        public string Contact
        {
            get { return mContact; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mContact != value)
                {
                    mContact = value;
                    // The contact name allows up to 500 characters, while the phone and email
                    // fields below stop at 255.
                    BrokenRules.Assert("ContactLength", "Error.Object.FieldLengthExceeded500,Client.Label.Contact", "Contact", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Phone1 property
        /// </summary>		
        public string Phone1
        {
            get { return mPhone1; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPhone1 != value)
                {
                    mPhone1 = value;
                    // Each of the five phone setters uses its own PhoneNLength rule. A long Phone1
                    // does not affect the validity of the other phones.
                    BrokenRules.Assert("Phone1Length", "Error.Object.FieldLengthExceeded255,Client.Label.Phone1", "Phone1", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Phone2 property
        /// </summary>		
        public string Phone2
        {
            get { return mPhone2; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPhone2 != value)
                {
                    mPhone2 = value;
                    BrokenRules.Assert("Phone2Length", "Error.Object.FieldLengthExceeded255,Client.Label.Phone2", "Phone2", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Phone3 property
        /// </summary>		
        public string Phone3
        {
            get { return mPhone3; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPhone3 != value)
                {
                    mPhone3 = value;
                    BrokenRules.Assert("Phone3Length", "Error.Object.FieldLengthExceeded255,Client.Label.Phone3", "Phone3", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Phone4 property
        /// </summary>		
        public string Phone4
        {
            get { return mPhone4; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPhone4 != value)
                {
                    mPhone4 = value;
                    BrokenRules.Assert("Phone4Length", "Error.Object.FieldLengthExceeded255,Client.Label.Phone4", "Phone4", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Phone5 property
        /// </summary>		
        public string Phone5
        {
            get { return mPhone5; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mPhone5 != value)
                {
                    mPhone5 = value;
                    BrokenRules.Assert("Phone5Length", "Error.Object.FieldLengthExceeded255,Client.Label.Phone5", "Phone5", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Email property
        /// </summary>		
        public string Email
        {
            get { return mEmail; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mEmail != value)
                {
                    mEmail = value;
                    // Only the length is checked here; the address format is not validated.
                    BrokenRules.Assert("EmailLength", "Error.Object.FieldLengthExceeded255,Client.Label.Email", "Email", value.Length > 255);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the ContactNotes property
        /// </summary>		
        public string ContactNotes
        {
            get { return mContactNotes; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mContactNotes != value)
                {
                    // Contact notes have no length rule and are written as a large string
                    // parameter.
                    mContactNotes = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom1 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom1
        {
            get { return mCustom1; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom1 != value)
                {
                    mCustom1 = value;
                    // Only the length is checked: more than 500 characters breaks Custom1Length,
                    // and the content itself is not validated. The other nine custom setters
                    // repeat this with their own rule names.
                    BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom1", "Custom1", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom2 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom2
        {
            get { return mCustom2; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom2 != value)
                {
                    mCustom2 = value;
                    BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom2", "Custom2", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom3 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom3
        {
            get { return mCustom3; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom3 != value)
                {
                    mCustom3 = value;
                    BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom3", "Custom3", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom4 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom4
        {
            get { return mCustom4; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom4 != value)
                {
                    mCustom4 = value;
                    BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom4", "Custom4", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom5 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom5
        {
            get { return mCustom5; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom5 != value)
                {
                    mCustom5 = value;
                    BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom5", "Custom5", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom6 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom6
        {
            get { return mCustom6; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom6 != value)
                {
                    mCustom6 = value;
                    BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom6", "Custom6", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom7 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom7
        {
            get { return mCustom7; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom7 != value)
                {
                    mCustom7 = value;
                    BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom7", "Custom7", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom8 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom8
        {
            get { return mCustom8; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom8 != value)
                {
                    mCustom8 = value;
                    BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom8", "Custom8", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom9 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom9
        {
            get { return mCustom9; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom9 != value)
                {
                    mCustom9 = value;
                    BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom9", "Custom9", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get/set the Custom0 property - As it's a user defined field, it's not verified
        /// </summary>		
        public string Custom0
        {
            get { return mCustom0; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mCustom0 != value)
                {
                    mCustom0 = value;
                    BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Client.Label.Custom0", "Custom0", value.Length > 500);
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the UsesBanking property
        /// </summary>
        public bool UsesBanking
        {
            get
            {
                return mUsesBanking;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                if (mUsesBanking != value)
                {
                    // A plain flag with no rule; it is copied by Duplicate and saved to
                    // aUsesBanking.
                    mUsesBanking = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get or set the ContractID property
        /// </summary>
        public Guid ContractID
        {
            get { return mContractID; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                //the contract name is not stored to prevent having to load unnecessary data, only fetched on demand
                if (mContractID != value)
                {
                    // Changing the contract does not raise mContractExpiryChanged. Notification
                    // events are refreshed on save only when the expiry itself was edited.
                    mContractID = value;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Get the ContractName property
        /// </summary>
        public string ContractName
        {
            get
            {
                // An empty contract ID returns an empty string without a lookup. Otherwise the
                // name is read from aContract by ID on every get, because only the ID is kept on
                // this object.
                if (mContractID == Guid.Empty)
                    return "";
                NameFetcher contractData = NameFetcher.GetItem("aContract", "aName", mContractID);
                return contractData.RecordName;
            }
        }

        /// <summary>
        /// Get or set the ContractExpires property
        /// </summary>
        public object ContractExpires
        {
            // Typed as object so callers can pass either a date or DBNull. The getter returns the
            // SmartDate's DBValue, which is DBNull when no expiry is set.
            get { return mContractExpires.DBValue; }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                // Only a real change, as judged by SmartDateEquals, raises mContractExpiryChanged.
                // Re-assigning the same date does not trigger notification work on save.
                if (!AyaBizUtils.SmartDateEquals(mContractExpires, value))
                {
                    mContractExpires.DBValue = value;
                    mContractExpiryChanged = true;
                    MarkDirty();
                }
            }
        }

        /// <summary>
        /// Calculate whether a contract is currently in effect or not
        /// Expiry dates empty = never expires
        /// </summary>
        public bool ContractInEffect
        {
            get
            {
                // The checks run in order. No contract gives false whatever the date, and a
                // contract with an empty expiry is always in effect. Otherwise the contract holds
                // only while the expiry is strictly later than the current working time: an expiry
                // one hour ahead gives true, and an expiry equal to now gives false.
                if (mContractID == Guid.Empty)
                    return false;
                if (mContractExpires.IsEmpty)
                    return true;
                if (mContractExpires.Date > DBUtil.CurrentWorkingDateTime)
                    return true;
                return false;
            }
        }

        #endregion Business Properties


        #region Business Methods

        /// <summary>
        /// It is user desirable to have the ability to use the goto address as the mail to address
        /// so that if user only sets one address it fills out both, so if goto filled out but
        /// mail not, copy over..
        /// </summary>
        public void PopulateBothAddresses()
        {
            // Only the case where exactly one address is filled copies anything; when both are
            // filled or both are empty, nothing changes. Example: a filled goto address with an
            // empty mail address copies the goto fields into the mail address.
            if (!mGoToAddress.IsEmpty && !mMailToAddress.IsEmpty)
                return;
            if (mGoToAddress.IsEmpty && mMailToAddress.IsEmpty)
                return;
            if (mGoToAddress.IsEmpty)
                Address.Copy(mMailToAddress, mGoToAddress);
            else
                Address.Copy(mGoToAddress, mMailToAddress);
        }

        /// <summary>
        /// Build a string containing items in phone and email fields   
        /// </summary>
        public string GetPrimaryContactDefaultContactInfo()
        {
            // Lines are built in a fixed order, the five phones and then email. Each is passed to
            // AyaBizUtils.SS as a localized label followed by ": ", the field value and a CRLF
            // terminator.
            StringBuilder SS = new StringBuilder();
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Phone1") + ": ", Phone1, "\r\n"));
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Phone2") + ": ", Phone2, "\r\n"));
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Phone3") + ": ", Phone3, "\r\n"));
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Phone4") + ": ", Phone4, "\r\n"));
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Phone5") + ": ", Phone5, "\r\n"));
            SS.Append(AyaBizUtils.SS(LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Email") + ": ", Email, "\r\n"));
            return SS.ToString();
        }

        /// <summary>
        /// Does WIKI have info on this object instance
        /// </summary>
        public bool CanWiki
        {
            get
            {
                // Looked up once and cached in the nullable field for the life of this instance. A
                // wiki page added later is not reflected until the client is loaded again.
                if (!bCanWiki.HasValue)
                    bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.Client, mID);

                return bCanWiki.Value;
            }
        }


        /// <summary>
        /// Get or set the SendNotifications property
        /// </summary>
        public bool SendNotifications
        {
            get
            {
                return mSendNotifications;
            }
            set
            {
                if (bReadOnly) { ThrowSetError(); return; }
                // Defaults to true on new objects through the field initializer; the fetch
                // replaces it with ASENDNOTIFICATIONS.
                if (mSendNotifications != value)
                {
                    mSendNotifications = value;
                    MarkDirty();
                }
            }
        }

        #endregion //Business Methods

        #region Duplicate

        /// <summary>
        /// Duplicating requires write rights, and the source must be already saved, unchanged and
        /// valid. Because IsDirty and IsValid are overridden, an edited or invalid address or
        /// document list also blocks it.
        /// </summary>
        public bool CanDuplicate
        {
            get
            {
                //allow users that have write rights to duplicate it as a new item
                if (AyaBizUtils.CanWrite(RootObjectTypes.Client) == false)
                    return false;

                if (this.IsDirty || this.IsNew || IsValid == false)
                    return false;
                return true;

            }
        }

        /// <summary>
        /// Create a new item based on this one, used for duplicate
        /// 
        /// Don't forget to make sure it's a valid duplicate source object before calling this
        /// by first checking CanDuplicate
        /// 
        /// </summary>
        public Client Duplicate()
        {
            // NewItem applies its own right check, so a SecurityException can still come from
            // here. The copy gets a fresh ID, a created time of now, and Active true from the
            // constructor, since Active is not copied.
            Client D = (Client)Client.NewItem();
            //make name unique
            D.Name = DBUtil.CurrentWorkingDateTime.ToString();

            //copy data    
            D.AccountNumber = this.AccountNumber;
            // BillHeadOffice is copied before HeadOfficeID. Example: a source billing a head
            // office breaks HeadOfficeIDRequired on the copy at this step, and the HeadOfficeID
            // assignment further down clears it again.
            D.BillHeadOffice = this.BillHeadOffice;
            D.ClientGroupID = this.ClientGroupID;
            D.Contact = this.Contact;
            D.ContactNotes = this.ContactNotes;
            // Copying a non-empty expiry raises the copy's mContractExpiryChanged. Saving the
            // duplicate then registers its own ContractExpire notification when notifications are
            // on.
            D.ContractExpires = this.ContractExpires;
            D.ContractID = this.ContractID;
            D.Custom0 = this.Custom0;
            D.Custom1 = this.Custom1;
            D.Custom2 = this.Custom2;
            D.Custom3 = this.Custom3;
            D.Custom4 = this.Custom4;
            D.Custom5 = this.Custom5;
            D.Custom6 = this.Custom6;
            D.Custom7 = this.Custom7;
            D.Custom8 = this.Custom8;
            D.Custom9 = this.Custom9;
            D.DefaultServiceTemplateID = this.DefaultServiceTemplateID;
            D.DispatchZoneID = this.DispatchZoneID;
            D.Email = this.Email;
            // Address fields are copied one by one into the copy's own address children, which
            // NewItem already linked to the new ID. No address object is shared between the two
            // clients.
            D.GoToAddress.City = this.GoToAddress.City;
            D.GoToAddress.Country = this.GoToAddress.Country;
            D.GoToAddress.CountryCode = this.GoToAddress.CountryCode;
            D.GoToAddress.DeliveryAddress = this.GoToAddress.DeliveryAddress;
            D.GoToAddress.LatHemisphere = this.GoToAddress.LatHemisphere;
            D.GoToAddress.Latitude = this.GoToAddress.Latitude;
            D.GoToAddress.LongHemisphere = this.GoToAddress.LongHemisphere;
            D.GoToAddress.Longitude = this.GoToAddress.Longitude;
            D.GoToAddress.Postal = this.GoToAddress.Postal;
            D.GoToAddress.StateProv = this.GoToAddress.StateProv;
            D.MailToAddress.City = this.MailToAddress.City;
            D.MailToAddress.Country = this.MailToAddress.Country;
            D.MailToAddress.CountryCode = this.MailToAddress.CountryCode;
            D.MailToAddress.DeliveryAddress = this.MailToAddress.DeliveryAddress;
            D.MailToAddress.LatHemisphere = this.MailToAddress.LatHemisphere;
            D.MailToAddress.Latitude = this.MailToAddress.Latitude;
            D.MailToAddress.LongHemisphere = this.MailToAddress.LongHemisphere;
            D.MailToAddress.Longitude = this.MailToAddress.Longitude;
            D.MailToAddress.Postal = this.MailToAddress.Postal;
            D.MailToAddress.StateProv = this.MailToAddress.StateProv;
            D.HeadOfficeID = this.HeadOfficeID;
            D.Notes = this.Notes;
            D.Phone1 = this.Phone1;
            D.Phone2 = this.Phone2;
            D.Phone3 = this.Phone3;
            D.Phone4 = this.Phone4;
            D.Phone5 = this.Phone5;
            D.PopUpNotes = this.PopUpNotes;
            D.RegionID = this.RegionID;
            D.SendNotifications = this.SendNotifications;
            D.TechNotes = this.TechNotes;
            D.UsesBanking = this.UsesBanking;
            D.WebAddress = this.WebAddress;

            // The returned client is new and unsaved; nothing reaches the database until the
            // caller saves it.
            return D;
        }


        #endregion Duplicate



        #region UI Helpers
        /// <summary>
        /// Does the UI have something to show for this item in an exclamation warning?
        /// </summary>
        public bool uiHasTechNotes
        {
            get
            {
                // Example: null, an empty string or only spaces and line breaks give false; any
                // visible character gives true.
                return !String.IsNullOrWhiteSpace(mTechNotes);
            }
        }

        #endregion

        /// <summary>
        /// Always throws a SecurityException with a localized not-authorized message naming the
        /// client object type. Setters on a read-only instance therefore stop before changing any
        /// field.
        /// </summary>
        private void ThrowSetError()
        {
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Client")));
        }


        /// <summary>
        /// Override ToString to get some better debugging usability in VS watch windows
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // The result is "Client" followed by the GUID in its default dashed form, with no
            // separator.
            return "Client" + mID.ToString();
        }

        /// <summary>
        /// Override Equals to indicate that two objects are identical if their PK matches
        /// </summary>
        public override bool Equals(object obj)
        {
            // The runtime types must match exactly, so a derived type never equals a Client.
            // Beyond that, only mID is compared, so two separately loaded copies of the same row
            // are equal even if their edits differ.
            if (obj == null || GetType() != obj.GetType())
                return false;
            Client o = (Client)obj;
            return this.mID == o.mID;
        }

        /// <summary>
        /// Override GetHashCode to provide a better key on class plus pk so it won't collide 
        /// w/ other object types pk's
        /// </summary>
        public override int GetHashCode()
        {
            // Built from mID alone, which keeps it consistent with Equals. The "Client" prefix
            // makes the hash differ from that of another type's object sharing the same GUID.
            return ("Client" + mID.ToString()).GetHashCode();
        }

        /// <summary>
        /// Search helper
        /// </summary>
        public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            // Users whose right is below 2 get an empty SearchResult. The same empty result comes
            // back for an ID with no aClient row, or for a row outside the user's region, before
            // any text is gathered.
            if (AyaBizUtils.Right("Object.Client") < 2)
                return new SearchResult();

            SafeDataReader dr = null;

            SearchResult myData;
            StringBuilder SB = new StringBuilder();

            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aRegionID, aCreated, aModified, aCreator, aModifier, aName, aWebAddress, aPopUpNotes, aNotes, aTechNotes, AACCOUNTNUMBER, aContactNotes,aContact,aPhone1,aPhone2,aPhone3,aPhone4,aPhone5,aEmail, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0 FROM aClient WHERE (aID = @ID)", 
                    ID);
                if (!dr.Read())
                    return new SearchResult();

                if (!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
                    return new SearchResult();

                // The name is both the description and the first token of the search text. The
                // other columns follow in a fixed order separated by single spaces, with Custom0
                // through Custom9 last.
                myData = new SearchResult();
                myData.Description = dr.GetString("aName");
                SB.Append(myData.Description); SB.Append(" ");
                SB.Append(dr.GetString("aWebAddress")); SB.Append(" ");
                SB.Append(dr.GetString("aPopUpNotes")); SB.Append(" ");
                SB.Append(dr.GetString("aNotes")); SB.Append(" ");
                SB.Append(dr.GetString("aTechNotes")); SB.Append(" ");
                SB.Append(dr.GetString("aContactNotes")); SB.Append(" ");
                SB.Append(dr.GetString("aContact")); SB.Append(" ");
                SB.Append(dr.GetString("aPhone1")); SB.Append(" ");
                SB.Append(dr.GetString("aPhone2")); SB.Append(" ");
                SB.Append(dr.GetString("aPhone3")); SB.Append(" ");
                SB.Append(dr.GetString("aPhone4")); SB.Append(" ");
                SB.Append(dr.GetString("aPhone5")); SB.Append(" ");
                SB.Append(dr.GetString("aEmail")); SB.Append(" ");
                SB.Append(dr.GetString("AACCOUNTNUMBER")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom0")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom1")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom2")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom3")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom4")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom5")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom6")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom7")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom8")); SB.Append(" ");
                SB.Append(dr.GetString("aCustom9"));
                // Created and modified are converted to local time like the object's own dates.
                // The creator and modifier GUIDs are passed through unchanged.
                myData.Created = BLL.DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                myData.Modified = BLL.DBUtil.ToLocal(dr.GetSmartDate("aModified"));
                myData.Creator = dr.GetGuid("aCreator");
                myData.Modifier = dr.GetGuid("aModifier");
            }
            finally
            {
                //close early if we can
                if (dr != null)
                    dr.Close();
            }

            // Every address row for this root ID is appended whatever its address type, each field
            // preceded by a space. A client with both addresses contributes two sets of address
            // text.
            try
            {
                //add address search fields if any
                dr = DBUtil.GetReaderFromSQLString("SELECT adeliveryaddress, acity, astateprov, acountrycode, acountry, apostal from aaddress  where arootobjectid=@ID ",
                    ID);

                while (dr.Read())
                {
                    SB.Append(" "); SB.Append(dr.GetString("adeliveryaddress"));
                    SB.Append(" "); SB.Append(dr.GetString("acity"));
                    SB.Append(" "); SB.Append(dr.GetString("astateprov"));
                    SB.Append(" "); SB.Append(dr.GetString("acountrycode"));
                    SB.Append(" "); SB.Append(dr.GetString("acountry"));
                    SB.Append(" "); SB.Append(dr.GetString("apostal"));
                }
            }
            finally
            {
                //close early if we can
                if (dr != null)
                    dr.Close();
            }

            //Parse out extract and scoring
            ExtractAndRank PE = new ExtractAndRank();
            // Trim removes leading or trailing spaces from the joined text. ExtractAndRank then
            // derives the snippet and score stored on the result, and the result records this
            // client as its ancestor root object.
            PE.Process(SB.ToString().Trim(), searchTerms);
            myData.Extract = PE.Extract;
            myData.Rank = PE.Ranking;
            myData.AncestorRootObjectID = ID;
            myData.AncestorRootObjectType = RootObjectTypes.Client;

            return myData;
        }




        /// <summary>
        /// Factory method. Creates a new <see cref="Client"/> object.
        /// </summary>
        /// <returns>A reference to the created <see cref="Client"/> object.</returns>
        public static Client NewItem()
        {
            // Creating requires a Client right above 2. The addresses are made here rather than in
            // the constructor and stamped with the new ID, the client root type and their address
            // types: physical for goto, postal for mail.
            if (AyaBizUtils.Right("Object.Client") > 2)
            {
                Client ret = new Client();
                //init empty dependant collections as needed
                ret.mGoToAddress = Address.NewItem();
                ret.mGoToAddress.RootObjectID = ret.mID;
                ret.mGoToAddress.RootObjectType = RootObjectTypes.Client;
                ret.mGoToAddress.AddressType = AddressTypes.Physical;
                ret.mMailToAddress = Address.NewItem();
                ret.mMailToAddress.RootObjectID = ret.mID;
                ret.mMailToAddress.RootObjectType = RootObjectTypes.Client;
                ret.mMailToAddress.AddressType = AddressTypes.Postal;
                ret.mDocs = AssignedDocs.NewItems();
                return ret;
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Client")));
        }


        /// <summary>
        /// Factory method. Loads a <see cref="Client"/> object, based on given parameters.
        /// </summary>
        /// <param name="_ID">The Id parameter of the Client to fetch.</param>
        /// <returns>A reference to the fetched <see cref="Client"/> object.</returns>
        public static Client GetItemNoMRU(Guid _ID)
        {
            // The sentinel AyaBizUtils.NewObjectGuid yields a new object through NewItem, with its
            // stricter right check, instead of a fetch. Other IDs need a right above 1 and pass
            // TrackMRU false, so this load is never added to the MRU list.
            if (_ID == AyaBizUtils.NewObjectGuid)
                return NewItem();

            if (AyaBizUtils.Right("Object.Client") > 1)
            {

                return (Client)DataPortal.Fetch(new Criteria(_ID, false));
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Client")));
        }

        /// <summary>
        /// Same as GetItemNoMRU except that the criteria carry TrackMRU true. DataPortal_Fetch then
        /// adds the client to the MRU list when automatic MRU is enabled.
        /// </summary>
        public static Client GetItem(Guid _ID)
        {
            if (_ID == AyaBizUtils.NewObjectGuid)
                return NewItem();

            if (AyaBizUtils.Right("Object.Client") > 1)
            {
                return (Client)DataPortal.Fetch(new Criteria(_ID, true));
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Client")));
        }

        /// <summary>
        /// Factory method. Deletes a <see cref="Client"/> object, based on given parameters, includes check of dependencies
        /// </summary>
        /// <param name="_ID">The ID of the Client to delete.</param>
        public static void DeleteItem(Guid _ID)
        {
            // Deleting needs a right above 3. DataPortal.Delete runs DataPortal_Delete, which
            // removes the row and its dependents by ID without loading the object first.
            if (AyaBizUtils.Right("Object.Client") > 3)
            {
                DataPortal.Delete(new Criteria(_ID, true));
                return;
            }
            throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Client")));
        }

        /// <summary>
        /// Delete all Workorders associated with this client, accessible to administrative users only
        /// Returns message on what happened good or bad
        /// </summary>
        /// <param name="_ID">The Id parameter of the Client to fetch.</param>
        public static string DeleteAllClientWorkorders(Guid _ID)
        {
            // Non-admin callers get only the refusal line. Admin callers get three passes in
            // order: service workorders, quotes, then preventive maintenance. Each pass lists
            // records through grid criteria XML filtered on this client's ID in upper-case braced
            // form. The message gains a progress line per pass and a line per failed record.
            StringBuilder message = new StringBuilder();

            if (User.IsAdmin)
            {
                Guid ClientID = _ID;
                string clientWorkorderCriteria;
                //SERVICE WORKORDERS
                clientWorkorderCriteria = "<?xml version=\"1.0\" encoding=\"utf-16\" standalone=\"yes\"?> \r\n" +
                "<GRIDCRITERIA> \r\n" +
                "  <COLUMNITEM CM=\"aWorkorderService.aServiceNumber\" UI=\"LT_O_Workorder\" PIN=\"0\" WIDTH=\"92\" SORT=\"DESC\" />   \r\n" +
                "    <WHEREITEMGROUP GROUPLOGICALOPERATOR=\"And\" UI=\"LT_O_Client\">  \r\n" +
                "    <WHEREITEM COMPAREOPERATOR=\"Equals\" CM=\"aClient.aID\" UICOMPAREVALUE=\"\" TYPE=\"System.Guid\" COMPAREVALUE=\"{" + ClientID.ToString().ToUpper() + "}\" />  \r\n" +
                "  </WHEREITEMGROUP>  \r\n" +
                "</GRIDCRITERIA>";



                //Delete all Service Workorders first
                message.AppendLine("Delete all service workorders...");
                WorkorderServiceList cList = WorkorderServiceList.GetList(clientWorkorderCriteria);
                if (cList.Count > 0)
                {
                    foreach (WorkorderServiceList.WorkorderServiceListInfo obj in cList)
                    {
                        // The load sits outside the try, so an exception while loading one
                        // workorder reaches the caller instead of being added to the message.
                        Workorder w = Workorder.GetItemNoMRU(obj.LT_O_Workorder.Value);
                        try
                        {
                            // A workorder reporting IsDeleteable false has Closed cleared before
                            // Delete and Save; one that is deleteable goes straight to Delete and
                            // Save.
                            if (!w.IsDeleteable)
                            {
                                w.Closed = false;
                                w.Delete();
                                w.Save();
                            }
                            else
                            {
                                w.Delete();
                                w.Save();
                            }
                        }
                        catch (Exception ex)
                        {
                            // Unwraps to the innermost exception so the message shows the
                            // underlying cause. The loop then continues with the next workorder.
                            while (ex.InnerException != null)
                                ex = ex.InnerException;
                            message.AppendLine("Unable to delete workorder " + w.uiDisplayVisibleIDNumber.ToString() + " due to: " + ex.Message);
                        }
                    }
                }

                //QUOTES
                clientWorkorderCriteria = "<?xml version=\"1.0\" encoding=\"utf-16\" standalone=\"yes\"?> \r\n" +
                "<GRIDCRITERIA>  \r\n" +
                "<COLUMNITEM CM=\"aWorkorderQuote.aQuoteNumber\" UI=\"LT_O_WorkorderQuote\" PIN=\"0\" WIDTH=\"78\" />   \r\n" +
                "<WHEREITEMGROUP GROUPLOGICALOPERATOR=\"And\" UI=\"LT_O_Client\">  \r\n" +
                "<WHEREITEM COMPAREOPERATOR=\"Equals\" CM=\"aClient.aID\" UICOMPAREVALUE=\"\" TYPE=\"System.Guid\" COMPAREVALUE=\"{" + ClientID.ToString().ToUpper() + "}\" />  \r\n" +
                "</WHEREITEMGROUP>  \r\n" +
                "</GRIDCRITERIA> \r\n";



                //DELETE all Quotes next
                message.AppendLine("Delete all Quotes...");
                WorkorderQuoteList cListQuote = WorkorderQuoteList.GetList(clientWorkorderCriteria);
                if (cListQuote.Count > 0)
                {
                    foreach (WorkorderQuoteList.WorkorderQuoteListInfo objQuote in cListQuote)
                    {
                        // Quotes are loaded as Workorder objects by their quote ID and handled
                        // exactly like the service workorders above.
                        Workorder wQuote = Workorder.GetItemNoMRU(objQuote.LT_O_WorkorderQuote.Value);
                        try
                        {
                            if (!wQuote.IsDeleteable)
                            {
                                wQuote.Closed = false;
                                wQuote.Delete();
                                wQuote.Save();
                            }
                            else
                            {
                                wQuote.Delete();
                                wQuote.Save();
                            }
                        }
                        catch (Exception ex)
                        {
                            while (ex.InnerException != null)
                                ex = ex.InnerException;
                            message.AppendLine("Unable to delete Quote " + wQuote.uiDisplayVisibleIDNumber.ToString() + " due to: " + ex.Message);
                        }
                    }
                }

                #region Delete PM Workorders
                clientWorkorderCriteria = "<?xml version=\"1.0\" encoding=\"utf-16\" standalone=\"yes\"?> \r\n" +
                "<GRIDCRITERIA> \r\n" +
                "  <COLUMNITEM CM=\"aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber\" UI=\"LT_O_WorkorderPreventiveMaintenance\" PIN=\"0\" WIDTH=\"150\" SORT=\"DESC\" /> \r\n" +
                "  <WHEREITEMGROUP GROUPLOGICALOPERATOR=\"And\" UI=\"LT_O_Client\">  \r\n" +
                "    <WHEREITEM COMPAREOPERATOR=\"Equals\" CM=\"aClient.aID\" UICOMPAREVALUE=\"ABC Accounting\" TYPE=\"System.Guid\" COMPAREVALUE=\"{" + ClientID.ToString().ToUpper() + "}\" />  \r\n" +
                "  </WHEREITEMGROUP>  \r\n" +
                "</GRIDCRITERIA> ";


                message.AppendLine("Delete all Preventive Maintenance records...");

                // The PM pass uses the same criteria shape that DataPortal_Update uses when
                // deactivating PM records, and deletes each listed record the same way as the
                // earlier passes.
                WorkorderPMList pList = WorkorderPMList.GetList(clientWorkorderCriteria);
                if (pList.Count > 0)
                {
                    foreach (WorkorderPMList.WorkorderPMListInfo obj in pList)
                    {
                        Workorder w = Workorder.GetItemNoMRU(obj.LT_O_WorkorderPreventiveMaintenance.Value);
                        try
                        {
                            if (!w.IsDeleteable)
                            {
                                w.Closed = false;
                                w.Delete();
                                w.Save();
                            }
                            else
                            {
                                w.Delete();
                                w.Save();
                            }
                        }
                        catch (Exception ex)
                        {
                            while (ex.InnerException != null)
                                ex = ex.InnerException;
                            message.AppendLine("Unable to delete Preventive Maintenance " + w.uiDisplayVisibleIDNumber.ToString() + " due to: " + ex.Message);
                        }
                    }
                }

                #endregion Delete PM Workorders
            }
            else
            {
                message.AppendLine("Only the administrator account can delete all client workorders");

            }

            return message.ToString();
        }



        /// <summary>
        /// Delete all units associated with this client, accessible to administrative users only
        /// Returns message on what happened good or bad
        /// </summary>
        /// <param name="_ID">The Id parameter of the Client to fetch.</param>
        public static string DeleteAllClientUnits(Guid _ID)
        {
            // Admin only, like DeleteAllClientWorkorders. Units are listed by client and deleted
            // one at a time by ID through Unit.DeleteItem. Each delete has its own try, so a
            // failure, reported by the unit's serial number, does not stop the rest.
            StringBuilder message = new StringBuilder();

            if (User.IsAdmin)
            {
                Guid ClientID = _ID;

                //UNITS List
                message.AppendLine("Delete all units...");
                UnitPickList cList = UnitPickList.GetListByClient(ClientID);
                if (cList.Count > 0)
                {
                    foreach (UnitPickList.UnitPickListInfo obj in cList)
                    {
                        try
                        {
                            Unit.DeleteItem(obj.ID);
                        }
                        catch (Exception ex)
                        {
                            while (ex.InnerException != null)
                                ex = ex.InnerException;
                            message.AppendLine("Unable to delete unit " + obj.Serial + " due to: " + ex.Message);
                        }
                    }
                }
            }
            else
            {
                message.AppendLine("Only the administrator account can delete all client units");
            }

            return message.ToString();
        }

        /// <summary>
        /// Check to see if a client exists, 
        /// </summary>
        /// <returns>TRUE if client exists, returns false if not</returns>
        public static bool Exists(Guid ID, string Name)
        {
            //Returning bool because that's all that is needed at this point and I didn't want to bother writing a whole new class for something
            //so specific. If it's needed later that info will be available anyway but could add to the items returned
            return ClientExistanceChecker.ClientExists(ID, Name);
        }

        /// <summary>
        /// Send back client id from passed name
        /// </summary>
        public static Guid IDFromName(string Name)
        {
            // Returns mClientID from the checker's result as is.
            ClientExistanceChecker cData = ClientExistanceChecker.ClientExists(Name);
            return cData.mClientID;
        }

        /// <summary>
        /// Returns the id of a company given a client acounting number
        /// 
        /// Note that this will only return ONE ID
        /// </summary>
        public static Guid GetIDFromAccountNumber(string AccountNumber)
        {
            // Matches the account number against AACCOUNTNUMBER in ACLIENT through GuidFetcher and
            // returns the GUID it yields.
            return GuidFetcher.GetItem("ACLIENT", "AACCOUNTNUMBER", AccountNumber);
        }



        internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
        {
            // Loads the client without MRU tracking and builds text for the contract-expiry event
            // in the recipient's language, in either brief or full format.
            Client c = GetItemNoMRU(d.RootObjectID);
            // Both strings start as the same localized event text: the assignment gives sbBrief
            // that value, and then sbFull gets it too.
            string sbBrief, sbFull = sbBrief = LocalizedTextTable.GetLocalizedTextDirect("Client.Label.Event.ContractExpire", d.Language);

            NotifyMessage ret = null;

            // With no expiry, ContractExpires is DBNull, whose ToString is empty, so d1 stays
            // empty. Otherwise a non-zero offset converts the local expiry to UTC and then adds
            // the offset. Example: an offset of -5 gives UTC minus five hours, while an offset of
            // 0 keeps the loaded local text.
            string d1 = c.ContractExpires.ToString();
            if (!Convert.IsDBNull(c.ContractExpires))
            {
                DateTime dt = (DateTime)(c.ContractExpires);
                if (d.TimeZoneOffset != 0)
                {
                    dt = dt.ToUniversalTime();
                    dt = dt.AddHours(d.TimeZoneOffset);
                    d1 = dt.ToString();
                }
            }

            if (d.Format == NotifyDeliveryMessageFormats.Brief)
            {
                //append rootobject name
                //<event type name> - <object name> - <scheduled date> 
                sbBrief += "-" + c.Name + "-" + d1;

                // The brief text is event, name and date joined by hyphens. A positive
                // MaxCharacters cuts it to that length: with a limit of 20, a 32-character string
                // keeps its first 20 characters. A limit of 0 or less leaves it whole.
                if (d.MaxCharacters > 0 && sbBrief.Length > d.MaxCharacters)
                    ret = new NotifyMessage("", sbBrief.Substring(0, d.MaxCharacters));
                else
                    ret = new NotifyMessage("", sbBrief);
            }
            else
            {
                // In full format sbFull becomes event text, ": " and the name. sbBrief is reused
                // as the body holding date, name and contract name on separate lines, and reading
                // ContractName there triggers its lookup.
                sbFull += ": " + c.Name;
                sbBrief += ": " + d1 + "\r\n" + c.Name +
                    "\r\n" + LocalizedTextTable.GetLocalizedTextDirect("O.Contract", d.Language) + ": " +
                    c.ContractName;

                ret = new NotifyMessage(sbFull, sbBrief);
            }



            return ret;

        }        //GetNotificationMessage

        #region Data Access
        /// <summary>
        ///  Load default values for editable root properties/fields.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            bReadOnly = false;       //Trick for ThrowSetError not to throw a security exception while loading
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString(
                    "SELECT * FROM aClient WHERE aID=@ID;", crit.ID);


                // A missing row goes to DBUtil.ThrowFetchError with the ID in the message, before
                // any field is read.
                if (!dr.Read())
                    DBUtil.ThrowFetchError("Client ID: " + crit.ID.ToString());
                // Most fields are assigned directly, bypassing setters and their rules and
                // read-only checks. Dates are converted to local time for the user interface.
                mID = dr.GetGuid("aID");
                mCreated = BLL.DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                mModified = BLL.DBUtil.ToLocal(dr.GetSmartDate("aModified"));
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
                // Name alone goes through its setter, which re-evaluates NameRequired and
                // NameLength for the loaded value. The dirty mark it sets is cleared by MarkOld at
                // the end.
                Name = dr.GetString("aName");
                mDispatchZoneID = dr.GetGuid("aDispatchZoneID");
                mWebAddress = dr.GetString("aWebAddress");
                mPopUpNotes = dr.GetString("aPopUpNotes");
                mClientGroupID = dr.GetGuid("aClientGroupID");
                mBillHeadOffice = dr.GetBoolean("aBillHeadOffice");
                mHeadOfficeID = dr.GetGuid("aHeadOfficeID");
                mNotes = dr.GetString("aNotes");
                mDefaultServiceTemplateID = dr.GetGuid("ADEFAULTSERVICETEMPLATEID");
                mRegionID = dr.GetGuid("aRegionID");
                mTechNotes = dr.GetString("aTechNotes");
                mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                mUsesBanking = dr.GetBoolean("aUsesBanking");
                mContractID = dr.GetGuid("aContractID");
                mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
                mContactNotes = dr.GetString("aContactNotes");
                mContact = dr.GetString("aContact");
                mPhone1 = dr.GetString("aPhone1");
                mPhone2 = dr.GetString("aPhone2");
                mPhone3 = dr.GetString("aPhone3");
                mPhone4 = dr.GetString("aPhone4");
                mPhone5 = dr.GetString("aPhone5");
                mEmail = dr.GetString("aEmail");
                mSendNotifications = dr.GetBoolean("ASENDNOTIFICATIONS");

                if (dr != null)
                    dr.Close();

                // Physical and postal addresses are loaded by separate queries with the same root
                // ID and root type filters and a different address type. Each field is assigned
                // only when its query returns a row, and only the first row is used.
                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=3 AND AADDRESSTYPE=2",
                    crit.ID);
                if (dr.Read())
                    mGoToAddress = Address.GetItem(dr);

                if (dr != null)
                    dr.Close();

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=3 AND AADDRESSTYPE=1",
                    crit.ID);
                if (dr.Read())
                    mMailToAddress = Address.GetItem(dr);

                if (dr != null)
                    dr.Close();

                dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID AND aRootObjectType=3);",
                    crit.ID);
                // The reader is handed to AssignedDocs.GetItems, which builds the document list
                // from it before the reader is closed.
                mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Client, RootObjectTypes.Client);

                if (dr != null)
                    dr.Close();
            }
            finally
            {
                //close now if we can, avoids exception if we have child objects to load
                if (dr != null)
                    dr.Close();

                // Runs inside finally, so it executes even when the fetch throws. It adds an entry
                // only when the criteria asked for MRU tracking and automatic MRU is enabled.
                if (crit.TrackMRU)
                {
                    if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                        AyaBizUtils.MRU.Add(RootObjectTypes.Client, mID);
                }
            }

            // MarkOld marks the object as existing and clean, so the Name assignment does not
            // count as an edit. The read-only flag is set only after loading, so loading itself is
            // never blocked.
            MarkOld();
            bReadOnly = AyaBizUtils.Right("Object.Client") < 3;    //Set ReadOnly if needed
        }
        /// <summary>
        /// Update (insert or replace or delete) editable root properties/fields.
        /// </summary>
        protected override void DataPortal_Update()
        {
            // Existing rows are checked with CheckSafeToUpdate against the modified time held
            // since the last load or save. The check runs before the row is either deleted or
            // updated.
            if (!this.IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aClient");

            // A deleted object that was never saved needs no database work. Otherwise the same
            // dependent deletes as DataPortal_Delete run in one transaction, dependents first and
            // the client row last, and any failure rolls them all back. In both cases the object
            // is marked new afterwards.
            if (this.IsDeleted)
            {
                if (!this.IsNew)
                {
                    DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aClient WHERE aID = @ID;");
                    deleteCommand.AddInParameter("@ID", DbType.Guid, mID);

                    //We also need to delete the dependent addresses
                    DBCommandWrapper deleteCommandAddresses = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
                    deleteCommandAddresses.AddInParameter("@ID", DbType.Guid, mID);

                    //Also must delete all CLIENT users
                    DBCommandWrapper deleteCommandClientUsers = DBUtil.GetCommandFromSQL("DELETE FROM AUSER WHERE ACLIENTID = @ID;");
                    deleteCommandClientUsers.AddInParameter("@ID", DbType.Guid, mID);

                    //Also must delete all notes
                    DBCommandWrapper deleteCommandNotes = DBUtil.GetCommandFromSQL("DELETE FROM ACLIENTNOTE WHERE ACLIENTID = @ID;");
                    deleteCommandNotes.AddInParameter("@ID", DbType.Guid, mID);

                    //Also must delete all SERVICE REQUESTS (but not the workorders !)
                    DBCommandWrapper deleteCommandRequests = DBUtil.GetCommandFromSQL("DELETE FROM ACLIENTSERVICEREQUEST WHERE ACLIENTID = @ID;");
                    deleteCommandRequests.AddInParameter("@ID", DbType.Guid, mID);

                    //Null out purchase orders referencing this client as drop ship destination
                    DBCommandWrapper clearPODropship = DBUtil.GetCommandFromSQL("UPDATE APURCHASEORDER SET ADROPSHIPTOCLIENTID = null WHERE ADROPSHIPTOCLIENTID = @ID");
                    clearPODropship.AddInParameter("@ID", DbType.Guid, mID);

                    using (IDbConnection cn = DBUtil.DB.GetConnection())
                    {
                        cn.Open();
                        IDbTransaction t = cn.BeginTransaction();
                        try
                        {
                            DBUtil.RemoveKeywords(t, RootObjectTypes.Client, mID);
                            DBUtil.RemoveDocs(t, RootObjectTypes.Client, mID);
                            DBUtil.DB.ExecuteNonQuery(deleteCommandAddresses, t);
                            DBUtil.DB.ExecuteNonQuery(deleteCommandClientUsers, t);
                            DBUtil.DB.ExecuteNonQuery(deleteCommandNotes, t);
                            DBUtil.DB.ExecuteNonQuery(deleteCommandRequests, t);
                            DBUtil.DB.ExecuteNonQuery(clearPODropship, t);
                            DBUtil.DB.ExecuteNonQuery(deleteCommand, t);
                            t.Commit();
                        }
                        catch
                        {
                            t.Rollback();
                            throw;
                        }
                        finally
                        {
                            cn.Close();
                        }
                    }
                    //and delete any notifications that were put on hold
                    if (AyaBizUtils.GlobalSettings.UseNotification)
                        NotifyEvent.RemoveAllEventsForObject(mID);
                }

                this.MarkNew();
                return;
            }

            //Get local load/modified time for updates
            //Using local time here since the records are filtered by client date enmasse and it's more accurate to use
            //to that for updated records to report correctly as it uses the local date and time as selection criteria
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            DBCommandWrapper command = null;
            // An insert sets both creator and modifier to the current user and writes aCreated. An
            // update changes only the modifier and modified time and leaves aCreated as stored.
            if (this.IsNew)
            {
                command = DBUtil.GetCommandFromSQL(
                    "INSERT INTO aClient (aID, aName, AACTIVE, aDispatchZoneID, aWebAddress, aPopUpNotes, aClientGroupID, aBillHeadOffice, aHeadOfficeID, aNotes, ADEFAULTSERVICETEMPLATEID, aRegionID, aTechNotes, AACCOUNTNUMBER, aCreated, aModified,aCreator,aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, aUsesBanking, aContractID, aContractExpires, aContactNotes, aContact, aPhone1, aPhone2, aPhone3, aPhone4, aPhone5, aEmail,  aSendNotifications) VALUES (@ID,@Name,@Active,@DispatchZoneID,@WebAddress,@PopUpNotes, @ClientGroupID,@BillHeadOffice,@HeadOfficeID,@Notes,@DefaultServiceTemplateID, @RegionID,@TechNotes,@AccountNumber,@Created, @Modified, @CurrentUserID,@CurrentUserID, @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0, @UsesBanking, @ContractID, @ContractExpires, @ContactNotes, @Contact, @Phone1, @Phone2, @Phone3, @Phone4, @Phone5, @Email, @SendNotifications);");
            }
            else
            {
                command = DBUtil.GetCommandFromSQL(
                    "UPDATE aClient SET aID=@ID, aName=@Name, AACTIVE=@Active, aDispatchZoneID=@DispatchZoneID, aWebAddress=@WebAddress, aPopUpNotes=@PopUpNotes, aClientGroupID=@ClientGroupID, aBillHeadOffice=@BillHeadOffice, aHeadOfficeID=@HeadOfficeID, aNotes=@Notes, ADEFAULTSERVICETEMPLATEID=@DefaultServiceTemplateID, aRegionID=@RegionID, aTechNotes=@TechNotes, AACCOUNTNUMBER=@AccountNumber, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0, aUsesBanking=@UsesBanking, aContractID=@ContractID, aContractExpires=@ContractExpires, aContactNotes=@ContactNotes, aContact=@Contact, aPhone1=@Phone1, aPhone2=@Phone2, aPhone3=@Phone3, aPhone4=@Phone4, aPhone5=@Phone5, aEmail=@Email, aSendNotifications=@SendNotifications WHERE aID=@ID;");
            }
            command.AddInParameter("@ID", DbType.Guid, mID);
            command.AddInParameter("@Active", DbType.Boolean, mActive);
            command.AddLargeStringInParameter("@Notes", mNotes);
            command.AddInParameter("@DispatchZoneID", DbType.Guid, mDispatchZoneID);
            command.AddInParameter("@RegionID", DbType.Guid, mRegionID);
            command.AddInParameter("@Name", DbType.String, mName);
            command.AddInParameter("@WebAddress", DbType.String, mWebAddress);
            command.AddLargeStringInParameter("@PopUpNotes", mPopUpNotes);
            command.AddInParameter("@ClientGroupID", DbType.Guid, mClientGroupID);
            command.AddInParameter("@BillHeadOffice", DbType.Boolean, mBillHeadOffice);
            command.AddInParameter("@HeadOfficeID", DbType.Guid, mHeadOfficeID);
            command.AddInParameter("@DefaultServiceTemplateID", DbType.Guid, mDefaultServiceTemplateID);
            command.AddLargeStringInParameter("@TechNotes", mTechNotes);
            command.AddInParameter("@AccountNumber", DbType.String, mAccountNumber);
            command.AddInParameter("@UsesBanking", DbType.Boolean, mUsesBanking);
            command.AddInParameter("@ContractID", DbType.Guid, mContractID);
            //NOTE: Expiration (and all other SmartDates) must be converted to local time to work with client side user interfaces TO display local time
            //And then must be switched back to universal time before sending to the database!!!
            if (mContractExpires.IsEmpty)
                mContractExpires.Date = new DateTime(2100, 01, 01);     //nullable datetimes are far too much work
            // The empty expiry is replaced in the field itself, not only in the parameter, before
            // the UTC conversion. The value written is therefore never null.
            command.AddInParameter("@ContractExpires", DbType.DateTime, BLL.DBUtil.ToUTC(mContractExpires).DBValue);
            command.AddLargeStringInParameter("@ContactNotes", mContactNotes);
            command.AddInParameter("@Contact", DbType.String, mContact);
            command.AddInParameter("@Phone1", DbType.String, mPhone1);
            command.AddInParameter("@Phone2", DbType.String, mPhone2);
            command.AddInParameter("@Phone3", DbType.String, mPhone3);
            command.AddInParameter("@Phone4", DbType.String, mPhone4);
            command.AddInParameter("@Phone5", DbType.String, mPhone5);
            command.AddInParameter("@Email", DbType.String, mEmail);
            command.AddInParameter("@SendNotifications", DbType.Boolean, mSendNotifications);

            command.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);
            command.AddInParameter("@Created", DbType.DateTime, BLL.DBUtil.ToUTC(mCreated).DBValue);
            // dtNow is captured once, so the modified time written to the row and the one stored
            // in mModified after commit are the same instant.
            command.AddInParameter("@Modified", DbType.DateTime, BLL.DBUtil.ToUTC(dtNow));
            //custom fields should handle carriage returns
            command.AddLargeStringInParameter("@Custom1", mCustom1);
            command.AddLargeStringInParameter("@Custom2", mCustom2);
            command.AddLargeStringInParameter("@Custom3", mCustom3);
            command.AddLargeStringInParameter("@Custom4", mCustom4);
            command.AddLargeStringInParameter("@Custom5", mCustom5);
            command.AddLargeStringInParameter("@Custom6", mCustom6);
            command.AddLargeStringInParameter("@Custom7", mCustom7);
            command.AddLargeStringInParameter("@Custom8", mCustom8);
            command.AddLargeStringInParameter("@Custom9", mCustom9);
            command.AddLargeStringInParameter("@Custom0", mCustom0);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                // The client row, both addresses, documents and keywords are written in one
                // transaction; any exception rolls all of them back and is rethrown. Keywords are
                // built from the account number, both full addresses, name, notes, contact fields
                // and all custom fields.
                IDbTransaction t = cn.BeginTransaction();
                try
                {
                    //do db stuff
                    DBUtil.DB.ExecuteNonQuery(command, t);

                    //Save child objects as needed
                    mGoToAddress.Update(RootObjectTypes.Client, mID, AddressTypes.Physical, t);
                    mMailToAddress.Update(RootObjectTypes.Client, mID, AddressTypes.Postal, t);
                    mDocs.Update(t);

                    // IsNew is evaluated here as an argument, before MarkOld on the next
                    // statement, so keyword processing still knows whether this save was an
                    // insert.
                    DBUtil.ProcessKeywords(t, mID, RootObjectTypes.Client, IsNew,
                        AyaBizUtils.Break(false, mAccountNumber, mGoToAddress.FullAddress, mMailToAddress.FullAddress, mName, mNotes, mPopUpNotes, mTechNotes, mWebAddress, mContactNotes, mContact, mPhone1, mPhone2, mPhone3, mPhone4, mPhone5, mEmail,
                        mCustom1, mCustom2, mCustom3, mCustom4, mCustom5,
                        mCustom6, mCustom7, mCustom8, mCustom9, mCustom0));
                    MarkOld();
                    t.Commit();
                }
                catch
                {
                    t.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();
                }
            }

            //Update time label
            mModified.Date = dtNow;

            // The MRU entry is added after the transaction has committed and the connection is
            // closed, so it never takes part in the rollback.
            if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
                AyaBizUtils.MRU.Add(RootObjectTypes.Client, mID);

            //notifications
            if (AyaBizUtils.GlobalSettings.UseNotification && mContractExpiryChanged)
            {
                // Because the update already filled an empty expiry with the far-future date, this
                // check sees a non-empty value whenever it runs after that step, and the event is
                // added or updated with the stored expiry.
                if (mContractExpires.IsEmpty)
                    NotifyEvent.RemoveSpecificEventForObject(mID, (int)ClientEvent.ContractExpire);
                else
                    NotifyEvent.AddOrUpdateEvent(RootObjectTypes.Client, mID, (int)ClientEvent.ContractExpire, Guid.Empty, mContractExpires, Guid.Empty);
            }


            //Deactivate PM signals if changed to inactive
            if (mActiveChanged && !mActive)
            {
                // Runs after the commit and outside any transaction. Each listed PM record with a
                // non-empty ID gets its own UPDATE that sets AACTIVE to 0 for rows whose
                // AWORKORDERID matches that ID.
                WorkorderPMList workorderList = WorkorderPMList.GetList(
                   "<?xml version=\"1.0\" encoding=\"utf-16\" standalone=\"yes\"?> \r\n" +
                   "<GRIDCRITERIA> \r\n" +
                   "  <COLUMNITEM CM=\"aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber\" UI=\"LT_O_WorkorderPreventiveMaintenance\" PIN=\"0\" WIDTH=\"150\" SORT=\"DESC\" /> \r\n" +
                   "  <WHEREITEMGROUP GROUPLOGICALOPERATOR=\"And\" UI=\"LT_O_Client\">  \r\n" +
                   "    <WHEREITEM COMPAREOPERATOR=\"Equals\" CM=\"aClient.aID\" UICOMPAREVALUE=\"ABC Accounting\" TYPE=\"System.Guid\" COMPAREVALUE=\"{" + mID.ToString().ToUpper() + "}\" />  \r\n" +
                   "  </WHEREITEMGROUP>  \r\n" +
                   "</GRIDCRITERIA> ");
                if (workorderList.Count > 0)
                {
                    foreach (WorkorderPMList.WorkorderPMListInfo obj in workorderList)
                    {
                        if (obj.LT_O_WorkorderPreventiveMaintenance.Value != Guid.Empty)
                        {
                            //Run sql to go though and de-activate PM signal(s)
                            DBCommandWrapper sqlStatement = DBUtil.GetCommandFromSQL(
                                "UPDATE   AWORKORDERPREVENTIVEMAINTENANCE  " +
                                "SET  " +
                                "AACTIVE=0  " +
                                "WHERE AWORKORDERID=@PMID "
                            );
                            sqlStatement.AddInParameter("@PMID", DbType.Guid, obj.LT_O_WorkorderPreventiveMaintenance.Value);
                            DBUtil.DB.ExecuteNonQuery(sqlStatement);
                        }
                    }
                }


            }



        }

        /// <summary>
        ///  Delete an editable root properties/fields.
        /// </summary>
        protected override void DataPortal_Delete(object Criteria)
        {
            // Works from the criteria ID alone, without loading the object or calling
            // CheckSafeToUpdate. The dependent rows and the client row are deleted in one
            // transaction, in the same order as the deleted branch of DataPortal_Update.
            Criteria crit = (Criteria)Criteria;
            DBCommandWrapper deleteCommand = DBUtil.GetCommandFromSQL("DELETE FROM aClient WHERE aID = @ID;");
            deleteCommand.AddInParameter("@ID", DbType.Guid, crit.ID);

            //We also need to delete the dependent addresses
            DBCommandWrapper deleteCommandAddresses = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
            deleteCommandAddresses.AddInParameter("@ID", DbType.Guid, crit.ID);

            //Also must delete all CLIENT users
            DBCommandWrapper deleteCommandClientUsers = DBUtil.GetCommandFromSQL("DELETE FROM AUSER WHERE ACLIENTID = @ID;");
            deleteCommandClientUsers.AddInParameter("@ID", DbType.Guid, crit.ID);

            //Also must delete all notes
            DBCommandWrapper deleteCommandNotes = DBUtil.GetCommandFromSQL("DELETE FROM ACLIENTNOTE WHERE ACLIENTID = @ID;");
            deleteCommandNotes.AddInParameter("@ID", DbType.Guid, crit.ID);

            //Also must delete all SERVICE REQUESTS (but not the workorders !)
            DBCommandWrapper deleteCommandRequests = DBUtil.GetCommandFromSQL("DELETE FROM ACLIENTSERVICEREQUEST WHERE ACLIENTID = @ID;");
            deleteCommandRequests.AddInParameter("@ID", DbType.Guid, crit.ID);

            //Null out purchase orders referencing this client as drop ship destination
            DBCommandWrapper clearPODropship = DBUtil.GetCommandFromSQL("UPDATE APURCHASEORDER SET ADROPSHIPTOCLIENTID = null WHERE ADROPSHIPTOCLIENTID = @ID");
            clearPODropship.AddInParameter("@ID", DbType.Guid, crit.ID);

            using (IDbConnection cn = DBUtil.DB.GetConnection())
            {
                cn.Open();
                IDbTransaction t = cn.BeginTransaction();
                try
                {
                    DBUtil.RemoveKeywords(t, RootObjectTypes.Client, crit.ID);
                    DBUtil.RemoveDocs(t, RootObjectTypes.Client, crit.ID);
                    DBUtil.DB.ExecuteNonQuery(deleteCommandAddresses, t);
                    DBUtil.DB.ExecuteNonQuery(deleteCommandClientUsers, t);
                    DBUtil.DB.ExecuteNonQuery(deleteCommandNotes, t);
                    DBUtil.DB.ExecuteNonQuery(deleteCommandRequests, t);
                    DBUtil.DB.ExecuteNonQuery(clearPODropship, t);
                    DBUtil.DB.ExecuteNonQuery(deleteCommand, t);
                    t.Commit();
                }
                catch
                {
                    t.Rollback();
                    throw;
                }
                finally
                {
                    cn.Close();

                    //This has to be removed outside the sql transaction since it's a very long set of updates
                    //which if done in the previous set of xactions can cause a lock timeout
                    AyaBizUtils.MRU.Remove(RootObjectTypes.Client, crit.ID);
                }
            }
            //and delete any notifications that were put on hold
            if (AyaBizUtils.GlobalSettings.UseNotification)
                NotifyEvent.RemoveAllEventsForObject(crit.ID);
        }



        #endregion

        /// <summary>
        /// Return true if object is valid (no broken rules plus any child objects also valid)
        /// </summary>
        public override bool IsValid
        {
            get
            {
                // Delegates to the base broken-rule state and requires both addresses and the
                // document list to be valid too. A single invalid child makes the client invalid,
                // which also blocks CanDuplicate.
                return base.IsValid && mGoToAddress.IsValid && mMailToAddress.IsValid && mDocs.IsValid;
            }
        }

        /// <summary>
        /// Check if object is dirty or any child is also dirty
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                // The client counts as dirty if any child is dirty, even when none of its own
                // fields changed. CanDuplicate relies on this to refuse a source whose address has
                // unsaved edits.
                return base.IsDirty || mGoToAddress.IsDirty || mMailToAddress.IsDirty || mDocs.IsDirty;
            }
        }

        #region Nested Criteria Class
        /// <summary>
        /// Carries the ID to fetch or delete and whether a fetch should record the client in the
        /// MRU list. It is serializable so DataPortal can pass it across a remote boundary.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            #region Criteria variables
            public Guid ID;
            public bool TrackMRU;
            #endregion

            #region Constructor
            public Criteria(Guid _ID, bool _TrackMRU)
            {
                ID = _ID;
                TrackMRU = _TrackMRU;
            }

            #endregion
        }
        #endregion
    }
}
