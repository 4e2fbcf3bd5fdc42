/*
 * Keeps one unit model record as an editable CSLA root object. The factory methods check the
 * current user's right on Object.UnitModel, then either build a new instance or go through the
 * DataPortal to DataPortal_Fetch, which reads the aUnitModel row and its assigned documents.
 * Property setters refuse changes while bReadOnly is set, assert required and length rules on text
 * fields, and mark the object dirty. DataPortal_Update writes the row, the document list and the
 * keyword index in one transaction, or deletes them when the object is marked deleted. Dates are
 * held in local time in memory and converted to UTC on every write.
 */
using System;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Unit model (make / model of a unit): editable root object over aUnitModel
	/// </summary>
	[Serializable()]
	public class UnitModel : BusinessBase
	{
		/// <summary>
		/// Cleared at the start of a fetch so the setters used there can run, then set from the
		/// user's right once loading ends; new objects keep the default false. While it is true,
		/// each setter calls ThrowSetError instead of changing its field.
		/// </summary>
		private bool bReadOnly = false;
		//Figure out if the Item has a wiki page
		private bool? bCanWiki;

		#region Attributes
		/// <summary>
		/// Primary key: a fresh Guid for a new object, replaced by aID on fetch, and the only field
		/// Equals and GetHashCode look at.
		/// </summary>
		private Guid mID;
		/// <summary>
		/// Creation stamp in local time; only the INSERT writes it, and the UPDATE leaves aCreated
		/// alone.
		/// </summary>
		private SmartDate mCreated;
		/// <summary>
		/// Last saved stamp. Before each save of a stored record its date goes to
		/// CheckSafeToUpdate, and it moves forward only after a save finishes without an exception.
		/// </summary>
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;
		private bool mActive;
		/// <summary>
		/// Child list of assigned documents; it is saved on the same transaction as the row and
		/// counted in IsValid and IsDirty.
		/// </summary>
		private AssignedDocs mDocs;
		private string mName;
		/// <summary>
		/// These text fields start as empty strings rather than null, so the Length checks in their
		/// setters and the saved values have text to work with.
		/// </summary>
		private string mModelNumber = "";
		private string mUPC = "";
		private string mNotes = "";
		private string mWarrantyTerms = "";
		private bool mDiscontinued;
		private bool mLifeTimeWarranty;
		private int mWarrantyLength;
		private Guid mVendorID;
		private Guid mUnitModelCategoryID;
		private SmartDate mIntroducedDate;
		private SmartDate mDiscontinuedDate;
		/// <summary>
		/// Ten free-form custom fields. Each setter flags a value longer than 500 characters, and
		/// each field is sent to the database as a large string parameter.
		/// </summary>
		private string mCustom0 = "";
		private string mCustom1 = "";
		private string mCustom2 = "";
		private string mCustom3 = "";
		private string mCustom4 = "";
		private string mCustom5 = "";
		private string mCustom6 = "";
		private string mCustom7 = "";
		private string mCustom8 = "";
		private string mCustom9 = "";
		#endregion

		/// <summary>
		/// Being private, it is reached only through NewItem and the DataPortal. Active and Name go
		/// through their setters: mName starts null, so assigning "" counts as a change, asserts
		/// NameRequired (length 0) and marks the object dirty, which leaves a new unit model
		/// invalid until a name is given. mModified stays empty because nothing has been saved yet.
		/// </summary>
		private UnitModel()
		{
			mID = Guid.NewGuid();
			Active = true;
			Name = "";
			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mIntroducedDate = new SmartDate();
			mDiscontinuedDate = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			// Starts with an empty document list; a fetch replaces it with the stored one.
			mDocs = AssignedDocs.NewItems();
		}

		#region Business properties
		public Guid ID { get { return mID; } }
		public string Created { get { return mCreated.ToString(); } }
		public string Modified { get { return mModified.ToString(); } }
		public Guid Creator { get { return mCreator; } }
		public Guid Modifier { get { return mModifier; } }
		public AssignedDocs Docs { get { return mDocs; } }

		/// <summary>
		/// Required and limited to 255 characters: a 255-character name passes both rules, 256
		/// breaks NameLength, and "" breaks NameRequired. An equal value skips the whole block, so
		/// the rules are re-evaluated only on a real change.
		/// </summary>
		public string Name
		{
			get { return mName; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mName != value)
				{
					mName = value;
					BrokenRules.Assert("NameRequired", "Error.Object.RequiredFieldEmpty,UnitModel.Label.Name", "Name", value.Length == 0);
					BrokenRules.Assert("NameLength", "Error.Object.FieldLengthExceeded255,UnitModel.Label.Name", "Name", (value.Length > 255));
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Optional, but capped at 255 characters under its own rule name, in the same way as Name.
		/// </summary>
		public string ModelNumber
		{
			get { return mModelNumber; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mModelNumber != value)
				{
					mModelNumber = value;
					BrokenRules.Assert("ModelNumberLength", "Error.Object.FieldLengthExceeded255,UnitModel.Label.ModelNumber", "ModelNumber", (value.Length > 255));
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Same 255-character cap as ModelNumber, tracked under the UPCLength rule.
		/// </summary>
		public string UPC
		{
			get { return mUPC; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mUPC != value)
				{
					mUPC = value;
					BrokenRules.Assert("UPCLength", "Error.Object.FieldLengthExceeded255,UnitModel.Label.UPC", "UPC", (value.Length > 255));
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// No length rule applies here; Notes and WarrantyTerms go to the database as large string
		/// parameters.
		/// </summary>
		public string Notes
		{
			get { return mNotes; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mNotes != value)
				{
					mNotes = value;
					MarkDirty();
				}
			}
		}
		public string WarrantyTerms
		{
			get { return mWarrantyTerms; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mWarrantyTerms != value)
				{
					mWarrantyTerms = value;
					MarkDirty();
				}
			}
		}
		public bool Active
		{
			get { return mActive; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mActive != value)
				{
					mActive = value;
					MarkDirty();
				}
			}
		}
		public bool Discontinued
		{
			get { return mDiscontinued; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mDiscontinued != value)
				{
					mDiscontinued = value;
					MarkDirty();
				}
			}
		}
		public bool LifeTimeWarranty
		{
			get { return mLifeTimeWarranty; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mLifeTimeWarranty != value)
				{
					mLifeTimeWarranty = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Stored as given; no range rule is asserted on this value.
		/// </summary>
		public int WarrantyLength
		{
			get { return mWarrantyLength; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mWarrantyLength != value)
				{
					mWarrantyLength = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Holds Guid.Empty until it is set; no rule checks the ID.
		/// </summary>
		public Guid VendorID
		{
			get { return mVendorID; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mVendorID != value)
				{
					mVendorID = value;
					MarkDirty();
				}
			}
		}
		public Guid UnitModelCategoryID
		{
			get { return mUnitModelCategoryID; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mUnitModelCategoryID != value)
				{
					mUnitModelCategoryID = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Typed as object so it carries the SmartDate's database value rather than a DateTime.
		/// AyaBizUtils.SmartDateEquals decides whether the incoming value differs before it is
		/// stored and the object is marked dirty.
		/// </summary>
		public object IntroducedDate
		{
			get { return mIntroducedDate.DBValue; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (!AyaBizUtils.SmartDateEquals(mIntroducedDate, value))
				{
					mIntroducedDate.DBValue = value;
					MarkDirty();
				}
			}
		}
		public object DiscontinuedDate
		{
			get { return mDiscontinuedDate.DBValue; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (!AyaBizUtils.SmartDateEquals(mDiscontinuedDate, value))
				{
					mDiscontinuedDate.DBValue = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Every CustomN setter follows this pattern with its own rule name: 500 characters pass,
		/// and 501 break CustomNLength.
		/// </summary>
		public string Custom0
		{
			get { return mCustom0; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mCustom0 != value)
				{
					mCustom0 = value;
					BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom0", "Custom0", (value.Length > 500));
					MarkDirty();
				}
			}
		}
		public string Custom1
		{
			get { return mCustom1; }
			set
			{
				if (bReadOnly)
					ThrowSetError();
				else if (mCustom1 != value)
				{
					mCustom1 = value;
					BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom1", "Custom1", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom2 != value)
				{
					mCustom2 = value;
					BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom2", "Custom2", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom3 != value)
				{
					mCustom3 = value;
					BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom3", "Custom3", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom4 != value)
				{
					mCustom4 = value;
					BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom4", "Custom4", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom5 != value)
				{
					mCustom5 = value;
					BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom5", "Custom5", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom6 != value)
				{
					mCustom6 = value;
					BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom6", "Custom6", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom7 != value)
				{
					mCustom7 = value;
					BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom7", "Custom7", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom8 != value)
				{
					mCustom8 = value;
					BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom8", "Custom8", (value.Length > 500));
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
					ThrowSetError();
				else if (mCustom9 != value)
				{
					mCustom9 = value;
					BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,UnitModel.Label.Custom9", "Custom9", (value.Length > 500));
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Asks WikiPage.ShowWikiLink only on the first read and caches the answer in bCanWiki for
		/// the rest of this instance's life, so later reads do not query again.
		/// </summary>
		public bool CanWiki
		{
			get
			{
				if (bCanWiki == null)
					bCanWiki = WikiPage.ShowWikiLink(RootObjectTypes.UnitModel, mID);
				return (bool)bCanWiki;
			}
		}

		/// <summary>
		/// Formats the localized not-authorized-to-change message with the localized object name;
		/// every setter reaches it while bReadOnly is true.
		/// </summary>
		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitModel")));
		}

		public override string ToString()
		{
			// The type name is followed directly by the ID, with no separator.
			return "UnitModel" + mID.ToString();
		}

		/// <summary>
		/// Two instances are equal when they have the same runtime type and the same ID, whatever
		/// their other fields hold.
		/// </summary>
		public override bool Equals(Object obj)
		{
			if (obj == null || GetType() != obj.GetType())
				return false;
			return mID == ((UnitModel)obj).mID;
		}

		public override int GetHashCode()
		{
			// Hashes the same string ToString builds, so instances that Equals treats as equal
			// also give equal hash codes.
			return ("UnitModel" + mID.ToString()).GetHashCode();
		}
		#endregion

		#region Factory Methods
		/// <summary>
		/// Needs a right above 2 on Object.UnitModel; with 2 or less it throws a SecurityException
		/// with the localized create message.
		/// </summary>
		public static UnitModel NewItem()
		{
			if (AyaBizUtils.Right("Object.UnitModel") > 2)
				return new UnitModel();
			else
				throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitModel")));
		}

		/// <summary>
		/// The NewObjectGuid placeholder is answered with NewItem, which checks the create right
		/// rather than the retrieve right. Any other ID needs a right above 1 and is loaded through
		/// DataPortal_Fetch.
		/// </summary>
		public static UnitModel GetItem(Guid _ID)
		{
			if (_ID == AyaBizUtils.NewObjectGuid)
				return NewItem();
			if (AyaBizUtils.Right("Object.UnitModel") > 1)
				return (UnitModel)DataPortal.Fetch(new Criteria(_ID));
			else
				throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitModel")));
		}

		/// <summary>
		/// Removes a record by ID without loading it. It needs a right above 3 and runs
		/// DataPortal_Delete, which calls the static Delete.
		/// </summary>
		public static void DeleteItem(Guid _ID)
		{
			if (AyaBizUtils.Right("Object.UnitModel") > 3)
				DataPortal.Delete(new Criteria(_ID));
			else
				throw new System.Security.SecurityException(String.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"), LocalizedTextTable.GetLocalizedTextDirect("O.UnitModel")));
		}
		#endregion

		#region Data Access Portal
		/// <summary>
		/// Criteria object passed to the DataPortal for fetch and delete; it holds only the record
		/// ID.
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

		/// <summary>
		/// bReadOnly is cleared first because Active and Name are loaded through their setters,
		/// which would otherwise throw. Those setters also run the Name rules and mark the object
		/// dirty, so the MarkOld at the end is what leaves a freshly fetched object clean and not
		/// new. The read-only flag is set last, and it is true when the right is below 3.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			bReadOnly = false;
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				// Reads the single row for the ID; when no row comes back, ThrowFetchError is
				// called with the ID in its text.
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aUnitModel WHERE aID=@ID;", crit.ID);
				if (!dr.Read())
					DBUtil.ThrowFetchError("UnitModel ID: " + crit.ID.ToString());
				mID = dr.GetGuid("aID");
				mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
				mModifier = dr.GetGuid("aModifier");
				// Unlike the other fields, these two are loaded through their setters, so they
				// pass through change tracking and the Name rules.
				Active = dr.GetBoolean("AACTIVE");
				Name = dr.GetString("aName");
				mModelNumber = dr.GetString("aModelNumber");
				mUPC = dr.GetString("aUPC");
				mNotes = dr.GetString("aNotes");
				mWarrantyTerms = dr.GetString("aWarrantyTerms");
				mDiscontinued = dr.GetBoolean("aDiscontinued");
				mLifeTimeWarranty = dr.GetBoolean("aLifeTimeWarranty");
				mWarrantyLength = dr.GetInt32("aWarrantyLength");
				mVendorID = dr.GetGuid("aVendorID");
				mUnitModelCategoryID = dr.GetGuid("aUnitModelCategoryID");
				// Stored dates are converted to local time here and back to UTC in
				// DataPortal_Update.
				mIntroducedDate = DBUtil.ToLocal(dr.GetSmartDate("aIntroducedDate"));
				mDiscontinuedDate = DBUtil.ToLocal(dr.GetSmartDate("aDiscontinuedDate"));
				mCustom0 = dr.GetString("aCustom0");
				mCustom1 = dr.GetString("aCustom1");
				mCustom2 = dr.GetString("aCustom2");
				mCustom3 = dr.GetString("aCustom3");
				mCustom4 = dr.GetString("aCustom4");
				mCustom5 = dr.GetString("aCustom5");
				mCustom6 = dr.GetString("aCustom6");
				mCustom7 = dr.GetString("aCustom7");
				mCustom8 = dr.GetString("aCustom8");
				mCustom9 = dr.GetString("aCustom9");
				// The first reader is closed before the second one is opened on the same variable.
				// The finally block then closes whichever reader is still assigned, including when
				// an exception occurs.
				dr.Close();
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC "
					+ "WHERE (aRootObjectID=@ID and aRootObjectType=8);", crit.ID);
				// Document rows are read by a second query filtered on this record's ID and a root
				// type code, then handed to AssignedDocs with UnitModel as the root type.
				mDocs = AssignedDocs.GetItems(dr, RootObjectTypes.UnitModel, RootObjectTypes.UnitModel);
				dr.Close();
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}
			MarkOld();
			bReadOnly = (AyaBizUtils.Right("Object.UnitModel") < 3);
		}

		/// <summary>
		/// For a stored record, CheckSafeToUpdate receives the modified date loaded with the object
		/// before any write, including a delete. A deleted object removes its stored row, keywords
		/// and documents, or writes nothing if it was never saved, and is then marked new.
		/// Otherwise IsNew picks an INSERT or an UPDATE, the same parameters feed either statement,
		/// and the row, documents and keywords are written in one transaction.
		/// </summary>
		protected override void DataPortal_Update()
		{
			if (!IsNew) DBUtil.CheckSafeToUpdate(mModified.Date, mID, "aUnitModel");

			if (IsDeleted)
			{
				if (!IsNew)
					Delete(mID);
				MarkNew();
				return;
			}
			// One timestamp is taken for the whole save and written as UTC. It is copied into
			// mModified only after the transaction block finishes without an exception, so a
			// failed save keeps the old date for the next concurrency check.
			DateTime modDate = DBUtil.CurrentWorkingDateTime;
			DBCommandWrapper cmd = null;
			// The INSERT sets aCreated, aCreator and aModifier, with the current user filling both
			// the creator and the modifier columns. The UPDATE leaves aCreated and aCreator
			// unchanged.
			if (IsNew)
				cmd = DBUtil.GetCommandFromSQL("INSERT INTO aUnitModel (aID, AACTIVE, aName, aModelNumber, aUPC, aNotes, aWarrantyTerms, "
					+ "aDiscontinued, aLifeTimeWarranty, aWarrantyLength, aVendorID, aUnitModelCategoryID, aIntroducedDate, aDiscontinuedDate, "
					+ "aCreated, aModified, aCreator, aModifier, "
					+ "aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0) "
					+ "VALUES (@ID, @Active, @Name, @ModelNumber, @UPC, @Notes, @WarrantyTerms, "
					+ "@Discontinued, @LifeTimeWarranty, @WarrantyLength, @VendorID, @UnitModelCategoryID, @IntroducedDate, @DiscontinuedDate, "
					+ "@Created, @Modified, @CurrentUserID, @CurrentUserID, "
					+ "@Custom1, @Custom2, @Custom3, @Custom4, @Custom5, @Custom6, @Custom7, @Custom8, @Custom9, @Custom0)");
			else
				cmd = DBUtil.GetCommandFromSQL("UPDATE aUnitModel SET aID=@ID, AACTIVE=@Active, aName=@Name, aModelNumber=@ModelNumber, "
					+ "aUPC=@UPC, aNotes=@Notes, aWarrantyTerms=@WarrantyTerms, aDiscontinued=@Discontinued, "
					+ "aLifeTimeWarranty=@LifeTimeWarranty, aWarrantyLength=@WarrantyLength, aVendorID=@VendorID, "
					+ "aUnitModelCategoryID=@UnitModelCategoryID, aIntroducedDate=@IntroducedDate, aDiscontinuedDate=@DiscontinuedDate, "
					+ "aModifier=@CurrentUserID, aModified=@Modified, "
					+ "aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, "
					+ "aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0 WHERE aID=@ID");
			cmd.AddInParameter("@ID", DbType.Guid, mID);
			cmd.AddInParameter("@Active", DbType.Boolean, mActive);
			cmd.AddInParameter("@Name", DbType.String, mName);
			cmd.AddInParameter("@ModelNumber", DbType.String, mModelNumber);
			cmd.AddInParameter("@UPC", DbType.String, mUPC);
			cmd.AddLargeStringInParameter("@Notes", mNotes);
			cmd.AddLargeStringInParameter("@WarrantyTerms", mWarrantyTerms);
			cmd.AddInParameter("@Discontinued", DbType.Boolean, mDiscontinued);
			cmd.AddInParameter("@LifeTimeWarranty", DbType.Boolean, mLifeTimeWarranty);
			cmd.AddInParameter("@WarrantyLength", DbType.Int32, mWarrantyLength);
			cmd.AddInParameter("@VendorID", DbType.Guid, mVendorID);
			cmd.AddInParameter("@UnitModelCategoryID", DbType.Guid, mUnitModelCategoryID);
			// Dates are converted to UTC before their DBValue is passed.
			cmd.AddInParameter("@IntroducedDate", DbType.DateTime, DBUtil.ToUTC(mIntroducedDate).DBValue);
			cmd.AddInParameter("@DiscontinuedDate", DbType.DateTime, DBUtil.ToUTC(mDiscontinuedDate).DBValue);
			cmd.AddInParameter("@CurrentUserID", DbType.Guid, CurrentUserID);
			// @Created is supplied for both statements, but only the INSERT uses it.
			cmd.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(mCreated).DBValue);
			cmd.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(modDate));
				cmd.AddLargeStringInParameter("@Custom0", mCustom0);
				cmd.AddLargeStringInParameter("@Custom1", mCustom1);
				cmd.AddLargeStringInParameter("@Custom2", mCustom2);
				cmd.AddLargeStringInParameter("@Custom3", mCustom3);
				cmd.AddLargeStringInParameter("@Custom4", mCustom4);
				cmd.AddLargeStringInParameter("@Custom5", mCustom5);
				cmd.AddLargeStringInParameter("@Custom6", mCustom6);
				cmd.AddLargeStringInParameter("@Custom7", mCustom7);
				cmd.AddLargeStringInParameter("@Custom8", mCustom8);
				cmd.AddLargeStringInParameter("@Custom9", mCustom9);
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction = connection.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmd, transaction);
					// The document list saves its own changes on the same transaction, so a
					// failure there also rolls back the row.
					mDocs.Update(transaction);
					// IsNew is read before MarkOld runs, so a first save still tells
					// ProcessKeywords that the record is new. The words come from every text
					// field, including all ten custom fields, through AyaBizUtils.Break.
					DBUtil.ProcessKeywords(transaction, mID, RootObjectTypes.UnitModel, IsNew,
						AyaBizUtils.Break(false, mName, mModelNumber, mUPC, mNotes, mWarrantyTerms, mCustom1, mCustom2, mCustom3, mCustom4, mCustom5, mCustom6, mCustom7, mCustom8, mCustom9, mCustom0));
					MarkOld();
					transaction.Commit();
				}
				catch
				{
					// Any failure undoes the row, document and keyword writes together, and the
					// exception is rethrown to the caller.
					transaction.Rollback();
					throw;
				}
				finally
				{
					connection.Close();
				}
			}
			mModified.Date = modDate;
		}

		protected override void DataPortal_Delete(object Criteria)
		{
			Delete(((Criteria)Criteria).ID);
		}

		/// <summary>
		/// Being static, it serves both DeleteItem, which has only an ID, and a deleted loaded
		/// object. The row, its keywords and its documents are removed in one transaction, and none
		/// of the three deletes is kept if any step fails.
		/// </summary>
		private static void Delete(Guid ID)
		{
			DBCommandWrapper cmd = DBUtil.GetCommandFromSQL("DELETE FROM aUnitModel WHERE aID = @ID;");
			cmd.AddInParameter("@ID", DbType.Guid, ID);
			using (IDbConnection connection = DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction = connection.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cmd, transaction);
					DBUtil.RemoveKeywords(transaction, RootObjectTypes.UnitModel, ID);
					DBUtil.RemoveDocs(transaction, RootObjectTypes.UnitModel, ID);
					transaction.Commit();
				}
				catch
				{
					transaction.Rollback();
					throw;
				}
				finally
				{
					connection.Close();
				}
			}
		}

		/// <summary>
		/// Validity and dirtiness include the document list, so a change made only to documents
		/// still makes the object dirty and a save writes it.
		/// </summary>
		override public bool IsValid { get { return base.IsValid && mDocs.IsValid; } }
		override public bool IsDirty { get { return base.IsDirty || mDocs.IsDirty; } }
		#endregion
	}
}
