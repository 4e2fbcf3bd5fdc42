/*
 * Loads, edits, saves and deletes one purchase order and its line items, and keeps the
 * part-by-warehouse inventory quantities in step with the order. Static factories check the
 * current user's rights and reach the CSLA DataPortal, which calls the DataPortal_ methods here. A
 * fetch records the stored status in mPreviousStatus, and DataPortal_Update compares the new
 * status against that baseline to decide the inventory work. That work runs on first ordering,
 * where quantities go on order, and on closing, where unreceived quantities are cancelled.
 * Writable fields lock in stages as the status rises, and a nested class reseeds the database
 * source of the visible PO number.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;

using System.ComponentModel;
using GARRATO.Data;
using System.Collections.Generic;
using System.Security;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	
	public class PurchaseOrder : BusinessBase
	{
		
		#region Properties
        /// <summary>
        /// Set during fetch when the user's rights are below Update, and false for new objects.
        /// Every guarded setter throws while it is true.
        /// </summary>
        private bool bReadOnly;
		private Guid mID;
		private SmartDate mCreated;
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;
		private string mNotes = "";
		/// <summary>
		/// Never assigned by the object itself. It is read back from the database after the first
		/// insert, so it stays 0 on a new order until that save.
		/// </summary>
		private int mPONumber;
		private string mReferenceNumber = "";
		private SmartDate mOrderedDate;
		private SmartDate mExpectedReceiveDate;
		private string mVendorMemo = "";
		private Guid mDropShipToClientID;
		private Guid mVendorID;
		/// <summary>
		/// Child collection that owns the line items. IsValid and IsDirty fold its state into the
		/// order's own, and the status rules lock its items.
		/// </summary>
		private PurchaseOrderItems mOrderItems;
		private PurchaseOrderStatus mStatus;
        /// <summary>
        /// The last status known to be in the database. DataPortal_Update compares mStatus against
        /// it to detect the first move to ordered and the move to closed, then resets it only after
        /// a commit succeeds.
        /// </summary>
        private PurchaseOrderStatus mPreviousStatus;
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
		private Guid mProjectID;

		#endregion
		#region Private Constructors/NewItem

		/// <summary>
		/// Private so that creation goes through NewItem, which checks rights, or through the
		/// DataPortal during a fetch. Defaults give an open, not-yet-ordered order dated now, with
		/// an empty expected date and no items.
		/// </summary>
		private PurchaseOrder()
		{
            bReadOnly = false;
			mID = Guid.NewGuid();
			mStatus = PurchaseOrderStatus.OpenNotYetOrdered;
            mPreviousStatus = PurchaseOrderStatus.OpenNotYetOrdered;
			mOrderItems = PurchaseOrderItems.NewItems();
			mOrderedDate = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mExpectedReceiveDate = new SmartDate();
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			// Both assignments go through the property setter, whose rule check only runs when the
			// value changes. Setting a fresh GUID first makes the assignment of Guid.Empty count
			// as a change, so VendorIDRequired is recorded as broken until a vendor is chosen. The
			// item list is still empty here, so the vendor lock does not throw.
			VendorID = Guid.NewGuid();
			VendorID = Guid.Empty;	
		}
		
		#endregion
		#region Public Properties

        public PurchaseOrderItems OrderItems
        {
            get { return mOrderItems; }
        }
 
        public Guid ID
        {
            get { return mID; }
        }
		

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
		
		public string Notes 
		{
			get { return mNotes;}
			// Like most setters here, it throws through ThrowSetError when the object is
			// read-only, and marks the object dirty only when the value really differs, so
			// reassigning the same text leaves IsDirty unchanged.
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mNotes != value)
				{
					mNotes = value;
					MarkDirty();
				}
			}
		}

        public PurchaseOrderStatus Status
        {
            get { return mStatus; }
            // The guard runs before the equality test, so even reassigning the current status
            // throws once the order is ClosedFullReceived. Moving up past the first open state
            // also makes every line item read-only, and this setter never unlocks them.
            set
            {
                //Cannot be changed if read only, or closed completely, or can't close completely back to open anything, or open ordered back to open not yet ordered
                if (bReadOnly || mStatus == PurchaseOrderStatus.ClosedFullReceived || ((int)mStatus > 1 && value == PurchaseOrderStatus.OpenNotYetOrdered))
                    ThrowSetError();
                if (mStatus != value)
                {
                    mStatus = value;
                    MarkDirty();

                    //Register all child objects read only if needed
                    if ((int)mStatus > 1)
                    {
                        mOrderItems.SetAllItemsReadOnly();
                    }
                }
            }
        }

		public string VendorMemo 
		{
			get { return mVendorMemo;}
			set
			{
                // This field stays editable through the ordered and partially received states and
                // locks only past the threshold of 2. OrderedDate locks earlier, as soon as the
                // order leaves the not-yet-ordered state.
                if (bReadOnly || (int)mStatus > 2) ThrowSetError();  
				if (mVendorMemo != value)
				{
					mVendorMemo = value;
					MarkDirty();
				}
			}
		}
		
		public object ExpectedReceiveDate 
		{
			// Typed as object so a bound value or a database null can pass straight through
			// SmartDate.DBValue. The comparison helper skips the write when the date is unchanged.
			get { return mExpectedReceiveDate.DBValue; }
			set
			{
                if (bReadOnly || (int)mStatus > 2) ThrowSetError();  
				if (!AyaBizUtils.SmartDateEquals(mExpectedReceiveDate, value))
				{
					mExpectedReceiveDate.DBValue = value;
					// The rule is broken whenever the date is cleared and passes again once a date
					// is set, so the object stays invalid while the field is empty.
					BrokenRules.Assert("ExpectedReceiveDateRequired", "Error.Object.RequiredFieldEmpty,PurchaseOrder.Label.ExpectedReceiveDate", "ExpectedReceiveDate", mExpectedReceiveDate.IsEmpty);
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Gives the assembly the SmartDate itself, including its empty state, instead of the
		/// database-shaped object that the public property returns.
		/// </summary>
		internal SmartDate sdExpectedReceiveDate
        {
            get
            {
                return mExpectedReceiveDate;
            }
        }		
		
		public object OrderedDate 
		{
			get { return mOrderedDate.DBValue; }
			set
			{
                // Locks once the status passes 1, so the order date freezes as soon as the order
                // is placed.
                if (bReadOnly || (int)mStatus > 1) ThrowSetError();  
				if (!AyaBizUtils.SmartDateEquals(mOrderedDate, value))
				{
					mOrderedDate.DBValue = value;
					BrokenRules.Assert("OrderedDateRequired", "Error.Object.RequiredFieldEmpty,PurchaseOrder.Label.OrderedDate", "OrderedDate", mOrderedDate.IsEmpty);
					MarkDirty();
				}
			}
		}
		internal SmartDate sdOrderedDate
        {
            get
            {
                return mOrderedDate;
            }
        }		
		/// <summary>
		/// No setter, because the database assigns the number.
		/// </summary>
		public int PONumber 
		{
			get { return mPONumber;}
		}
		
		
		public string ReferenceNumber 
		{
			get { return mReferenceNumber;}
			set
			{
                if (bReadOnly || (int)mStatus > 2) ThrowSetError();  
				if (mReferenceNumber != value)
				{
					mReferenceNumber = value;
					MarkDirty();
				}
			}
		}
		
		public Guid DropShipToClientID 
		{
			get { return mDropShipToClientID;}
			set
			{
                if (bReadOnly || (int)mStatus > 2) ThrowSetError();  
				if (mDropShipToClientID != value)
				{
					mDropShipToClientID = value;
					MarkDirty();
				}
			}
		}

        /// <summary>
        /// A drop ship is any order whose client ID is not Guid.Empty. Clearing DropShipToClientID
        /// back to Empty turns it back into a normal order.
        /// </summary>
        public bool IsDropShip
        {
            get
            {
                return !mDropShipToClientID.Equals(Guid.Empty);
            }
        }
		
		public Guid VendorID 
		{
			get { return mVendorID;}
			set
			{
				//Vendor cannot be changed once items have been added
                if (bReadOnly || mOrderItems.Count > 0)
                    ThrowSetError();
				// The guard also blocks changing the vendor once any line item exists, even to the
				// same vendor. Clearing it to Guid.Empty breaks the VendorIDRequired rule.
				if (mVendorID != value)
				{
					mVendorID = value;
					BrokenRules.Assert("VendorIDRequired", "Error.Object.RequiredFieldEmpty,PurchaseOrder.Label.VendorID", "VendorID", (mVendorID == Guid.Empty));
					MarkDirty();
				}
			}
		}
        

		/// <summary>
		/// The ten custom fields share one pattern. An over-long value is still stored, but its
		/// per-field length rule makes the object invalid while the text is over 500 characters.
		/// </summary>
		public string Custom1 
		{
			get { return mCustom1;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom1 != value)
				{
                    mCustom1 = value;
                    BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom1", "Custom1", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom2 
		{
			get { return mCustom2;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom2 != value)
				{
                    mCustom2 = value;
                    BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom2", "Custom2", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom3 
		{
			get { return mCustom3;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom3 != value)
				{
                    mCustom3 = value;
                    BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom3", "Custom3", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom4 
		{
			get { return mCustom4;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom4 != value)
				{
                    mCustom4 = value;
                    BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom4", "Custom4", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom5 
		{
			get { return mCustom5;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom5 != value)
				{
                    mCustom5 = value;
                    BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom5", "Custom5", (value.Length > 500));
					MarkDirty();
				}
			}
		}

        public string Custom6
        {
            get { return mCustom6; }
            set
            {
                if (bReadOnly) ThrowSetError();
                if (mCustom6 != value)
                {
                    mCustom6 = value;
                    BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom6", "Custom6", (value.Length > 500));
                    MarkDirty();
                }
            }
        }
		
		public string Custom7 
		{
			get { return mCustom7;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom7 != value)
				{
                    mCustom7 = value;
                    BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom7", "Custom7", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom8 
		{
			get { return mCustom8;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom8 != value)
				{
                    mCustom8 = value;
                    BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom8", "Custom8", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		
		public string Custom9 
		{
			get { return mCustom9;}
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom9 != value)
				{
                    mCustom9 = value;
                    BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom9", "Custom9", (value.Length > 500));
					MarkDirty();
				}
			}
		}

        public string Custom0 
		{
            get { return mCustom0; }
			set
			{
                if (bReadOnly) ThrowSetError();  
				if (mCustom0 != value)
				{
                    mCustom0 = value;
                    BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,PurchaseOrder.Label.Custom0", "Custom0", (value.Length > 500));
					MarkDirty();
				}
			}
		}


		/// <summary>
		/// Returns the distinct part IDs in the order they first appear. For example, lines for
		/// parts A, B, A yield [A, B]. List.Contains makes each check linear, so the cost grows
		/// with the square of the line count.
		/// </summary>
		public List<Guid> ListOfPartsSelected()
        {
            List<Guid> list = new List<Guid>();
            foreach (PurchaseOrderItem i in this.OrderItems)
            {
                if (!list.Contains(i.PartID))
                    list.Add(i.PartID);
            }
            return list;
        }


		public Guid ProjectID
		{
			get { return mProjectID; }
			set
			{
                // Unlike the vendor and date fields, the project link has no status lock and stays
                // editable until the object itself is read-only.
                if (bReadOnly) ThrowSetError();  
				if (mProjectID != value)
				{
					mProjectID = value;
					MarkDirty();
				}
			}
		}
		#endregion
		
		#region Authorization Rules

        /// <summary>
        /// True only when the user's right on purchase orders is above Read, which is the same
        /// threshold NewItem uses for creation.
        /// </summary>
        public bool HasEditRights
        {
            get
            {
                return (AyaBizUtils.Right("Object.PurchaseOrder") > AyaBizUtils.RightTypes.Read);
            }
        }

        /// <summary>
        /// Used for both rights and status locks, so a closed order refuses edits with the same
        /// localized not-authorized message that a read-only user sees.
        /// </summary>
        private void ThrowSetError()
        {
            throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrder")));
        }
		#endregion
		#region ToString and BusinessBase overrides

		public override string ToString()
		{
			return "PurchaseOrder" + mID.ToString();
		}

		/// <summary>
		/// Identity is the ID alone, so two instances loaded from the same row compare equal even
		/// if one has unsaved edits.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;
			else
			{
				PurchaseOrder temp = (PurchaseOrder)obj;
				return (mID == temp.mID);
			}
		}

		/// <summary>
		/// Hashes the same string that ToString builds, so equal IDs always give equal hash codes,
		/// as Equals requires.
		/// </summary>
		public override int GetHashCode()
		{
			return ("PurchaseOrder" + mID.ToString()).GetHashCode();
		}
		
		/// <summary>
		/// Returns an empty result rather than throwing when the user cannot read purchase orders
		/// or the row does not exist, so search callers can skip it quietly.
		/// </summary>
		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
        {
            if (AyaBizUtils.Right("Object.PurchaseOrder") < AyaBizUtils.RightTypes.Read) return new SearchResult();

            SearchResult s = new SearchResult();
			
			StringBuilder sb = new StringBuilder();

            SafeDataReader reader = null;
            try
            {
                reader = DBUtil.GetReaderFromSQLString(
                    "SELECT aPurchaseOrder.aCreated, aPurchaseOrder.aModified, aPurchaseOrder.aCreator, " +
				" aPurchaseOrder.aModifier, aVendor.aName, " +
				" aPurchaseOrder.aReferenceNumber, aPurchaseOrder.aNotes, " +
                " aPurchaseOrder.aCustom1, aPurchaseOrder.aCustom2, " +
				" aPurchaseOrder.aCustom3, aPurchaseOrder.aCustom4, " +
				" aPurchaseOrder.aCustom5, " +
				" aPurchaseOrder.aCustom6, aPurchaseOrder.aCustom7, " +
				" aPurchaseOrder.aCustom8, aPurchaseOrder.aCustom9, " +
				" aPurchaseOrder.aCustom0 " +
				" FROM aPurchaseOrder LEFT OUTER JOIN aVendor " +
	        	" ON aPurchaseOrder.aVendorID = aVendor.aID WHERE (aPurchaseOrder.aID = @ID)", ID);
                // A missing row also yields an empty result; the finally block still closes the
                // reader.
                if (reader.Read() == false)
                    return new SearchResult();
				

                sb.Append(reader.GetString("aName"));
                sb.Append(" ");
                sb.Append(reader.GetString("aReferenceNumber"));
                // The description is captured after only the vendor name and reference number are
                // appended. Notes and custom fields go into the search text but not into the
                // description.
                s.Description = sb.ToString();
                sb.Append(" ");
                sb.Append(reader.GetString("aNotes"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom0"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom1"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom2"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom3"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom4"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom5"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom6"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom7"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom8"));
                sb.Append(" ");
                sb.Append(reader.GetString("aCustom9"));

                s.Created = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
                s.Modified = DBUtil.ToLocal(reader.GetSmartDate("aModified"));
                s.Creator = reader.GetGuid("aCreator");
                s.Modifier = reader.GetGuid("aModifier");

                
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }
			
			ExtractAndRank e = new ExtractAndRank();
            // Ranks the combined text, trimmed so the joining spaces around empty fields do not
            // pad its ends, against the search terms, and ties the hit back to this order as its
            // own root object.
            e.Process(sb.ToString().Trim(), searchTerms);
            s.Extract = e.Extract;
            s.Rank = e.Ranking;
            s.AncestorRootObjectID = ID;
            s.AncestorRootObjectType = RootObjectTypes.PurchaseOrder;
            return s;
            
		}
		#endregion
		#region New Item, Get Item, Delete Item

		/// <summary>
		/// Requires a right above Read. Lower rights get a SecurityException with the localized
		/// not-authorized-to-create message.
		/// </summary>
		public static PurchaseOrder NewItem()
		{
            if (AyaBizUtils.Right("Object.PurchaseOrder") > AyaBizUtils.RightTypes.Read)
                return new PurchaseOrder();
            else
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrder")));
		}

		/// <summary>
		/// The special new-object GUID turns the call into NewItem, so creation rights apply. Any
		/// other ID needs only a right above NoAccess, and the rights check in the fetch decides
		/// whether the loaded order is editable.
		/// </summary>
		public static PurchaseOrder GetItem(Guid _ID)
		{
            if (_ID == AyaBizUtils.NewObjectGuid) return NewItem();
            if (AyaBizUtils.Right("Object.PurchaseOrder") > AyaBizUtils.RightTypes.NoAccess)
                return (PurchaseOrder)DataPortal.Fetch(new Criteria(_ID));
            else
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrder")));
		}

        /// <summary>
        /// Needs a right above Update. DataPortal_Delete still refuses orders whose stored status
        /// is beyond 1.
        /// </summary>
        public static void DeleteItem(Guid _ID)
        {
            if (AyaBizUtils.Right("Object.PurchaseOrder") > AyaBizUtils.RightTypes.Update)
                DataPortal.Delete(new Criteria(_ID));
            else
                throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.PurchaseOrder")));
        }
        
        /// <summary>
        /// Delegates to the nested class, which validates the number and reseeds the database
        /// source of PO numbers.
        /// </summary>
        public static void SetVisibleIDNumber(int newID)
        {
            VisibleIDNumber.SetVisibleIDNumber(newID);
        }
		
		#endregion
		#region Data Access

		#region Criteria

		/// <summary>
		/// Serializable so it can travel through the DataPortal. Fetch and delete both cast their
		/// argument back to this type.
		/// </summary>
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

		/// <summary>
		/// Loads the header row, then the line items joined to part, manufacturer and work-order
		/// service data, and decides editability last. bReadOnly is cleared first so the VendorID
		/// setter below does not throw while fields are filled.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
            
            bReadOnly = false;

            Criteria crit = (Criteria)Criteria;

			SafeDataReader reader = null;

            try
            {
                //main object
                reader = DBUtil.GetReaderFromSQLString("SELECT * FROM aPurchaseOrder WHERE aID=@ID;", crit.ID);

                if (reader.Read() == false)
                    DBUtil.ThrowFetchError("PurchaseOrder ID: " + crit.ID.ToString());

				mID = reader.GetGuid("aID"); 
				mCreated = DBUtil.ToLocal(reader.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(reader.GetSmartDate("aModified"));
				mCreator = reader.GetGuid("aCreator"); 
				mModifier = reader.GetGuid("aModifier"); 
				mCustom1 = reader.GetString("aCustom1");
				mCustom2 = reader.GetString("aCustom2");
				mCustom3 = reader.GetString("aCustom3");
				mCustom4 = reader.GetString("aCustom4");
				mCustom5 = reader.GetString("aCustom5");
                mCustom6 = reader.GetString("aCustom6");
				mCustom7 = reader.GetString("aCustom7");
				mCustom8 = reader.GetString("aCustom8");
				mCustom9 = reader.GetString("aCustom9");
				mCustom0 = reader.GetString("aCustom0");
				mNotes = reader.GetString("aNotes");
				mPONumber = reader.GetInt32("aPONumber");
				mReferenceNumber = reader.GetString("aReferenceNumber");
				mOrderedDate = DBUtil.ToLocal(reader.GetSmartDate("aOrderedDate"));
				mExpectedReceiveDate = DBUtil.ToLocal(reader.GetSmartDate("aExpectedReceiveDate"));
				mVendorMemo = reader.GetString("aVendorMemo");
				mDropShipToClientID = reader.GetGuid("aDropShipToClientID");
				// Goes through the setter rather than the field so the VendorIDRequired rule is
				// evaluated for the loaded value. The fetched items are assigned only after this,
				// so the item-count lock cannot trip here.
				VendorID = reader.GetGuid("aVendorID");
				mProjectID = reader.GetGuid("aProjectID");
				mStatus = (PurchaseOrderStatus)reader.GetInt16("aStatus");
                // Records the stored status as the baseline that DataPortal_Update uses to decide
                // whether inventory quantities need adjusting.
                mPreviousStatus = mStatus;

				reader.Close();
                // Every join is a left outer join, so a line whose part, manufacturer, part
                // request or work order is missing still loads, with those columns empty.
                reader = DBUtil.GetReaderFromSQLString("SELECT aPurchaseOrderItem.*, aPart.aPartNumber, " +
                    " aPart.aManufacturerNumber, aPart.aWholesalerNumber, " +
                    " aPart.AALTERNATIVEWHOLESALERNUMBER, " +
                    " aPart.aCost AS aPARTCOST, aVendor.aName AS aMANUFACTURERNAME, aWorkorderService.aServiceNumber FROM APURCHASEORDERITEM " +
                    " LEFT OUTER JOIN APART ON (APURCHASEORDERITEM.APARTID=APART.AID) " +
                    " LEFT OUTER JOIN AVENDOR ON (APART.AMANUFACTURERID=AVENDOR.AID) " +
                    " LEFT OUTER JOIN AWORKORDERITEMPARTREQUEST ON (AWORKORDERITEMPARTREQUEST.AID=APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID) " +
                    " LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID=AWORKORDERITEM.AID) " +
                    " LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID=AWORKORDERSERVICE.AWORKORDERID) WHERE (aPurchaseOrderItem.aPurchaseOrderID = @ID)", crit.ID);
				mOrderItems = PurchaseOrderItems.GetItems(reader);
            
				reader.Close();
            }
            finally
            {
                if (reader != null)
                    reader.Close();
            }

			// MarkOld comes before the rights check, so the object is marked as existing and clean
			// regardless of whether it turns out read-only.
			MarkOld();
            // Items lock when the user cannot update, or when the order has already left the
            // not-yet-ordered state, even for users with full rights.
            bReadOnly = AyaBizUtils.Right("Object.PurchaseOrder") < AyaBizUtils.RightTypes.Update;
            if (bReadOnly || mStatus>PurchaseOrderStatus.OpenNotYetOrdered)  
                mOrderItems.SetAllItemsReadOnly();
		}


		/// <summary>
		/// Either deletes the order, for an object marked deleted, or inserts or updates it
		/// together with its items, inventory and keywords in one serializable transaction.
		/// Existing rows are checked with the modified date loaded earlier before anything is
		/// written; new objects have no row to check.
		/// </summary>
		protected override void DataPortal_Update()
		{
            if (!IsNew)
                DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aPurchaseOrder");
			if (IsDeleted)
			{
				//delete the object
                if (mStatus > PurchaseOrderStatus.OpenNotYetOrdered) throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
                // A new object that was marked deleted never reached the database, so nothing is
                // run. Either way it ends up marked new.
                if (!IsNew)
                {
					DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrder WHERE aID = @ID;");
					cmd.AddInParameter("@ID", DbType.Guid, mID);

                    DBCommandWrapper cmdItem = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrderItem WHERE aPurchaseOrderID=@ID;");
                    cmdItem.AddInParameter("@ID", DbType.Guid, mID);

					using (IDbConnection cn = DBUtil.DB.GetConnection())
					{
						cn.Open();
						IDbTransaction t = cn.BeginTransaction();
						try
						{
							// Items are deleted before the header, and keywords and attached
							// documents go in the same transaction, so a failure rolls all of them
							// back.
							DBUtil.DB.ExecuteNonQuery(cmdItem, t);
							DBUtil.DB.ExecuteNonQuery(cmd, t);
                            DBUtil.RemoveKeywords(t, RootObjectTypes.PurchaseOrder, mID);
                            DBUtil.RemoveDocs(t, RootObjectTypes.PurchaseOrder, mID);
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
                }
                this.MarkNew();
			}
			else
			{

				// A single timestamp taken once is used for the header, every related row touched
				// in this save, and mModified after success, so all of them carry the same
				// modified time.
				DateTime SaveDate = DBUtil.CurrentWorkingDateTime;
                decimal OutstandingOrder;
                decimal ReceiptQty = decimal.Zero;
				DBCommandWrapper cmd = null;
				if (IsNew)
				{
					cmd = DBUtil.GetCommandFromSQL("INSERT INTO aPurchaseOrder (aVendorMemo, aDropShipToClientID, aID, aReferenceNumber, aVendorID, aOrderedDate, aExpectedReceiveDate, aStatus, aNotes, aCreated,aModified,aCreator, aModifier, aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, aProjectID) " +
						" VALUES (@VendorMemo,@DropShipToClientID, @ID,@ReferenceNumber,@VendorID,@OrderedDate, @ExpectedReceiveDate,@Status,@Notes,@Created, @Modified, @CurrentUserID, @CurrentUserID, @Custom1,@Custom2,@Custom3, @Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9, @Custom0, @ProjectID)");
				}
				else
				{
					cmd = DBUtil.GetCommandFromSQL("UPDATE aPurchaseOrder SET aVendorMemo=@VendorMemo, aDropShipToClientID=@DropShipToClientID, aID=@ID, aReferenceNumber=@ReferenceNumber, aVendorID=@VendorID, aOrderedDate=@OrderedDate, aExpectedReceiveDate=@ExpectedReceiveDate, aStatus=@Status, aNotes=@Notes, aModifier=@CurrentUserID, aModified=@Modified, aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0, aProjectID=@ProjectID WHERE aID=@ID");
				}
				//data first
				cmd.AddInParameter("@ID", DbType.Guid, mID);
				cmd.AddLargeStringInParameter("@Notes", mNotes);
				cmd.AddInParameter("@ReferenceNumber", DbType.String, mReferenceNumber);
				cmd.AddInParameter("@OrderedDate", DbType.DateTime, DBUtil.ToUTC(mOrderedDate).DBValue);
				cmd.AddInParameter("@ExpectedReceiveDate", DbType.DateTime, DBUtil.ToUTC(mExpectedReceiveDate).DBValue);
				cmd.AddInParameter("@VendorMemo", DbType.String, mVendorMemo);
				cmd.AddInParameter("@DropShipToClientID", DbType.Guid, mDropShipToClientID);
				cmd.AddInParameter("@VendorID", DbType.Guid, mVendorID);
				cmd.AddInParameter("@Status", DbType.Int16, (int)mStatus);
				cmd.AddInParameter("@ProjectID", DbType.Guid, mProjectID);
				// On insert the same user ID fills both creator and modifier. On update only
				// modifier changes, and the created date is not written.
				cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
				cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
				// Dates are stored in UTC and turned back to local time by the fetch.
				cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
				cmd.AddLargeStringInParameter("@Custom1", mCustom1);
				cmd.AddLargeStringInParameter("@Custom2", mCustom2);
				cmd.AddLargeStringInParameter("@Custom3", mCustom3);
				cmd.AddLargeStringInParameter("@Custom4", mCustom4);
				cmd.AddLargeStringInParameter("@Custom5", mCustom5);
                cmd.AddLargeStringInParameter("@Custom6", mCustom6);
				cmd.AddLargeStringInParameter("@Custom7", mCustom7);
				cmd.AddLargeStringInParameter("@Custom8", mCustom8);
				cmd.AddLargeStringInParameter("@Custom9", mCustom9);
                cmd.AddLargeStringInParameter("@Custom0", mCustom0);
				
				
				//START TRANSACTION
				using (IDbConnection cn = DBUtil.DB.GetConnection())
				{
					cn.Open();
                    // bNewObject is taken before MarkOld clears IsNew, because the identity lookup
                    // after commit still needs to know that this save was an insert.
                    IDbTransaction t = cn.BeginTransaction(IsolationLevel.Serializable);
                    bool bNewObject = IsNew; 
                    
                    try
                    {
                        //Save the PO
                        DBUtil.DB.ExecuteNonQuery(cmd, t);

                        // Save the order items *AFTER* saving the PO so the receive logic works correctly
                        mOrderItems.Update(this, t);

						//NOW need to update the part by warehouse inventory to show the new committed qty, but 
						//don't update the receipt item from the order item as it's not necessarily being used in the receipt (though it could be if you wanted)
						//There are other times that quantities are updated also which are explained below
						//Since this code runs every time there's an update you have to calculate if needed or you'll get multiples 
						//anytime you change a value without changing the record.
						//This logic only needs to run if
						//1)status is different than save
						//2)new record with status of ordered and higher
						#region ADD TO QTY ON ORDER
						if ((mStatus > PurchaseOrderStatus.OpenNotYetOrdered) && mPreviousStatus == PurchaseOrderStatus.OpenNotYetOrdered)
                        {
                            // Runs once, on the save that first moves the order past
                            // not-yet-ordered. Each line adds its ordered quantity to a single
                            // inventory bucket. For example, committed 3 plus ordered 5 gives 8
                            // for a line tied to a part request, or on-order 10 plus 5 gives 15
                            // for a direct line.
                            foreach (PurchaseOrderItem purchordlineitem in mOrderItems)
                            {
                                //Get the wh/part inventory item
                                PartByWarehouseInventoryManager.EnsureItem(purchordlineitem.PartID, purchordlineitem.PartWarehouseID, t);
                                // EnsureItem comes first so the part and warehouse inventory row
                                // exists before its current values are read and then overwritten.
                                PartByWarehouseInventoryValuesFetcher pfetcher = PartByWarehouseInventoryValuesFetcher.GetItem(purchordlineitem.PartID, purchordlineitem.PartWarehouseID, t);
                                
                                // If this PO Order Item is linked to a part request, we need to update the value of the WOItemPartRequest.PurchaseOrderItem to
                                // show that it has been ordered
                                if (purchordlineitem.WorkorderItemPartRequestID != Guid.Empty)
                                {
                                    //If there's only one po item assigned to a part request and it's deleted down below then the workorderitempartrequest that was original 
                                    //assigned to it will no longer have a po item assigned to it even though you can see in the gui that it's still assigned.  In the same 
                                    //scenario but with two part lines both assigned to the same part request, the last one will retain the workorderitempartrequest value of 
                                    //the deleted one so you have now the the appearance of two po items assigned to the part request when there in fact is only one!

                                    DBCommandWrapper command = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemPartRequest SET aPurchaseOrderItemID=@PurchaseOrderItemID, " +
                                        " aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                                    command.AddInParameter("@ID", DbType.Guid, purchordlineitem.WorkorderItemPartRequestID);
                                    // Links the part request to this line, so the request shows it
                                    // has been ordered.
                                    command.AddInParameter("@PurchaseOrderItemID", DbType.Guid, purchordlineitem.ID);
                                    command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                    command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                    DBUtil.DB.ExecuteNonQuery(command, t);

                                    DBCommandWrapper cmd2 = null;
                                    cmd2 = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQtyOnOrderCommitted=@NewQuantity, " +
                                        " aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                    cmd2.AddInParameter("@PartID", DbType.Guid, purchordlineitem.PartID);
                                    cmd2.AddInParameter("@PartWarehouseID", DbType.Guid, purchordlineitem.PartWarehouseID);
                                    cmd2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                    cmd2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                    cmd2.AddInParameter("@NewQuantity", DbType.Decimal, pfetcher.QtyOnOrderCommitted + purchordlineitem.QuantityOrdered);
                                    DBUtil.DB.ExecuteNonQuery(cmd2, t);
                                }
                                else //Update the QOO if this is a direct PO
                                {
                                    DBCommandWrapper cmd2 = null;
                                    cmd2 = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQuantityOnOrder=@NewQuantity, " +
                                        " aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                    cmd2.AddInParameter("@PartID", DbType.Guid, purchordlineitem.PartID);
                                    cmd2.AddInParameter("@PartWarehouseID", DbType.Guid, purchordlineitem.PartWarehouseID);
                                    cmd2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                    cmd2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                    cmd2.AddInParameter("@NewQuantity", DbType.Decimal, pfetcher.QuantityOnOrder + purchordlineitem.QuantityOrdered);
                                    DBUtil.DB.ExecuteNonQuery(cmd2, t);
                                }
                            }
                        }
                        #endregion


						#region SAVE ACTIONS FOR CLOSING PURCH ORDER
						//IF THIS IS A NEW OBJECT AND IT'S SET TO CLOSED - 
						//PreviousStatus will be OpenNotYetOrdered and in this instance we want to set it to Ordered (2) as appropriate.
						List<Guid> removelineitems = new List<Guid>();
						// A brand-new order saved straight into a closed state still has the
						// not-yet-ordered baseline. The add block above has already put its
						// quantities on order, and promoting the baseline here lets the close
						// block below take the unreceived part back off.
						if (bNewObject && mStatus > PurchaseOrderStatus.OpenPartialReceived && mPreviousStatus == PurchaseOrderStatus.OpenNotYetOrdered)
						{
							mPreviousStatus = PurchaseOrderStatus.OpenOrdered;
						}
						// Runs on the save that moves an order from ordered or partially received
						// into a closed state, and only then, because the baseline is reset after
						// commit.
						if (mStatus > PurchaseOrderStatus.OpenPartialReceived && mPreviousStatus > PurchaseOrderStatus.OpenNotYetOrdered && mPreviousStatus <= PurchaseOrderStatus.OpenPartialReceived)
                        {
                            bool BSaveColl = false;
                            // When the collection reports IsLocked, its items are made writable
                            // for the edits below and set read-only again at the end of this
                            // block.
                            bool bUnlocked = mOrderItems.IsLocked;
                            //Close down the order with remaining items:
                            if (bUnlocked)
                            {
                                mOrderItems.SetAllItemsWrite();//<-- for some reason had to set write prop while open to make this work
                            }
                            foreach (PurchaseOrderItem PurchOrder in mOrderItems)
                            {
                                // Only lines with a positive ordered quantity that is not fully
                                // received are touched. Fully received lines keep their
                                // quantities.
                                if (PurchOrder.QuantityOrdered > decimal.Zero && PurchOrder.QuantityReceived < PurchOrder.QuantityOrdered)
                                {
                                    //we are about to alter the order line items after receipt so override the lock so data can be saved properly 
                                    //(and it doesn't throw exception)
                                    PurchOrder.OverrideIsLockedForInternalUpdate = true;

                                    //Get the wh/part inventory item
                                    PartByWarehouseInventoryValuesFetcher pfetcher = PartByWarehouseInventoryValuesFetcher.GetItem(PurchOrder.PartID, PurchOrder.PartWarehouseID, t);

									// For example, ordered 10 and received 4 gives 6 outstanding.
									OutstandingOrder = PurchOrder.QuantityOrdered - PurchOrder.QuantityReceived;
                                    // A line with nothing received is cancelled outright. Its
                                    // part-request link is cleared in the database and in memory,
                                    // its receipt items are deleted, both committed and on-order
                                    // quantities drop by the full ordered amount, and the line is
                                    // queued for removal.
                                    if (PurchOrder.QuantityReceived == decimal.Zero)
                                    {
                                        //operations are different depending on direct PO or through PO Order
                                        if (PurchOrder.WorkorderItemPartRequestID != Guid.Empty)
                                        {
                                            // If this PO Item is links to a WOItemPartRequest.PurchaseOrderItem, set it back to empty because it has now been cancelled
                                            DBCommandWrapper command = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemPartRequest SET aPurchaseOrderItemID=@PurchaseOrderItemID, " +
                                                " aModifier=@CurrentUserID, aModified=@Modified WHERE aID=@ID");
                                            command.AddInParameter("@ID", DbType.Guid, PurchOrder.WorkorderItemPartRequestID);
                                            command.AddInParameter("@PurchaseOrderItemID", DbType.Guid, Guid.Empty);
                                            command.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                            command.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                            DBUtil.DB.ExecuteNonQuery(command, t);
                                        }

                                        //make sure there are no receipt items
                                        DBCommandWrapper deletecmd = DBUtil.GetCommandFromSQL("DELETE FROM APURCHASEORDERRECEIPTITEM WHERE APURCHASEORDERITEMID=@ID");
                                        deletecmd.AddInParameter("@ID", DbType.Guid, PurchOrder.ID);
                                        DBUtil.DB.ExecuteNonQuery(deletecmd, t);

                                        DBCommandWrapper ucmd = null;
                                        ucmd = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQtyOnOrderCommitted=@CMTQuantity, aQuantityOnOrder=@OOQuantity, " +
                                            " aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                        ucmd.AddInParameter("@PartID", DbType.Guid, PurchOrder.PartID);
                                        ucmd.AddInParameter("@PartWarehouseID", DbType.Guid, PurchOrder.PartWarehouseID);
                                        ucmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                        ucmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                        ucmd.AddInParameter("@CMTQuantity", DbType.Decimal, pfetcher.QtyOnOrderCommitted - PurchOrder.QuantityOrdered);
                                        ucmd.AddInParameter("@OOQuantity", DbType.Decimal, pfetcher.QuantityOnOrder - PurchOrder.QuantityOrdered);
                                        DBUtil.DB.ExecuteNonQuery(ucmd, t);
                                        removelineitems.Add(PurchOrder.ID);
										
										//Need to disconnect the part line item from the part request that it's attached to make sure that there is
										//a 1-1 relationship between a part request and a purchase order line item or else when items are added 
										//to a workorder you'll see multiple references to a part request that once was assigned to this line item
										PurchOrder.WorkorderItemPartRequestID = Guid.Empty;
                                    }
                                    //there are other items than the zero qty items
                                    else if (PurchOrder.QuantityReceived > decimal.Zero)
                                    {
                                        //Edit the outstanding item down to the received quantity
                                        ReceiptQty = PurchOrder.QuantityReceived;
                                        // A partly received line is trimmed so that ordered equals
                                        // received. For example, 10 ordered and 4 received becomes
                                        // 4 ordered, and the outstanding 6 comes off the on-order
                                        // quantity.
                                        PurchOrder.QuantityOrdered = ReceiptQty;

                                        BSaveColl = true;

                                        DBCommandWrapper ucmd = null;
                                        ucmd = DBUtil.GetCommandFromSQL("UPDATE aPartByWarehouseInventory SET aQuantityOnOrder=@OOQuantity, " +
                                            " aModifier=@CurrentUserID, aModified=@Modified WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
                                        ucmd.AddInParameter("@PartID", DbType.Guid, PurchOrder.PartID);
                                        ucmd.AddInParameter("@PartWarehouseID", DbType.Guid, PurchOrder.PartWarehouseID);
                                        ucmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                        ucmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                        ucmd.AddInParameter("@OOQuantity", DbType.Decimal, pfetcher.QuantityOnOrder - OutstandingOrder);
                                        DBUtil.DB.ExecuteNonQuery(ucmd, t);

                                        //Update the workorder part request if needed
                                        if (PurchOrder.WorkorderItemPartRequestID != Guid.Empty)
                                        {
											// Sets the linked request's quantity to its own
											// received column, so the request asks for no more
											// than actually arrived.
											DBCommandWrapper cmd2 = DBUtil.GetCommandFromSQL("UPDATE AWORKORDERITEMPARTREQUEST SET AQUANTITY=ARECEIVED, " +
                                                " AMODIFIER=@CURRENTUSERID, AMODIFIED=@MODIFIED WHERE AID=@ID");
                                            cmd2.AddInParameter("@ID", DbType.Guid, PurchOrder.WorkorderItemPartRequestID);
                                            cmd2.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
                                            cmd2.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SaveDate));
                                            DBUtil.DB.ExecuteNonQuery(cmd2, t);
                                        }
                                    }
                                    PurchOrder.OverrideIsLockedForInternalUpdate = false;
                                }
                            }
                            //Remove completely not received items:
                            if (removelineitems.Count > 0)
                            {
                                // Lines are removed after the loop because removing them inside
                                // the foreach would change the collection while it is being
                                // enumerated.
                                foreach (Guid g in removelineitems)
                                {
                                    mOrderItems.Remove(g);
                                }
                                BSaveColl = true;
                            }

							//Save them to database if required
							if (BSaveColl)
							{
								// The items are saved a second time, inside the same transaction,
								// only when a line was trimmed or removed.
								mOrderItems.Update(this, t);
							}
                            if (bUnlocked)
                                mOrderItems.SetAllItemsReadOnly();
                        }
					#endregion
                        #region Keywords
                        // Rebuilds the search keywords from the text fields. IsNew is still
                        // accurate here because MarkOld follows.
                        DBUtil.ProcessKeywords(t,
                         mID, RootObjectTypes.PurchaseOrder, IsNew, GARRATO.GarroNex.BLL.AyaBizUtils.Break(false, new string[]{
                             mNotes,
                             mReferenceNumber, 
                             mVendorMemo,
                             mCustom1, mCustom2,
                             mCustom3, mCustom4,
                             mCustom5, 
                             mCustom6, mCustom7,
                             mCustom8, mCustom9,
                             mCustom0}));
                        #endregion
                        MarkOld();   //All items must be marked old before the following statement or you'll get
                        //Concurrency Error:  Snapshot isolation transaction aborted due to update conflict.

						t.Commit();
						// Moved forward only after a commit. A failed save keeps the old baseline,
						// so retrying repeats the same inventory transitions instead of skipping
						// them.
						mPreviousStatus = mStatus;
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

					// Runs after the connection is closed and without a transaction, reading back
					// the database-assigned number for the newly inserted row.
					if (bNewObject)
					{
						//Get the new auto-number id
						mPONumber = DBUtil.GetIdentity("aPONumber", "aPurchaseOrder", mID, null);
					}
				}
				// Reached only when the save did not throw, so the in-memory modified date matches
				// what was written.
				mModified.Date = SaveDate;
			}
		}

		protected override void DataPortal_Delete(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
            // A missing row or null status means there is nothing to delete, and the call returns
            // without error.
            object o = DBUtil.GetScalarFromSQLString("SELECT aStatus FROM aPurchaseOrder WHERE (aID = @ID)", crit.ID);
            if (o == null || o == System.DBNull.Value)
                return;//nothing to delete

            // Orders whose stored status is beyond 1 cannot be deleted. This reads the database
            // value, not any in-memory status.
            if (Convert.ToInt32(o) > 1) throw new ApplicationException(LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.Error.Locked"));
			DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrder WHERE aID = @ID;");
			cmd.AddInParameter("@ID", DbType.Guid, crit.ID);
            DBCommandWrapper cmdItem = DBUtil.GetCommandFromSQL("DELETE FROM aPurchaseOrderItem WHERE aPurchaseOrderID=@ID;");
            cmdItem.AddInParameter("@ID", DbType.Guid, crit.ID);

			using (IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				IDbTransaction t = cn.BeginTransaction();
				try
				{
					// Same order as the in-object delete path: items, then header, then keywords
					// and documents, all committed or rolled back together.
					DBUtil.DB.ExecuteNonQuery(cmdItem, t);
					DBUtil.DB.ExecuteNonQuery(cmd, t);
                    DBUtil.RemoveKeywords(t, RootObjectTypes.PurchaseOrder, crit.ID);
                    DBUtil.RemoveDocs(t, RootObjectTypes.PurchaseOrder, crit.ID);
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
		}
		#endregion
        #region Validation Rules

        #region IsValid

        /// <summary>
        /// An order is valid only when its own rules and every rule on its items pass.
        /// </summary>
        public override bool IsValid
        {
            get
            {
                return base.IsValid && mOrderItems.IsValid;
            }
        }
        #endregion

        #region IsDirty

        /// <summary>
        /// Item edits count as order edits, so changing only a line still makes the order savable.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                return base.IsDirty || mOrderItems.IsDirty;
            }
        }
        #endregion
        #endregion

		#region VisibleIDNumber
        /// <summary>
        /// Carries a requested starting number through the DataPortal. SetVisibleIDNumber
        /// constructs it, and the DataPortal then runs its DataPortal_Update.
        /// </summary>
        [Serializable()]
        [Browsable(false)]
        public class VisibleIDNumber
        {

            /// <summary>
            /// Default -1 is used only when the object is built without a start number, which the
            /// constructor here never does.
            /// </summary>
            private int _newStartID = -1;

            public VisibleIDNumber(int newStartID)
            {
                _newStartID = newStartID;
            }

            public static void SetVisibleIDNumber(int newStartID)
            {
                DataPortal.Update(new PurchaseOrder.VisibleIDNumber(newStartID));
            }

            public void DataPortal_Update()
            {

				//check number exists then reseed
				object o = DBUtil.GetScalarFromSQLString("SELECT MAX(aPONumber) FROM aPurchaseOrder");
                // An empty table has no maximum, so 0 is used and any non-negative start passes.
                if (o == null || o == System.DBNull.Value)
                    o = 0;

				int maxid = (int)o;
                // The new start may equal the current maximum but not go below it. For example,
                // with max 120 a start of 100 throws with a message naming 121, while 120 is
                // accepted.
                if (_newStartID < maxid)
                    throw new ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.AutoIncrement.NumberTooLow"), (maxid + 1).ToString()));

                // Each supported database reseeds its own number source with the validated value.
                // Any other database type throws instead of changing anything.
                switch (DBUtil.DB.DBType)
                {
                    case DataBaseType.FireBird:
                        string sql = "SET Generator GEN_APONUMBER TO " + _newStartID.ToString();
                        DBUtil.DB.ExecuteNonQuery(CommandType.Text, sql);
                        break;
                    case DataBaseType.MSSQL:
                        sql = "DBCC CHECKIDENT (aPurchaseOrder, RESEED, " + _newStartID.ToString() + ")";
                        DBUtil.DB.ExecuteNonQuery(CommandType.Text, sql);
                        break;
                    default:
                        throw new ApplicationException("UNKNOWN DB TYPE IN START SEED UPDATE");

                }
            }
        }
        #endregion

    }
}
