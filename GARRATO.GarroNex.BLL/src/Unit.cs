using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Data.SqlClient;
using System.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Unit
	/// </summary>
	[Serializable()]
	public class Unit : BusinessBase 
	{
		#region Business Properties and Methods 

		private bool bReadOnly;

		private Guid mID;
		private string mNotes = "";
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator;
		private Guid mModifier;
		private Address mGoToAddress;
		private AssignedDocs mDocs;
		private string mSerial;
		private Guid mUnitModelID;
		private Guid mClientID;
		private bool mUnitHasOwnAddress;
		private bool mBoughtHere;
		private Guid mPurchasedFromID;
		private SmartDate mPurchasedDate;
		private string mReceipt = "";
		private Guid mReplacedByUnitID;
		private string mDescription = "";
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
		private bool mUsesBanking;
		private bool mMetered;
		private bool mOverrideModelWarranty;
		private string mWarrantyTerms = "";
		private Guid mParentUnitID;
		private int mWarrantyLength;
		private bool mLifeTimeWarranty;
		private bool? bCanWiki = null;
		private string mText1 = "";
		private string mText2 = "";
		private string mText3 = "";
		private string mText4 = "";

		/// <summary>
		/// Standard Ctor
		/// </summary>
		private Unit()
		{
			bReadOnly = false;  //Read and write by default...

			// Set other Properties and control fields default values here
			mID = Guid.NewGuid();
			Active = true;
			mPurchasedDate = new SmartDate();
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);  //Now
			mModified = new SmartDate(); //empty
			mCreator = System.Guid.Empty;
			mModifier = System.Guid.Empty;
			mUsesBanking = false;
			mMetered = false;
			mOverrideModelWarranty = false;
			mLifeTimeWarranty = false;
			mWarrantyLength = 0;
			mDocs = AssignedDocs.NewItems();
			ClientID = Guid.NewGuid();
			ClientID = Guid.Empty;

			//Set other dependent properties here
			//Serial is empty by default so that when creating a unit from the service request dialog
			//this can be detected and the user prompted to create a new unit
			Serial="";
		}
		#region Business Properties
		/// <summary>
		/// ID: The ID of this Unit
		/// </summary>
		public Guid ID
		{
			get
			{
				// Auto-generated property  
				return mID;
			}
		}

		/// <summary>
		/// Created: Date and time of initial record creation
		/// </summary>
		public string Created
		{
			get
			{
				// Auto-generated property  
				return mCreated.ToString();
			}
		}

		/// <summary>
		/// Modified: Date and time of last record modification
		/// </summary>
		public string Modified
		{
			get
			{
				// Auto-generated property  
				return mModified.ToString();
			}
		}

		/// <summary>
		/// Creator: ID of the creating User of this record
		/// </summary>
		public Guid Creator
		{
			get
			{
				// Auto-generated property  
				return mCreator;
			}
		}

		/// <summary>
		/// Modifier: ID of the last User to modify this record
		/// </summary>
		public Guid Modifier
		{
			get
			{
				// Auto-generated property  
				return mModifier;
			}
		}

		/// <summary>
		/// Active: 
		/// </summary>
		public bool Active
		{
			get
			{
				// Auto-generated property-  large datatype
				return mActive;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mActive != value)
					{
						mActive = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// GoToAddress: (Address) Address
		/// </summary>
		public Address GoToAddress
		{
			get
			{
				return mGoToAddress;
			}
		}

		/// <summary>
		/// Notes: Note field
		/// </summary>
		public string Notes
		{
			get
			{
				// Except the actual persistent field here
				return mNotes;
			}
			set
			{
				// With text properties, we're often maniuplating, so the set value has to be
				// done slightly differently.
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mNotes != value)
					{
						mNotes = value;

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

 
		/// <summary>
		/// Docs: Assigned documents for this object
		/// </summary>
		public AssignedDocs Docs
		{
			get
			{
				return mDocs;
			}
		}

		/// <summary>
		/// OverrideModelWarranty: 
		/// </summary>
		public bool OverrideModelWarranty
		{
			get
			{
				// Auto-generated property-  large datatype
				return mOverrideModelWarranty;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mOverrideModelWarranty != value)
					{
						mOverrideModelWarranty = value;
						if (!value)
						{
							WarrantyTerms = "";
							LifeTimeWarranty = false;
							WarrantyLength = 0;
						}

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// WarrantyTerms: Note field
		/// </summary>
		public string WarrantyTerms
		{
			get
			{
				// Except the actual persistent field here
				return mWarrantyTerms;
			}
			set
			{
				// With text properties, we're often maniuplating, so the set value has to be
				// done slightly differently.
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mWarrantyTerms != value)
					{
						mWarrantyTerms = value;

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}
 


		/// <summary>
		/// ClientID: Client
		/// </summary>
		public Guid ClientID
		{
			get
			{
				return mClientID;
			}
			set
			{
				// ID Ref property. 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mClientID != value)
					{
						mClientID = value;
						BrokenRules.Assert("ClientIDRequired", "Error.Object.RequiredFieldEmpty,O.Client", "ClientID", mClientID == System.Guid.Empty);
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// PurchasedFromID: Vendor
		/// </summary>
		public Guid PurchasedFromID
		{
			get
			{
				return mPurchasedFromID;
			}
			set
			{
				// ID Ref property. 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mPurchasedFromID != value)
					{
						mPurchasedFromID = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// UnitModelID: Unit Model
		/// </summary>
		public Guid UnitModelID
		{
			get
			{
				return mUnitModelID;
			}
			set
			{
				// ID Ref property. 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if ((mUnitModelID != value))
					{
						mUnitModelID = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// ParentID: Unit (parent)
		/// </summary>
		public Guid ParentID
		{
			get
			{
				return mParentUnitID;
			}
			set
			{
				// ID Ref property. 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if ((mParentUnitID != value))
					{
						mParentUnitID = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		public bool UnitHasOwnAddress
		{
			get
			{
				// Auto-generated property-  
				return mUnitHasOwnAddress;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mUnitHasOwnAddress != value)
					{
						mUnitHasOwnAddress = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Serial: 
		/// </summary>
		public string Serial
		{
			get
			{
				// Auto-generated property-  large datatype
				return mSerial;
			}
			set
			{

				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mSerial != value)
					{
						mSerial = value;
						BrokenRules.Assert("SerialRequired", "Error.Object.RequiredFieldEmpty,Unit.Label.Serial", "Serial", mSerial.Length == 0);
						BrokenRules.Assert("SerialLength", "Error.Object.FieldLengthExceeded255,Unit.Label.Serial", "Serial", (mSerial.Length > 255));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Receipt: Receipt
		/// </summary>
		public string Receipt
		{
			get
			{
				// Auto-generated property  
				return mReceipt;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mReceipt != value)
					{
						mReceipt = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// BoughtHere: 
		/// </summary>
		public bool BoughtHere
		{
			get
			{
				// Auto-generated property-  large datatype
				return mBoughtHere;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mBoughtHere != value)
					{
						mBoughtHere = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// PurchasedDate: The date and time the unit was purchased (the actual db value)
		/// </summary>
		public object PurchasedDate
		{
			get
			{
				return mPurchasedDate.DBValue;
			}
			set
			{
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (!AyaBizUtils.SmartDateEquals(mPurchasedDate, value))
					{
						mPurchasedDate.DBValue = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}


		/// <summary>
		/// Description:
		/// </summary>
		public string Description
		{
			get
			{
				// Auto-generated property  
				return mDescription;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mDescription != value)
					{
						mDescription = value;
                        
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// ReplacedByUnitID: Unit
		/// </summary>
		public Guid ReplacedByUnitID
		{
			get
			{
				return mReplacedByUnitID;
			}
			set
			{
				// ID Ref property. 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mReplacedByUnitID != value)
					{
						mReplacedByUnitID = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom1: The users custom value for this object
		/// </summary>
		public string Custom1
		{
			get
			{
				// Auto-generated property  
				return mCustom1;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom1 != value)
					{
						mCustom1 = value;
						BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom1", "Custom1", (mCustom1.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom2: The users custom value for this object
		/// </summary>
		public string Custom2
		{
			get
			{
				// Auto-generated property  
				return mCustom2;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom2 != value)
					{
						mCustom2 = value;
						BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom2", "Custom2", (mCustom2.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom3: The users custom value for this object
		/// </summary>
		public string Custom3
		{
			get
			{
				// Auto-generated property  
				return mCustom3;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom3 != value)
					{
						mCustom3 = value;
						BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom3", "Custom3", (mCustom3.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom4: The users custom value for this object
		/// </summary>
		public string Custom4
		{
			get
			{
				// Auto-generated property  
				return mCustom4;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom4 != value)
					{
						mCustom4 = value;
						BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom4", "Custom4", (mCustom4.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom5: The users custom value for this object
		/// </summary>
		public string Custom5
		{
			get
			{
				// Auto-generated property  
				return mCustom5;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom5 != value)
					{
						mCustom5 = value;
						BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom5", "Custom5", (mCustom5.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom6: The users custom value for this object
		/// </summary>
		public string Custom6
		{
			get
			{
				// Auto-generated property  
				return mCustom6;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom6 != value)
					{
						mCustom6 = value;
						BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom6", "Custom6", (mCustom6.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom7: The users custom value for this object
		/// </summary>
		public string Custom7
		{
			get
			{
				// Auto-generated property  
				return mCustom7;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom7 != value)
					{
						mCustom7 = value;
						BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom7", "Custom7", (mCustom7.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom8: The users custom value for this object
		/// </summary>
		public string Custom8
		{
			get
			{
				// Auto-generated property  
				return mCustom8;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom8 != value)
					{
						mCustom8 = value;
						BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom8", "Custom8", (mCustom8.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom9: The users custom value for this object
		/// </summary>
		public string Custom9
		{
			get
			{
				// Auto-generated property  
				return mCustom9;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom9 != value)
					{
						mCustom9 = value;
						BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom9", "Custom9", (mCustom9.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Custom0: The users custom value for this object
		/// </summary>
		public string Custom0
		{
			get
			{
				// Auto-generated property  
				return mCustom0;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mCustom0 != value)
					{
						mCustom0 = value;
						BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,Unit.Label.Custom0", "Custom0", (mCustom0.Length > 500));
						// Mark the bus obj as dirty
						MarkDirty();
					}

				}
			}
		}

		/// <summary>
		/// UsesBanking: 
		/// </summary>
		public bool UsesBanking
		{
			get
			{
				// Auto-generated property-  large datatype
				return mUsesBanking;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mUsesBanking != value)
					{
						mUsesBanking = value;
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Metered: 
		/// </summary>
		public bool Metered
		{
			get
			{
				// Auto-generated property-  large datatype
				return mMetered;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mMetered != value)
					{
						mMetered = value;

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}
	 

		/// <summary>
		/// LifeTimeWarranty: 
		/// </summary>
		public bool LifeTimeWarranty
		{
			get
			{
				// Auto-generated property-  large datatype
				return mLifeTimeWarranty;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mLifeTimeWarranty != value)
					{
						mLifeTimeWarranty = value;

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// WarrantyLength: 
		/// </summary>
		public int WarrantyLength
		{
			get
			{
				// Auto-generated property-  large datatype
				return mWarrantyLength;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mWarrantyLength != value)
					{
						mWarrantyLength = value;

						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// WarrantyStatusResolved: None, Active, Expired
		/// </summary>
		public WarrantyStatus WarrantyStatusResolved
		{
			get
			{
				if (mOverrideModelWarranty == true)
				{
					if (mLifeTimeWarranty) return WarrantyStatus.Active;
					if (mPurchasedDate.IsEmpty) return WarrantyStatus.None;
					if (mWarrantyLength < 1) return WarrantyStatus.None;
					if (mPurchasedDate.Date.AddMonths(mWarrantyLength) > DBUtil.CurrentWorkingDateTime) return WarrantyStatus.Active;
					return WarrantyStatus.Expired;
				}
				else
				{
					if (UnitModelID == System.Guid.Empty) return WarrantyStatus.None;
					UnitModel model = UnitModel.GetItem(UnitModelID);
					if (model.LifeTimeWarranty) return WarrantyStatus.Active;
					if (mPurchasedDate.IsEmpty) return WarrantyStatus.None;
					if (model.WarrantyLength < 1) return WarrantyStatus.None;
					if (mPurchasedDate.Date.AddMonths(model.WarrantyLength) > DBUtil.CurrentWorkingDateTime) return WarrantyStatus.Active;
					return WarrantyStatus.Expired;
				}
			}
		}

		/// <summary>
		/// WarrantyExpiryDateResolved: (null, MaxValue, or value)
		/// </summary>
		public object WarrantyExpiryDateResolved
		{
			get
			{
				//null or DateTime.MaxValue for lifetime or actual date value displayed
				if (mOverrideModelWarranty == true)
				{
					if (mLifeTimeWarranty) return DateTime.MaxValue;
					if (mPurchasedDate.IsEmpty) return null;
					if (mWarrantyLength < 1) return null;
					return mPurchasedDate.Date.AddMonths(mWarrantyLength);
				}
				if (UnitModelID == System.Guid.Empty) return null;
				UnitModel model = UnitModel.GetItem(UnitModelID);
				if (model.LifeTimeWarranty) return DateTime.MaxValue;
				if (mPurchasedDate.IsEmpty) return null;
				if (model.WarrantyLength < 1) return null;
				return mPurchasedDate.Date.AddMonths(model.WarrantyLength);
			}
		}

		/// <summary>
		/// WarrantyTermsResolved: UnitModel or Own
		/// </summary>
		public string WarrantyTermsResolved
		{
			get
			{

				if (mOverrideModelWarranty == true)
				{
					return mWarrantyTerms;
				}
				else
				{
					if (UnitModelID == System.Guid.Empty) return "";
					return UnitModel.GetItem(UnitModelID).WarrantyTerms;
				}
			}
		}

		/// <summary>
		/// History: History of last service workorder and relevant dates
		/// </summary>
		public string History
		{
			get
			{
				UnitLastServiceWorkorderInfoFetcher ULSWIF = UnitLastServiceWorkorderInfoFetcher.LastServiceInfo(this.mID);
				StringBuilder sb = new StringBuilder();
				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.LastServiceDate"));
				sb.Append(": ");
				if (ULSWIF.LastServiceWorkorderNumber != -1)
				{
					sb.Append(ULSWIF.LastServiceDate.ToString());
				}
				else
				{
					sb.Append("-");
				}
				sb.Append("\r\n");

				sb.Append(LocalizedTextTable.GetLocalizedTextDirect("UI.Label.LastWorkorder"));
				sb.Append(": ");
				if (ULSWIF.LastServiceWorkorderNumber != -1)
				{
					sb.Append(ULSWIF.LastServiceWorkorderNumber.ToString());
				}
				else
				{
					sb.Append("-");
				}
				sb.Append("\r\n");


				if (!mPurchasedDate.IsEmpty)
				{
					sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Unit.Label.PurchasedDate"));
					sb.Append(": ");
					sb.Append(mPurchasedDate.ToString());
					sb.Append("\r\n");
				}
				if (mPurchasedFromID != Guid.Empty)
				{
					//Only show PurchasedFromTest if the referenced ID exists
					if (VendorExistanceChecker.VendorExists(mPurchasedFromID, ""))
					{
						sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Unit.Label.PurchaseFromID"));
						sb.Append(": ");
						sb.Append(NameFetcher.GetItem("VENDOR", "NAME", mPurchasedFromID).RecordName);
						sb.Append("\r\n");
					}
				}

				if (!string.IsNullOrEmpty(mReceipt))
				{
					sb.Append(LocalizedTextTable.GetLocalizedTextDirect("Unit.Label.Receipt"));
					sb.Append(": ");
					sb.Append(mReceipt);
					sb.Append("\r\n");
				}




				return sb.ToString();
			}
		}
 
		/// <summary>
		/// CanWiki: 
		/// </summary>
		public bool CanWiki
		{
			get
			{
				//use flag to prevent looking up on every listbox refresh since it does not change
				if (!bCanWiki.HasValue)
					bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.Unit, mID);

				return (bool)bCanWiki;
			}
		}



		/// <summary>
		/// Text1: The users text value for this object
		/// </summary>
		public string Text1
		{
			get
			{
				// Auto-generated property  
				return mText1;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mText1 != value)
					{
						mText1 = value;
						BrokenRules.Assert("Text1Length", "Error.Object.FieldLengthExceeded255,Unit.Label.Text1", "Text1", (mText1.Length > 255));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Text2: The users text value for this object
		/// </summary>
		public string Text2
		{
			get
			{
				// Auto-generated property  
				return mText2;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mText2 != value)
					{
						mText2 = value;
						BrokenRules.Assert("Text2Length", "Error.Object.FieldLengthExceeded255,Unit.Label.Text2", "Text2", (mText2.Length > 255));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Text3: The users text value for this object
		/// </summary>
		public string Text3
		{
			get
			{
				// Auto-generated property  
				return mText3;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mText3 != value)
					{
						mText3 = value;
						BrokenRules.Assert("Text3Length", "Error.Object.FieldLengthExceeded255,Unit.Label.Text3", "Text3", (mText3.Length > 255));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}

		/// <summary>
		/// Text4: The users text value for this object
		/// </summary>
		public string Text4
		{
			get
			{
				// Auto-generated property  
				return mText4;
			}
			set
			{
				// Auto-generated property 
				if (bReadOnly)
				{
					ThrowSetError();
				}
				else
				{
					if (mText4 != value)
					{
						mText4 = value;
						BrokenRules.Assert("Text4Length", "Error.Object.FieldLengthExceeded255,Unit.Label.Text4", "Text4", (mText4.Length > 255));
						// Mark the bus obj as dirty
						MarkDirty();
					}
				}
			}
		}
		#endregion
		#region BaseObject Overridden Properties
		public bool CanDuplicate
		{
			get
			{
				if (!AyaBizUtils.CanWrite(RootObjectTypes.Unit)) return false;
				if (this.IsDirty || this.IsNew || !this.IsValid) return false;
				return true;
			}
		}

		public Unit Duplicate()
		{


			Unit dupe = Unit.NewItem();
			dupe.BoughtHere = this.BoughtHere;
			dupe.ClientID = this.ClientID;
			dupe.Custom0 = this.Custom0;
			dupe.Custom1 = this.Custom1;
			dupe.Custom2 = this.Custom2;
			dupe.Custom3 = this.Custom3;
			dupe.Custom4 = this.Custom4;
			dupe.Custom5 = this.Custom5;
			dupe.Custom6 = this.Custom6;
			dupe.Custom7 = this.Custom7;
			dupe.Custom8 = this.Custom8;
			dupe.Custom9 = this.Custom9;
			dupe.Description = this.Description;
			dupe.GoToAddress.City = this.GoToAddress.City;
			dupe.GoToAddress.Country = this.GoToAddress.Country;
			dupe.GoToAddress.CountryCode = this.GoToAddress.CountryCode;
			dupe.GoToAddress.DeliveryAddress = this.GoToAddress.DeliveryAddress;
			dupe.GoToAddress.LatHemisphere = this.GoToAddress.LatHemisphere;
			dupe.GoToAddress.Latitude = this.GoToAddress.Latitude;
			dupe.GoToAddress.LongHemisphere = this.GoToAddress.LongHemisphere;
			dupe.GoToAddress.Longitude = this.GoToAddress.Longitude;
			dupe.GoToAddress.Postal = this.GoToAddress.Postal;
			dupe.GoToAddress.StateProv = this.GoToAddress.StateProv;
			dupe.LifeTimeWarranty = this.LifeTimeWarranty;
			dupe.Metered = this.Metered;
			dupe.Notes = this.Notes;
			dupe.OverrideModelWarranty = this.OverrideModelWarranty;
			dupe.ParentID = this.ParentID;
			dupe.PurchasedDate = this.PurchasedDate;
			dupe.PurchasedFromID = this.PurchasedFromID;
			dupe.Receipt = this.Receipt;
			dupe.ReplacedByUnitID = this.ReplacedByUnitID;
			dupe.Serial = this.Serial;
			dupe.Text1 = this.Text1;
			dupe.Text2 = this.Text2;
			dupe.Text3 = this.Text3;
			dupe.Text4 = this.Text4;
			dupe.UnitHasOwnAddress = this.UnitHasOwnAddress;
			dupe.UnitModelID = this.UnitModelID;
			dupe.UsesBanking = this.UsesBanking;
			dupe.WarrantyLength = this.WarrantyLength;
			dupe.WarrantyTerms = this.WarrantyTerms;


			return dupe;
		}
		#endregion
		#region Business Overrides 
		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(
				String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Unit")));
		}
	 
		public override string ToString()
		{

			return "Unit" + mID.ToString();

		}

		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;

			Unit castObj = (Unit)obj;
			return (this.mID == castObj.mID);
		}
		public override int GetHashCode()
		{
			return ("Unit" + mID.ToString()).GetHashCode();
		}


		public static SearchResult GetSearchResult(System.Guid ID, string[] searchTerms)
		{
			//Security check
			//If no rights then exit, if limited rights then check if allowed
			if (AyaBizUtils.Right("Object.Unit") < 2)
				return new SearchResult();

			SearchResult sr = new SearchResult();
			StringBuilder sbItems = new StringBuilder(); //All items concatenated for processing...

			//Get record
			SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString(@"SELECT aClientID, aCreated, aModified, aCreator, aModifier, aSerial,  aNotes, aReceipt, aDescription, aWarrantyTerms, aCustom2,  aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, aCustom1, aText1, aText2, aText3, aText4 FROM aUnit WHERE (aID = @ID)", ID);
				//if retrieved the row...
				if (dr.Read())
				{
					//if the owner of this object is out of region then no access
					if (!AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Client, dr.GetGuid("aClientID")))))
					{
						return new SearchResult();
					}

					//Advance results base fields
					sr.Description = dr.GetString("aSerial");
					sbItems.Append(sr.Description);
					sbItems.Append(" ");

					//Additional fields not in advance results base but used for searching
					sbItems.Append(dr.GetString("aDescription"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aNotes"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aReceipt"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aWarrantyTerms"));
					sbItems.Append(" ");

					sbItems.Append(dr.GetString("aCustom0"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom1"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom2"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom3"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom4"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom5"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom6"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom7"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom8"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aCustom9"));
					sbItems.Append(" ");

					sbItems.Append(dr.GetString("aText1"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aText2"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aText3"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("aText4"));

					//Advance results base fields
					sr.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
					sr.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
					sr.Creator = dr.GetGuid("aCreator");
					sr.Modifier = dr.GetGuid("aModifier");
				}
				else
				{
					return new SearchResult();
				}
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}//end of try/finally

			//Get address extract and append to the extractable text field
			try
			{
				dr = DBUtil.GetReaderFromSQLString(@"SELECT adeliveryaddress, acity, astateprov, acountrycode, acountry, apostal from aaddress " +
												   " where arootobjectid=@ID ", ID);
				while (dr.Read())
				{
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("adeliveryaddress"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("acity"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("astateprov"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("acountrycode"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("acountry"));
					sbItems.Append(" ");
					sbItems.Append(dr.GetString("apostal"));
				}
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}//end of try/finally


			ExtractAndRank EaR = new ExtractAndRank();

			EaR.Process(sbItems.ToString().Trim(), searchTerms);
			sr.Extract = EaR.Extract;
			sr.Rank = EaR.Ranking;
			sr.AncestorRootObjectID = ID;
			sr.AncestorRootObjectType = RootObjectTypes.Unit;
			return sr;
		}
		#endregion
		#region Static Business Methods 

		public static string UnitNameFormatter(string ModelNumber, string Model, string Vendor, string Serial, string Description, UnitNameDisplayFormats Format)
		{
			switch (Format)
			{
				case UnitNameDisplayFormats.ModelSerial:
					{
						return AyaBizUtils.SS("", Model, " - ") + Serial;
					}
				case UnitNameDisplayFormats.SerialOnly:
					{
						return Serial;
					}
				case UnitNameDisplayFormats.VendorModelSerial:
					{
						return AyaBizUtils.SS("", Vendor, ": ") + AyaBizUtils.SS("", Model, " - ") + Serial;
					}
				case UnitNameDisplayFormats.VendorSerial:
					{
						return AyaBizUtils.SS("", Vendor, ":  ") + Serial;
					}
				case UnitNameDisplayFormats.SerialModel:
					{
						return AyaBizUtils.SS("", Serial, " - ") + Model;
					}
				case UnitNameDisplayFormats.SerialModelVendor:
					{
						return AyaBizUtils.SS("", Serial, ": ") + AyaBizUtils.SS("", Model, " - ") + Vendor;
					}
				case UnitNameDisplayFormats.ModelNumberModelSerial:
					{
						return AyaBizUtils.SS("", ModelNumber, ": ") + AyaBizUtils.SS("", Model, " - ") + Serial;
					}
				case UnitNameDisplayFormats.ModelModelNumberSerial:
					{
						return AyaBizUtils.SS("", Model, ": ") + AyaBizUtils.SS("", ModelNumber, " - ") + Serial;
					}
				case UnitNameDisplayFormats.VendorModelModelNumberSerial:
					{
						return AyaBizUtils.SS("", Vendor, ": ") + AyaBizUtils.SS("", Model, ", ") + AyaBizUtils.SS("", ModelNumber, " - ") + Serial;
					}
				case UnitNameDisplayFormats.SerialDescription:
					{
						return AyaBizUtils.SS("", Serial, " - ") + Description;
					}
				case UnitNameDisplayFormats.VendorSerialDescription:
					{
						return AyaBizUtils.SS("", Vendor, ": ") + AyaBizUtils.SS("", Serial, " - ") + Description;
					}
				default:
					{
						return Serial;
					}

			}//end switch
		}

		public static string UnitNameFormatter(string ModelName, string Model, string Vendor, string Serial, string Description)
		{
			return UnitNameFormatter(ModelName, Model, Vendor, Serial, Description, AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat);
		}

		public static string GetOwnerNameForUnit(Guid UnitID)
		{
			Unit o = Unit.GetItemMRU(UnitID, false);
			if (o.ClientID == Guid.Empty)
				return "";

			return NameFetcher.GetItem("aClient", "aName", o.ClientID).RecordName;
		}

		public static Guid GetOwnerIDForUnit(Guid UnitID)
		{
			Unit o = Unit.GetItemMRU(UnitID, false);
			return o.ClientID;
		}

		public static Unit NewItem()
		{
			if (AyaBizUtils.Right("Object.Unit") > 2)
			{
				Unit unit = new Unit();

				unit.mGoToAddress = Address.NewItem();
				unit.mGoToAddress.RootObjectID = unit.ID;
				unit.mGoToAddress.RootObjectType = RootObjectTypes.Unit;
				unit.mGoToAddress.AddressType = AddressTypes.Physical;


				return unit;
			}
			else
			{
				throw new System.Security.SecurityException(
				String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.Unit")));
			}
		}
		/// <summary>
		/// Get a Unit item
		/// </summary>
		public static Unit GetItem(Guid _ID)
		{
			return GetItemMRU(_ID, true);
		}
		/// <summary>
		/// Get a Unit item with TrackMRU being conditional
		/// </summary>
		public static Unit GetItemMRU(Guid _ID, bool TrackMRU)
		{
			if (_ID == AyaBizUtils.NewObjectGuid)
				return Unit.NewItem();

			if (AyaBizUtils.Right("Object.Unit") > 1)
			{
				return (Unit)DataPortal.Fetch(new Criteria(_ID, TrackMRU));
			}
			else
			{
				throw new System.Security.SecurityException(
				String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.Unit")));
			}

		}

		public static void DeleteItem(Guid _ID)
		{
			if (AyaBizUtils.Right("Object.Unit") > 3)
			{
				DataPortal.Delete(new Criteria(_ID, true));
			}
			else
			{
				throw new System.Security.SecurityException(
				String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.Unit")));
			}
		}


		/// <summary>
		/// return the units most recent meter reading
		/// </summary>
		/// <param name="_ID"></param>
		/// <returns></returns>
		public static long LastMeterReading(Guid _ID)
		{
			return UnitLastMeterReadingFetcher.LastMeterReading(_ID);
		}
		/// <summary>
		/// Tests whether unit is marked as metered or not
		/// </summary>
		/// <param name="_ID"></param>
		/// <returns></returns>
		public static bool IsMetered(Guid _ID)
		{
			return UnitIsMeteredChecker.UnitIsMetered(_ID);
		}

		public static bool Exists(Guid ID, string SerialNumber)
		{
			return UnitExistanceChecker.UnitExists(ID, SerialNumber);
		}

		public static Guid GetIDFromSerialNumber(string SerialNumber)
		{
			return GuidFetcher.GetItem("AUNIT", "ASERIAL", SerialNumber);
		}
		#endregion

		#endregion // Business Methods 

		#region Concurrency Overrides 

		#region Data Access
		/// <summary>
		/// Criteria used by data portal.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public bool TrackMRU;
			public Criteria(Guid _ID, bool _TrackMRU)
			{ ID = _ID; TrackMRU = _TrackMRU; }
		}

		protected override void DataPortal_Fetch(object Criteria)
		{
			// Set to read and write by default
			bReadOnly = false;

			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			// Fetch fields from database here

			// Fetch root entity 
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUnit WHERE aID=@ID;", crit.ID);
				if (!dr.Read())
				{
					DBUtil.ThrowFetchError("Unit ID: " + crit.ID.ToString());
				}
				// Load field variables here 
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
				// 

				Active = dr.GetBoolean("AACTIVE");
				mBoughtHere = dr.GetBoolean("aBoughtHere");
				ClientID = dr.GetGuid("aClientID");
				mOverrideModelWarranty = dr.GetBoolean("aOverrideModelWarranty");
				mWarrantyTerms = dr.GetString("aWarrantyTerms");
				mDescription = dr.GetString("aDescription");
				mNotes = dr.GetString("aNotes");
				mPurchasedDate = DBUtil.ToLocal(dr.GetSmartDate("aPurchasedDate"));
				mPurchasedFromID = dr.GetGuid("aPurchasedFromID");
				mReceipt = dr.GetString("aReceipt");
				mReplacedByUnitID = dr.GetGuid("aReplacedByUnitID");

				// Value property 
				Serial = dr.GetString("aSerial");

				//
				mUnitHasOwnAddress = dr.GetBoolean("aUnitHasOwnAddress");
				//
				mUnitModelID = dr.GetGuid("aUnitModelID");
				// 
				mParentUnitID = dr.GetGuid("aParentUnitID");
				mUsesBanking = dr.GetBoolean("aUsesBanking");
				mMetered = dr.GetBoolean("aMetered");
				mWarrantyLength = dr.GetInt32("aWarrantyLength");
				mLifeTimeWarranty = dr.GetBoolean("aLifeTimeWarranty");
				mText1 = dr.GetString("aText1");
				mText2 = dr.GetString("aText2");
				mText3 = dr.GetString("aText3");
				mText4 = dr.GetString("aText4");
				//

				//close the reader since to keep them from stacking up...
				if (dr != null)
					dr.Close();

				//address, hard coded to ALWAYS be physical address only
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=7 AND AADDRESSTYPE=2", crit.ID);
				if (dr.Read())
				{
					mGoToAddress = Address.GetItem(dr);
				}
				if (dr != null)
					dr.Close();

				// Fetch the assigned docs
				dr = DBUtil.GetReaderFromSQLString(@"SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=7);",
					crit.ID);

				//add assigned docs
				mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.Unit, RootObjectTypes.Unit);
				if (dr != null)
					dr.Close();
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}

			MarkOld();
			if (crit.TrackMRU && AyaBizUtils.AllowAutomaticMRUOnUpdate)
				AyaBizUtils.MRU.Add(RootObjectTypes.Unit, mID);

			// Evaluate security and configure readonly if needed.
			bReadOnly = (AyaBizUtils.Right("Object.Unit") < 3);
		}

		protected override void DataPortal_Update()
		{
			// Do consistency check
			if (!this.IsNew)
			{
				DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUnit");
			}

			if (this.IsDeleted)
			{
				if (!this.IsNew)
				{
					// delete
					DBCommandWrapper oCommandDelete = DBUtil.GetCommandFromSQL("DELETE FROM aUnit WHERE aID = @ID;");
					// 
					oCommandDelete.AddInParameter("@ID", DbType.Guid, mID);

					//Address
					DBCommandWrapper oCommand2 = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
					oCommand2.AddInParameter("@ID", DbType.Guid, mID);


					//////meter reading table
					DBCommandWrapper oCommand3 = DBUtil.GetCommandFromSQL("DELETE FROM AUNITMETERREADING WHERE AUNITID = @ID;");
					oCommand3.AddInParameter("@ID", DbType.Guid, mID);
					//Remove ref to unit in client service request table
					//dont delete, maybe someone chooses not to service and just want record 
					//of the request
					DBCommandWrapper oCommand4 = DBUtil.GetCommandFromSQL("UPDATE ACLIENTSERVICEREQUEST SET AUNITID = null WHERE AUNITID = @ID");
					oCommand4.AddInParameter("@ID", DbType.Guid, mID);

					using (IDbConnection cn = DBUtil.DB.GetConnection())
					{
						cn.Open();
						IDbTransaction txn = cn.BeginTransaction();
						try
						{
							// Execute the command in a transaction
							DBUtil.DB.ExecuteNonQuery(oCommand3, txn);
							DBUtil.DB.ExecuteNonQuery(oCommand4, txn);
							DBUtil.DB.ExecuteNonQuery(oCommandDelete, txn);
							DBUtil.DB.ExecuteNonQuery(oCommand2, txn);
							//Remove keyword references
							DBUtil.RemoveKeywords(txn, RootObjectTypes.Unit, mID);
							//Remove any doc file links
							DBUtil.RemoveDocs(txn, RootObjectTypes.Unit, mID);
							txn.Commit();
						}
						catch
						{
							txn.Rollback();
							throw;
						}
						finally
						{
							cn.Close();
						}
					}
				}
				// if it's a new object, don't do anything since it was never saved to the DB.
				// Tell the UI that it's a new object.
				MarkNew();
				return; // Bail out when deleted since we don't need to do any inserts or updates.
			}

			if (!mUnitHasOwnAddress)
			{
				GoToAddress.City = "";
				GoToAddress.Country = "";
				GoToAddress.CountryCode = "";
				GoToAddress.DeliveryAddress = "";
				GoToAddress.Latitude = 0;
				GoToAddress.Longitude = 0;
				GoToAddress.Postal = "";
				GoToAddress.StateProv = "";
			}

			if (mOverrideModelWarranty == false)
			{
				mWarrantyTerms = "";
				mLifeTimeWarranty = false;
				mWarrantyLength = 0;
			}

			if (mLifeTimeWarranty)
			{
				mWarrantyLength = 0;
			}

			//CAPTURE DATETIME 
			//Use this one save time for both created and modified fields below
			DateTime dtNow = DBUtil.CurrentWorkingDateTime;

			DBCommandWrapper oCommand = null;
			if (this.IsNew)
			{
				// insert
				oCommand = DBUtil.GetCommandFromSQL("INSERT INTO aUnit " +
					"(aID, AACTIVE, aSerial, aNotes, aClientID, aUnitModelID, aParentUnitID, aUnitHasOwnAddress, aOverrideModelWarranty, " +
					" aBoughtHere, aPurchasedFromID, aReceipt, aPurchasedDate, aWarrantyTerms, " +
					" aDescription, aReplacedByUnitID, " +
					"aCreated,aModified,aCreator,aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, " +
					"aUsesBanking, aMetered, aWarrantyLength, aLifeTimeWarranty," +
					"aText1, aText2, aText3, aText4) " +
					"VALUES (" +
					"@ID,@Active,@Serial,@Notes, @ClientID, @UnitModelID,@ParentUnitID,@UnitHasOwnAddress,@OverrideModelWarranty, " +
					"@BoughtHere,@PurchasedFromID, @Receipt,@PurchasedDate,@WarrantyTerms, " +
					"@Description, @ReplacedByUnitID," +
					"@Created,@Modified,@CurrentUserID,@CurrentUserID, @Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6, " +
					"@Custom7,@Custom8,@Custom9,@Custom0, @UsesBanking, @Metered,@WarrantyLength,@LifeTimeWarranty," +
					"@Text1,@Text2,@Text3,@Text4)");


			}
			else
			{
				// update
				oCommand = DBUtil.GetCommandFromSQL("UPDATE aUnit SET " +
					"aID=@ID, AACTIVE=@Active, aSerial=@Serial,  aNotes=@Notes, aClientID=@ClientID, aUnitModelID=@UnitModelID, aParentUnitID=@ParentUnitID, " +
						"aUnitHasOwnAddress=@UnitHasOwnAddress,aOverrideModelWarranty=@OverrideModelWarranty, aWarrantyTerms=@WarrantyTerms, aBoughtHere=@BoughtHere, " +
						"aPurchasedFromID=@PurchasedFromID, aReceipt=@Receipt, aPurchasedDate=@PurchasedDate, aDescription=@Description, " +
						"aReplacedByUnitID=@ReplacedByUnitID,  " +
						"aModifier=@CurrentUserID,aModified=@Modified, aCustom1=@Custom1,aCustom2=@Custom2,aCustom3=@Custom3,aCustom4=@Custom4, " +
						"aCustom5=@Custom5,aCustom6=@Custom6, aCustom7=@Custom7,aCustom8=@Custom8,aCustom9=@Custom9,aCustom0=@Custom0,aUsesBanking=@UsesBanking, " +
						"aMetered=@Metered,  aLifeTimeWarranty=@LifeTimeWarranty, aWarrantyLength=@WarrantyLength, aText1=@Text1, aText2=@Text2, aText3=@Text3, aText4=@Text4 WHERE aID=@ID");

			}

			// parameters
			oCommand.AddInParameter("@ID", DbType.Guid, mID);
			oCommand.AddInParameter("@Active", DbType.Boolean, mActive);
			//Note field
			oCommand.AddLargeStringInParameter("@Notes", mNotes);

			// value
			oCommand.AddInParameter("@Serial", DbType.String, mSerial);

			oCommand.AddInParameter("@UsesBanking", DbType.Boolean, mUsesBanking);
			oCommand.AddInParameter("@BoughtHere", DbType.Boolean, mBoughtHere);
			oCommand.AddInParameter("@ClientID", DbType.Guid, mClientID);

			oCommand.AddInParameter("@OverrideModelWarranty", DbType.Boolean, mOverrideModelWarranty);

			//Note field
			oCommand.AddInParameter("@WarrantyTerms", DbType.String, mWarrantyTerms);

			oCommand.AddInParameter("@Description", DbType.String, mDescription);

			oCommand.AddInParameter("@PurchasedDate", DbType.DateTime, DBUtil.ToUTC(mPurchasedDate).DBValue);
			oCommand.AddInParameter("@PurchasedFromID", DbType.Guid, mPurchasedFromID);

			oCommand.AddInParameter("@Receipt", DbType.String, mReceipt);
			oCommand.AddInParameter("@ReplacedByUnitID", DbType.Guid, mReplacedByUnitID);


			oCommand.AddInParameter("@UnitHasOwnAddress", DbType.Boolean, mUnitHasOwnAddress);

			oCommand.AddInParameter("@UnitModelID", DbType.Guid, mUnitModelID);

			oCommand.AddInParameter("@ParentUnitID", DbType.Guid, mParentUnitID);

			oCommand.AddInParameter("@Metered", DbType.Boolean, mMetered);

			oCommand.AddInParameter("@WarrantyLength", DbType.Int32, mWarrantyLength);

			oCommand.AddInParameter("@LifeTimeWarranty", DbType.Boolean, mLifeTimeWarranty);



			oCommand.AddInParameter("@Text1", DbType.String, mText1);
			oCommand.AddInParameter("@Text2", DbType.String, mText2);
			oCommand.AddInParameter("@Text3", DbType.String, mText3);
			oCommand.AddInParameter("@Text4", DbType.String, mText4);



			// Add clientid/servicing technicianID as the userID
			System.Guid TempID = CurrentUserID;
			if (TempID == System.Guid.Empty)
				TempID = User.AdministratorID;
			oCommand.AddInParameter("@CurrentUserID", DbType.Guid, TempID);

			// valuegc
			oCommand.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);

			oCommand.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(dtNow));
			// custom fields
			oCommand.AddLargeStringInParameter("@Custom1", mCustom1);
			oCommand.AddLargeStringInParameter("@Custom2", mCustom2);
			oCommand.AddLargeStringInParameter("@Custom3", mCustom3);
			oCommand.AddLargeStringInParameter("@Custom4", mCustom4);
			oCommand.AddLargeStringInParameter("@Custom5", mCustom5);
			oCommand.AddLargeStringInParameter("@Custom6", mCustom6);
			oCommand.AddLargeStringInParameter("@Custom7", mCustom7);
			oCommand.AddLargeStringInParameter("@Custom8", mCustom8);
			oCommand.AddLargeStringInParameter("@Custom9", mCustom9);
			oCommand.AddLargeStringInParameter("@Custom0", mCustom0);


			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction txn = cn.BeginTransaction();
				try
				{
					// Execute the command in a transaction
					DBUtil.DB.ExecuteNonQuery(oCommand, txn);


					//Address
					mGoToAddress.Update(RootObjectTypes.Unit, mID, AddressTypes.Physical, txn);
					//Docs
					mDocs.Update(txn);
					//process additional fields into separate table for keyword search
					DBUtil.ProcessKeywords(txn, mID, RootObjectTypes.Unit, IsNew, AyaBizUtils.Break(false, mGoToAddress.FullAddress, mNotes, mSerial, mDescription, mReceipt, mWarrantyTerms, mCustom1, mCustom2, mCustom3, mCustom4, mCustom5, mCustom6, mCustom7, mCustom8, mCustom9, mCustom0,mText1,mText2,mText3,mText4));

					MarkOld();
					txn.Commit();
				}
				catch
				{
					txn.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}
			}
			mModified.Date = dtNow;
			// update any calculated or default fields
			if (AyaBizUtils.AllowAutomaticMRUOnUpdate)
				AyaBizUtils.MRU.Add(RootObjectTypes.Unit, mID);

		}
		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			// Perform delete operation
			DBCommandWrapper oCommand = DBUtil.GetCommandFromSQL("DELETE FROM aUnit WHERE aID = @ID;");
			//
			oCommand.AddInParameter("@ID", DbType.Guid, crit.ID);

			//Address
			DBCommandWrapper oCommand2 = DBUtil.GetCommandFromSQL("DELETE FROM AADDRESS WHERE aRootObjectID = @ID;");
			oCommand2.AddInParameter("@ID", DbType.Guid, crit.ID);

			//////meter reading table
			DBCommandWrapper oCommand3 = DBUtil.GetCommandFromSQL("DELETE FROM AUNITMETERREADING WHERE AUNITID = @ID;");
			oCommand3.AddInParameter("@ID", DbType.Guid, crit.ID);

			//Remove ref to unit in client service request table
			DBCommandWrapper oCommand4 = DBUtil.GetCommandFromSQL("UPDATE ACLIENTSERVICEREQUEST SET AUNITID = null WHERE AUNITID = @ID");
			oCommand4.AddInParameter("@ID", DbType.Guid, crit.ID);
			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction txn = cn.BeginTransaction();
				try
				{
					// Execute the command in a transaction
					DBUtil.DB.ExecuteNonQuery(oCommand3, txn);
					DBUtil.DB.ExecuteNonQuery(oCommand4, txn);
					DBUtil.DB.ExecuteNonQuery(oCommand, txn);
					DBUtil.DB.ExecuteNonQuery(oCommand2, txn);
					//Remove keyword references
					DBUtil.RemoveKeywords(txn, RootObjectTypes.Unit, crit.ID);
					//Remove any doc file links
					DBUtil.RemoveDocs(txn, RootObjectTypes.Unit, crit.ID);
					txn.Commit();
				}
				catch
				{
					txn.Rollback();
					throw;
				}
				finally
				{
					cn.Close();
				}

				//Remove from MRU list if there
				AyaBizUtils.MRU.Remove(RootObjectTypes.Unit, crit.ID);
			}
		}
		#endregion Data Access

		#region IsDirty, IsValid, IDirtiable Members
		// By default, CSLA .NET doesn't check child objects
		// We override IsValid and IsDirty to include child object
		// states as well. 

		public override bool IsValid
		{
			get
			{
				return base.IsValid && mGoToAddress.IsValid && mDocs.IsValid;
			}
		}

		public override bool IsDirty
		{
			get
			{
				return base.IsDirty || mGoToAddress.IsDirty || mDocs.IsDirty;
			}
		}
		#endregion // IsDirty, IsValid, IDirtiable Members
		#endregion // Concurrency Overrides


	}
}
