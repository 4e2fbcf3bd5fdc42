/*
 * Loads, edits and saves the single row of system-wide settings in aGlobal, together with the
 * company's physical and postal addresses. GetItem, or GetItemInternally, goes through
 * DataPortal.Fetch to DataPortal_Fetch, which fills the fields, refreshes flags on the current
 * principal and sets bReadOnly from the user's right. Property setters throw when bReadOnly is
 * set; otherwise they mark the object dirty on a real change, and the four number-seed setters
 * also raise a flag that DataPortal_Update later acts on. DataPortal_Update first checks that
 * nobody else saved since the fetch, then writes both addresses and the settings row in one
 * transaction, and finally pushes any changed seeds and resets the data portal cache.
 */
using System;
using CSLA;

using System.ComponentModel;
using CSLA.Data;
using System.Collections.Generic;
using System.Data;
using System.Security;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// This class is special. GarroNex code assumes there is one and only one record here.
	//You can't do things like use SmartPrincipal.FullName() because it iterates all users records looking for the one currently logged in
	///Thus this class should be considered a collection of mostly static fields.
	/// </summary>
	[Serializable()]
	public class Global : BusinessBase
	{
		#region Business Methods
		//Privates
		private bool bReadOnly;
		private SmartDate mCreated;
		/// <summary>
		/// Local-time stamp of the last save. DataPortal_Update hands it to CheckSafeToUpdate, and
		/// after a successful commit replaces it with the time it just wrote, so the next save
		/// compares against its own write.
		/// </summary>
		private SmartDate mModified;
		private Guid mCreator;
		private Guid mModifier;
		/// <summary>
		/// Child address objects; DataPortal_Fetch always assigns both, creating new ones when no
		/// row exists, and their dirty and valid states feed into IsDirty and IsValid.
		/// </summary>
		private Address mGoToAddress;
		private Address mMailToAddress;
		private string mDefaultLanguage = "";
		private ScheduleableUserNameDisplayFormats mDefaultScheduleableUserNameDisplayFormat = ScheduleableUserNameDisplayFormats.FirstLast;
		private PartDisplayFormats mDefaultPartDisplayFormat = PartDisplayFormats.NumberName;
		private Guid mTaxPartPurchaseID;
		private Guid mTaxPartSaleID;
		private Guid mTaxRateSaleID;
		private Guid mDefaultServiceTemplateID;
		/// <summary>
		/// These initial 1s only last until DataPortal_Fetch, which replaces each seed with the
		/// current highest number in its table, or 0 when that table is empty.
		/// </summary>
		private int mWorkorderServiceStartSeed = 1;
		private int mQuoteNumberStartSeed = 1;
		private int mPurchaseOrderStartSeed = 1;
		private int mInventoryAdjustmentStartSeed = 1;
		private bool mAllowScheduleConflicts;
		private Guid mWorkorderClosedStatus;
		private string mWorkorderSummaryTemplate;
		private bool mUseInventory;
		private UnitNameDisplayFormats mDefaultUnitNameDisplayFormat;
		private bool mCJKIndex;
		//These are updated only if the seed is changed
		private bool mUpdateWorkorderServiceStartSeed, mUpdateQuoteNumberStartSeed, mUpdatePurchaseOrderStartSeed, mUpdateInventoryAdjustmentStartSeed;
		private int mWorkorderCloseByAge;
		private bool mUseNotification;
		//default max file size is 50mb
		private int mMaxFileSizeMB = 50;
		private string mNotifySMTPHost = "";
		private string mNotifySMTPEncryptionMethod = "";
		private string mNotifySMTPAccount = "";
		private string mNotifySMTPPassword = "";
		private string mNotifySMTPFrom = "";
		private CoordinateTypes mCoordinateStyle = CoordinateTypes.DegreesDecimalMinutes;
		private LatitudeHemisphere mDefaultLatitude = LatitudeHemisphere.North;
		private LongitudeHemisphere mDefaultLongitude = LongitudeHemisphere.West;
		/// <summary>
		/// Default span of 60 stays in effect when the database schema is too old to hold these
		/// columns, since the fetch reads them only above schema version 77.
		/// </summary>
		int mLaborSchedUserDfltTimeSpan = 60;
		int mTravelDfltTimeSpan = 60;
		private bool mSMTPRetry;
		/// <summary>
		/// Null until DataPortal_Fetch or the HiddenControls getter creates it; persisted as one
		/// comma-joined string in AFORMCUSTOM.
		/// </summary>
		List<string> mHiddenControls;
		private string mSignatureHeader = "";
		private string mSignatureFooter = "";
		private string mSignatureTitle = "";
		/// <summary>
		/// Holds a time of day pinned to the date on which it was set; stored as UTC and converted
		/// back to local time on fetch.
		/// </summary>
		private SmartDate mSchedUserNonTodayStartTime;
		private bool mMainGridAutoRefresh;

		/// <summary>
		/// Private, so instances come only from the data portal, reached through GetItem or
		/// GetItemInternally, which then runs DataPortal_Fetch.
		/// </summary>
		private Global()
		{
			// Starts writable; DataPortal_Fetch recomputes this from the user's rights once
			// loading is done.
			bReadOnly = false;

			mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			mModified = new SmartDate();
			mCreator = Guid.Empty;
			mModifier = Guid.Empty;
			mUseInventory = false;
			mUseNotification = false;
		}



		[Browsable(false)]
		public String Created
		{
			get { return mCreated.ToString(); }
		}

		[Browsable(false)]
		public String Modified
		{
			get { return mModified.ToString(); }
		}

		[Browsable(false)]
		public Guid Creator
		{
			get { return mCreator; }
		}

		[Browsable(false)]
		public Guid Modifier
		{
			get { return mModifier; }
		}

		public Address GoToAddress
		{
			get { return mGoToAddress; }
		}

		public Address MailToAddress { get { return mMailToAddress; } }

		/// <summary>
		/// DefaultValue only informs designers and property grids; the field itself stays false
		/// until DataPortal_Fetch reads the stored value.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowScheduleConflicts
		{
			get { return mAllowScheduleConflicts; }
			set
			{
				// Same guard in every property setter: ThrowSetError always throws, so the
				// following return never runs, and writing an equal value skips MarkDirty so the
				// object does not turn dirty.
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mAllowScheduleConflicts != value)
				{
					mAllowScheduleConflicts = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue("English")]
		[TypeConverter(typeof(LocaleConverter))]
		public String DefaultLanguage
		{
			get { return mDefaultLanguage; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultLanguage != value)
				{
					mDefaultLanguage = value;
					MarkDirty();
				}
			}
		}

		[TypeConverter(typeof(TaxCodeIDConverter))]
		public Guid TaxPartSaleID
		{
			get { return mTaxPartSaleID; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mTaxPartSaleID != value)
				{
					mTaxPartSaleID = value;
					MarkDirty();
				}
			}
		}

		[TypeConverter(typeof(TaxCodeIDConverter))]

		public Guid TaxPartPurchaseID
		{
			get { return mTaxPartPurchaseID; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mTaxPartPurchaseID != value)
				{
					mTaxPartPurchaseID = value;
					MarkDirty();
				}
			}
		}

		[TypeConverter(typeof(TaxCodeIDConverter))]

		public Guid TaxRateSaleID
		{
			get { return mTaxRateSaleID; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mTaxRateSaleID != value)
				{
					mTaxRateSaleID = value;
					MarkDirty();
				}
			}
		}

		[Browsable(false)]
		public Guid DefaultServiceTemplateID
		{
			get { return mDefaultServiceTemplateID; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultServiceTemplateID != value)
				{
					mDefaultServiceTemplateID = value;
					MarkDirty();
				}
			}
		}
		[Browsable(false)]
		public Guid WorkorderClosedStatus
		{
			get { return mWorkorderClosedStatus; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mWorkorderClosedStatus != value)
				{
					mWorkorderClosedStatus = value;
					MarkDirty();
				}
			}
		}


		public int WorkorderNumberStartSeed
		{
			get { return mWorkorderServiceStartSeed; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mWorkorderServiceStartSeed != value)
				{
					mWorkorderServiceStartSeed = value;
					MarkDirty();
					// The flag is raised only on an actual change, for example 1200 to 5000;
					// setting 1200 again leaves it clear. DataPortal_Update then passes the value
					// to WorkorderService.SetVisibleIDNumber.
					mUpdateWorkorderServiceStartSeed = true;
				}
			}
		}
		public int QuoteNumberStartSeed
		{
			get { return mQuoteNumberStartSeed; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mQuoteNumberStartSeed != value)
				{
					mQuoteNumberStartSeed = value;
					MarkDirty();
					mUpdateQuoteNumberStartSeed = true;
				}
			}
		}
		public int PurchaseOrderStartSeed
		{
			get { return mPurchaseOrderStartSeed; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mPurchaseOrderStartSeed != value)
				{
					mPurchaseOrderStartSeed = value;
					MarkDirty();
					mUpdatePurchaseOrderStartSeed = true;
				}
			}
		}
		public int InventoryAdjustmentStartSeed
		{
			get { return mInventoryAdjustmentStartSeed; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mInventoryAdjustmentStartSeed != value)
				{
					mInventoryAdjustmentStartSeed = value;
					MarkDirty();
					mUpdateInventoryAdjustmentStartSeed = true;
				}
			}
		}


		public string WorkorderSummaryTemplate
		{
			get { return mWorkorderSummaryTemplate; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mWorkorderSummaryTemplate != value)
				{
					mWorkorderSummaryTemplate = value;
					// The rule breaks when the new text is longer than 500 characters: 500 passes,
					// while 501 makes IsValid false until the text is shortened. The second
					// argument packs the message key, the field label and the limit.
					BrokenRules.Assert("WorkorderSummaryTemplateLength", "Error.Object.FieldLengthExceeded,Global.Label.WorkorderSummaryTemplate,500", "WorkorderSummaryTemplate",
									 (value.Length > 500));
					MarkDirty();
				}
			}
		}
		[DefaultValue(false)]
		public bool UseInventory
		{
			// In Lite mode the getter reports false whatever is stored, while DataPortal_Update
			// still writes the stored mUseInventory unchanged.
			get { if (AyaBizUtils.Lite) return false; else return mUseInventory; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mUseInventory != value)
				{
					mUseInventory = value;
					MarkDirty();
				}
			}
		}


		[DefaultValue(UnitNameDisplayFormats.SerialOnly), TypeConverter(typeof(EnumDescConverter))]
		public UnitNameDisplayFormats DefaultUnitNameDisplayFormat
		{
			get { return mDefaultUnitNameDisplayFormat; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultUnitNameDisplayFormat != value)
				{
					mDefaultUnitNameDisplayFormat = value;
					MarkDirty();
				}
			}
		}




		[DefaultValue(ScheduleableUserNameDisplayFormats.FirstLast), TypeConverter(typeof(EnumDescConverter))]
		public ScheduleableUserNameDisplayFormats DefaultScheduleableUserNameDisplayFormat
		{
			get { return mDefaultScheduleableUserNameDisplayFormat; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultScheduleableUserNameDisplayFormat != value)
				{
					mDefaultScheduleableUserNameDisplayFormat = value;
					MarkDirty();
				}
			}
		}

		[DefaultValue(PartDisplayFormats.NumberName), TypeConverter(typeof(EnumDescConverter))]
		public PartDisplayFormats DefaultPartDisplayFormat
		{
			get { return mDefaultPartDisplayFormat; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultPartDisplayFormat != value)
				{
					mDefaultPartDisplayFormat = value;
					MarkDirty();
				}
			}
		}

		/// <summary>Format of date and time columns in the program's grids: the current culture's short date and time.</summary>
		[Browsable(false)]
		public string DefaultDateTimeFormat
		{
			get { return "g"; }
		}

		/// <summary>Format of date and time columns in list grids (as DefaultDateTimeFormat).</summary>
		[Browsable(false)]
		public string DefaultDateTimeFormatGridView
		{
			get { return DefaultDateTimeFormat; }
		}

		[DefaultValue(false)]
		public bool CJKIndex
		{
			get { return mCJKIndex; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mCJKIndex != value)
				{
					mCJKIndex = value;
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// If 0 then turned off, else number of months old to close workorders automatically
		/// </summary>
		[DefaultValue(0)]
		public int WorkorderCloseByAge
		{
			get { return mWorkorderCloseByAge; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mWorkorderCloseByAge != value)
				{
					mWorkorderCloseByAge = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue(false)]
		public bool UseNotification
		{
			get { return mUseNotification; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mUseNotification != value)
				{
					mUseNotification = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// The attribute value is only a hint for property grids; the field starts empty and is
		/// replaced by the stored host on fetch.
		/// </summary>
		[DefaultValue("mail.yourserver.com")]
		public string NotifySMTPHost
		{
			get { return mNotifySMTPHost; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mNotifySMTPHost != value)
				{
					mNotifySMTPHost = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Return the port portion of the host string, or 25 if there is no usable port
		/// </summary>
		/// <returns></returns>
		public int NotifySMTPPort
		{
			// Parses the text after the first colon. For "myhost:587" the split gives "myhost" and
			// "587", so it returns 587. For "myhost", "myhost:abc" or "myhost:0" it falls back to
			// 25.
			get
			{
				if (string.IsNullOrEmpty(mNotifySMTPHost))
					return 25;
				if (!mNotifySMTPHost.Contains(":"))
					return 25;

				string[] portbits = mNotifySMTPHost.Split(':');
				if (portbits.GetLength(0) < 2)
					return 25;
				int ret = 0;
				if (!int.TryParse(portbits[1], out ret))
					return 25;
				if (ret == 0)
					return 25;

				return ret;

			}
		}

		/// <summary>
		/// Return the host portion of the full host string, excluding the port number
		/// </summary>
		/// <returns></returns>
		public string NotifySMTPHostPortionOnly
		{
			get
			{
				// Cuts at the first colon, so "myhost:587" yields "myhost"; text without a colon
				// is returned whole.
				if (!mNotifySMTPHost.Contains(":"))
					return mNotifySMTPHost;

				return mNotifySMTPHost.Substring(0, (mNotifySMTPHost.IndexOf(":")));

			}
		}

		[DefaultValue("")]
		/// <summary>
		/// SSL, TLS or "" for none
		/// </summary>
		public string NotifySMTPEncryptionMethod
		{
			get { return mNotifySMTPEncryptionMethod; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mNotifySMTPEncryptionMethod != value)
				{
					mNotifySMTPEncryptionMethod = value;
					MarkDirty();
				}
			}
		}
		internal bool NotifySMTPUseSSL
		{
			get
			{
				// Comparison ignores case, so "ssl" also counts; an empty string or any other
				// value makes both this and NotifySMTPUseTLS false.
				if (mNotifySMTPEncryptionMethod.Equals("SSL", StringComparison.CurrentCultureIgnoreCase))
					return true;
				return false;

			}
		}

		internal bool NotifySMTPUseTLS
		{
			get
			{
				if (mNotifySMTPEncryptionMethod.Equals("TLS", StringComparison.CurrentCultureIgnoreCase))
					return true;
				return false;

			}
		}
		[DefaultValue("senderaccount@yourserver.com")]
		public string NotifySMTPAccount
		{
			get { return mNotifySMTPAccount; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mNotifySMTPAccount != value)
				{
					mNotifySMTPAccount = value;
					MarkDirty();
				}
			}
		}

		[DefaultValue("senderaccountpassword")]
		public string NotifySMTPPassword
		{
			get { return mNotifySMTPPassword; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mNotifySMTPPassword != value)
				{
					mNotifySMTPPassword = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue("fromaddress@yourserver.com")]
		public string NotifySMTPFrom
		{
			get { return mNotifySMTPFrom; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mNotifySMTPFrom != value)
				{
					mNotifySMTPFrom = value;
					MarkDirty();
				}
			}
		}


		[DefaultValue(CoordinateTypes.DegreesDecimalMinutes), TypeConverter(typeof(EnumDescConverter))]
		public CoordinateTypes CoordinateStyle
		{
			get { return mCoordinateStyle; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mCoordinateStyle != value)
				{
					mCoordinateStyle = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue(LatitudeHemisphere.North), TypeConverter(typeof(EnumDescConverter))]
		public LatitudeHemisphere DefaultLatitude
		{
			get { return mDefaultLatitude; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultLatitude != value)
				{
					mDefaultLatitude = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue(LongitudeHemisphere.West), TypeConverter(typeof(EnumDescConverter))]
		public LongitudeHemisphere DefaultLongitude
		{
			get { return mDefaultLongitude; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mDefaultLongitude != value)
				{
					mDefaultLongitude = value;
					MarkDirty();
				}
			}
		}



		/// <summary>
		/// Reports whether the given tax code is one of the three defaults. Passing Guid.Empty
		/// returns true whenever any of the three defaults is unset, and in Lite mode the purchase
		/// default is always empty.
		/// </summary>
		public bool TaxCodeIsADefault(Guid TaxCodeID)
		{
			if (mTaxPartPurchaseID == TaxCodeID)
				return true;
			if (mTaxPartSaleID == TaxCodeID)
				return true;
			if (mTaxRateSaleID == TaxCodeID)
				return true;
			return false;
		}


		[DefaultValue(50)]
		public int MaxFileSizeMB
		{
			get { return mMaxFileSizeMB; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				// Clamped before the change check, so setting 80 stores 50, and if 50 was already
				// stored nothing turns dirty. The read-only check still runs first.
				if (value > 50)
					value = 50;
				if (mMaxFileSizeMB != value)
				{
					mMaxFileSizeMB = value;
					MarkDirty();
				}
			}
		}

		public bool CanWiki
		{
			get
			{
				// Delegates to WikiPage with the Global root type and the fixed global address ID
				// as the owning object.
				return WikiPage.ShowWikiLink(RootObjectTypes.Global, Address.GlobalAddressID);
			}
		}


		[DefaultValue(60)]
		public int LaborSchedUserDfltTimeSpan
		{
			get { return mLaborSchedUserDfltTimeSpan; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mLaborSchedUserDfltTimeSpan != value)
				{
					mLaborSchedUserDfltTimeSpan = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue(60)]
		public int TravelDfltTimeSpan
		{
			get { return mTravelDfltTimeSpan; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mTravelDfltTimeSpan != value)
				{
					mTravelDfltTimeSpan = value;
					MarkDirty();
				}
			}
		}
		[DefaultValue(false)]
		public bool SMTPRetry
		{
			get { return mSMTPRetry; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mSMTPRetry != value)
				{
					mSMTPRetry = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// List of hidden controls, this is a list in the form of form function names.
		/// The function name is anything until a . or : i.e.
		/// - For form functions it is like FormInternal.Name
		/// - for Enum functions it is like EnumNameColumn.Name
		/// etc..
		/// Anything tagged in this list will be removed from the screen
		/// </summary>
		public List<string> HiddenControls
		{
			get
			{
				// Created lazily, so callers never see null, even on an instance that was never
				// fetched.
				if (mHiddenControls == null)
					mHiddenControls = new List<string>();

				return mHiddenControls;
			}
		}
		/// <summary>
		/// Add hidden control (form function )to hidden control list 
		/// </summary>
		/// <param name="sControl"></param>
		[Browsable(false)]
		public void AddHiddenControl(string sControl)
		{
			// Duplicates are ignored. Unlike the property setters, this does not consult
			// bReadOnly. An entry that contains a comma comes back as several entries after a
			// reload, because DataPortal_Fetch splits the stored string on commas.
			if (!HiddenControls.Contains(sControl))
			{
				HiddenControls.Add(sControl);
				MarkDirty();
			}
		}
		/// <summary>
		/// Remove a hidden control (form function) from hidden control list
		/// </summary>
		/// <param name="sControl"></param>
		[Browsable(false)]
		public void RemoveHiddenControl(string sControl)
		{
			// Removes only the first occurrence; MarkDirty runs only when the entry was present.
			if (HiddenControls.Contains(sControl))
			{
				HiddenControls.Remove(sControl);
				MarkDirty();
			}
		}

		[DefaultValue("Please sign below")]
		public string SignatureTitle
		{
			get { return mSignatureTitle; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mSignatureTitle != value)
				{
					mSignatureTitle = value;
					MarkDirty();
				}
			}
		}


		[DefaultValue("By signing below you agree to terms for service provided")]
		public string SignatureHeader
		{
			get { return mSignatureHeader; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mSignatureHeader != value)
				{
					mSignatureHeader = value;
					MarkDirty();
				}
			}
		}


		[DefaultValue("")]
		public string SignatureFooter
		{
			get { return mSignatureFooter; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mSignatureFooter != value)
				{
					mSignatureFooter = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Real local times are stored...the date applied will be today's date but beware the time of day!! Keep this in mind when displaying it...or use it...
		/// </summary>
		public String SchedUserNonTodayStartTime
		{
			get
			{
				// Formats with the short time pattern, so only the time of day shows and the
				// stored date is hidden.
				mSchedUserNonTodayStartTime.FormatString = "t";
				return mSchedUserNonTodayStartTime.Text;
			}
			set
			{
				if (bReadOnly)
				{ ThrowSetError(); return; }
				// Parses the text into a fresh SmartDate and compares it to the current value with
				// SmartDateEquals; only a differing value is applied.
				SmartDate dte = new SmartDate();
				dte.Text = value;
				// On change, a non-empty time is moved onto today's date: entering "8:30 AM"
				// stores today at 08:30:00. Empty text stays an empty SmartDate.
				if (!AyaBizUtils.SmartDateEquals(mSchedUserNonTodayStartTime, dte))
				{
					//don't just apply the time, apply time to today as the day...
					if (!dte.IsEmpty)
						dte.Date = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, dte.Date.Hour, dte.Date.Minute, dte.Date.Second);
					mSchedUserNonTodayStartTime = dte;
					MarkDirty();
				}
			}
		}

		[DefaultValue(true)]
		public bool MainGridAutoRefresh
		{
			get { return mMainGridAutoRefresh; }
			set
			{
				if (bReadOnly == true)
				{ ThrowSetError(); return; }
				if (mMainGridAutoRefresh != value)
				{
					mMainGridAutoRefresh = value;
					MarkDirty();
				}
			}
		}

		#endregion

		#region Utility methods
		/// <summary>
		/// Builds a SecurityException from the localized "not authorized to change" text filled
		/// with the localized object name.
		/// </summary>
		void ThrowSetError()
		{ throw new SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"), LocalizedTextTable.GetLocalizedTextDirect("O.Global"))); ; }
		public override string ToString()
		{
			return "Global";
		}
		#endregion

		#region Framework Overrides
		/// <summary>
		/// Any two instances compare equal, consistent with the single-row rule, and GetHashCode
		/// returns one constant so hashing agrees with this equality.
		/// </summary>
		public override bool Equals(object obj)
		{

			return true;	//returns a match every time
		}


		public override int GetHashCode()
		{
			return "Global".GetHashCode();
		}
		#endregion

		#region Factory Methods
		//private constructor so factory methods are guaranteed
		//GarroNex asserts that there is a Global record and it's readonly, that there is always one and only one and thus
		//the GetItem means get the global, not give me an item list
		/// <summary>
		/// Returns the current Global record
		/// </summary>
		/// <returns></returns>
		public static Global GetItem()
		{
			// Lite installs and administrators skip the license check. For everyone else, the
			// fetch is refused while the active scheduleable user count exceeds the licensed
			// count, for example 6 active against 5 licensed.
			if (!AyaBizUtils.Lite && !User.IsAdmin)
			{
				//if not admin and not lite then check to see if there's a license violation
				//if there is one then everyone other than the administrator is suspended until that is resolved
				if (ScheduleableUserCountFetcher.GetItem() > AyaBizUtils.GlobalX.ScheduleableUsers)
				{
					// The count fetcher is called again to fill in the message, so the number
					// shown is re-read at the moment of throwing.
					throw new SecurityException("\r\nLICENSE VIOLATION\r\n\r\n" +
			"GarroNex has detected an attempt to circumvent GarroNex licensing.\r\n\r\n" +
			"This database is licensed for " + AyaBizUtils.GlobalX.ScheduleableUsers.ToString() + " scheduleable users\r\n" +
			"Currently there are " + ScheduleableUserCountFetcher.GetItem().ToString() + " scheduleable users active.\r\n\r\n" +
			"All GarroNex accounts other than Manager have been suspended until\r\n" +
			"the extra scheduleable users that are not licensed are\r\n" +
			"set inactive, removed or changed to non-scheduleable users\r\n" +
			"to bring this database back into license compliance.\r\n\r\n" +
			"Directly editing the GarroNex database can lead to lost or damaged data\r\n" +
			"Please ensure no one tampers with the GarroNex database in future.\r\n\r\n" +
			"** License violations are logged for the protection of the licensee and licensor **");
				}
			}
			// Criteria carries no data, since there is only the one row to fetch.
			return (Global)
				   DataPortal.Fetch(new Criteria());
		}

		#endregion//Factory Methods

		#region Factory support methods
		/// <summary>
		/// Internal fetch bypasses security and is used by UserGroup, PartGroup, and Invoice to do checks for group/invoice status
		/// </summary>
		/// <returns></returns>
		[Browsable(false)]
		internal static Global GetItemInternally()
		{
			// Same fetch as GetItem but without the license check, so internal callers still work
			// while non-admin users are locked out.
			return (Global)
				   DataPortal.Fetch(new Criteria());
		}

		/// <summary>
		/// Optimistic concurrency check: reads the single aGlobal row's modified stamp and
		/// modifier, and compares the stamp with the in-memory one converted to UTC.
		/// </summary>
		private static void CheckSafeToUpdate(DateTime LastUpdated)
		{
			DBCommandWrapper dbc = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aModified, aModifier FROM aGlobal;");
			SafeDataReader dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(dbc));
			if (dr.Read())
			{
				// DatesAreEqualish tolerates small differences, so only a real later save by
				// someone else counts as a conflict.
				if (!DBUtil.DatesAreEqualish(DBUtil.ToUTC(LastUpdated), dr.GetSmartDate("aModified").Date))
				{
					//get the user who modified this if possible
					Guid ModUserID = dr.GetGuid("aModifier");
					dr.Close();
					// Reuses the same command wrapper for the user lookup; the parameters are
					// cleared first so only @ID is bound.
					dbc.Command.Parameters.Clear();
					dbc.AddInParameter("@ID", DbType.Guid, ModUserID);
					dbc.Command.CommandText = "SELECT aFirstName, aLastName FROM aUser WHERE aID = @ID";
					dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbc));
					if (dr.Read())
					{
						string sName = dr.GetString("aFirstName") + " " + dr.GetString("aLastName");
						dr.Close();
						// The message names the person when the modifier is found in aUser;
						// otherwise the next throw uses the raw modifier ID instead.
						throw new Exception(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Global", sName));
					}
					dr.Close();
					throw new Exception(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), "Global", ModUserID.ToString()));
				}
			}
			dr.Close();
		}
		#endregion
		#region Data Access - Initialize

		//Auxilliary criteria object
		[Serializable]
		private class Criteria
		{
			public Criteria()
			{

			}
		}



		/// <summary>
		/// Loads a new Global from the data base
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			// Cleared during the load; the real read-only state is set only after all fields are
			// in place.
			bReadOnly = false;
			Criteria crit = (Criteria)Criteria;

			CSLA.Data.SafeDataReader dr = null;
			try
			{
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM aGlobal;");
				// An empty aGlobal table is a hard error, because the rest of the program assumes
				// this row exists.
				if (!dr.Read())
					DBUtil.ThrowFetchError("Global");

				mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				mCreator = dr.GetGuid("aCreator");
				mModifier = dr.GetGuid("aModifier");

				mTaxPartSaleID = dr.GetGuid("aTaxPartSaleID");
				// In Lite mode the purchase tax default is forced to empty, and DataPortal_Update
				// does the same before writing.
				if (AyaBizUtils.Lite)
					mTaxPartPurchaseID = Guid.Empty;
				else
					mTaxPartPurchaseID = dr.GetGuid("aTaxPartPurchaseID");
				mTaxRateSaleID = dr.GetGuid("aTaxRateSaleID");
				// Columns newer than the running schema are read only when the version is high
				// enough; otherwise the field keeps its initializer. For example, at version 60
				// MaxFileSizeMB stays 50.
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 45)
					mDefaultServiceTemplateID = dr.GetGuid("ADEFAULTSERVICETEMPLATEID");
				mAllowScheduleConflicts = dr.GetBoolean("AALLOWSCHEDULECONFLICTS");
				mDefaultLanguage = dr.GetString("aLanguage");

				mWorkorderClosedStatus = dr.GetGuid("aWorkorderClosedStatus");
				mWorkorderSummaryTemplate = dr.GetString("aWorkorderSummaryTemplate");
				mUseInventory = dr.GetBoolean("aUseInventory");
				// Enum values are stored as small integers; DataPortal_Update writes them back as
				// Int16 through an int cast, so the round trip keeps the numbers.
				mDefaultUnitNameDisplayFormat = (UnitNameDisplayFormats)dr.GetInt16("aUnitNameFormat");
				mDefaultScheduleableUserNameDisplayFormat = (ScheduleableUserNameDisplayFormats)dr.GetInt16("aScheduleableUserNameFormat");
				mCJKIndex = dr.GetBoolean("aCJKIndex");

				mDefaultPartDisplayFormat = (PartDisplayFormats)dr.GetInt16("aPartFormat");
				mWorkorderCloseByAge = dr.GetInt32("aWorkorderCloseByAge");
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 63)
				{
					mMaxFileSizeMB = dr.GetInt32("aMaxFileSizeMB");
				}
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 77)
				{
					mLaborSchedUserDfltTimeSpan = dr.GetInt32("aLaborSchedUserDfltTimeSpan");
					mTravelDfltTimeSpan = dr.GetInt32("aTravelDfltTimeSpan");
				}
				mUseNotification = dr.GetBoolean("aUseNotification");
				mNotifySMTPHost = dr.GetString("aNotifySMTPHost");
				mNotifySMTPAccount = dr.GetString("aNotifySMTPAccount");
				mNotifySMTPPassword = dr.GetString("aNotifySMTPPassword");
				mNotifySMTPFrom = dr.GetString("aNotifySMTPFrom");
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 98)
					mSMTPRetry = dr.GetBoolean("ASMTPRETRY");
				//This exists in 1.7.7 or better since it was not tagged correctly in previous db version (1.7.6)
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 88)
					mNotifySMTPEncryptionMethod = dr.GetString("aNotifyEncryption");
				mCoordinateStyle = (CoordinateTypes)dr.GetInt16("aCoordinateStyle");
				mDefaultLatitude = (LatitudeHemisphere)dr.GetInt16("aDefaultLatitude");
				mDefaultLongitude = (LongitudeHemisphere)dr.GetInt16("aDefaultLongitude");

				// Replaced with a fresh list on each fetch, so hidden controls added earlier on an
				// unsaved object are dropped.
				mHiddenControls = new List<string>();

				//load hidden controls
				string s = string.Empty;
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 99)
					s = dr.GetString("AFORMCUSTOM");
				// A stored "A,B" becomes the two entries A and B; a null, empty or whitespace
				// string leaves the list empty.
				if (!string.IsNullOrWhiteSpace(s))
					mHiddenControls.AddRange(s.Split(','));
				//Signatures on reports
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 103)
				{
					mSignatureTitle = dr.GetString("ASIGNATURETITLE");
					mSignatureHeader = dr.GetString("ASIGNATUREHEADER");
					mSignatureFooter = dr.GetString("ASIGNATUREFOOTER");
				}
				//SchedUser
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 108)
					mSchedUserNonTodayStartTime = DBUtil.ToLocal(dr.GetSmartDate("ASCHEDUSERNONTODAYSTARTTIME"));
				//Main grid auto refresh
				if (AyaBizUtils.GlobalX.DBSchemaVersion > 109)
					mMainGridAutoRefresh = dr.GetBoolean("AMAINGRIDAUTOREFRESH");

				// The settings reader is closed before dr is reused for the address queries.
				if (dr != null)
					dr.Close();
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=1 AND AADDRESSTYPE=2", Address.GlobalAddressID);
				// When no physical address row exists, a new Address is built for the global
				// owner, so GoToAddress is never null, and the new row is created when it is
				// saved.
				if (!dr.Read())
				{
					mGoToAddress = Address.NewItem();
					mGoToAddress.RootObjectID = Address.GlobalAddressID;
					mGoToAddress.RootObjectType = RootObjectTypes.Global;
					mGoToAddress.AddressType = AddressTypes.Physical;
				}
				else
				{
					mGoToAddress = Address.GetItem(dr);
				}
				if (dr != null)
					dr.Close();
				// Same pattern for the postal address, which becomes MailToAddress.
				dr = DBUtil.GetReaderFromSQLString("SELECT * FROM AADDRESS WHERE aRootObjectID=@ID AND aRootObjectType=1 AND AADDRESSTYPE=1", Address.GlobalAddressID);
				if (!dr.Read())
				{
					mMailToAddress = Address.NewItem();
					mMailToAddress.RootObjectID = Address.GlobalAddressID;
					mMailToAddress.RootObjectType = RootObjectTypes.Global;
					mMailToAddress.AddressType = AddressTypes.Postal;
				}
				else
				{
					mMailToAddress = Address.GetItem(dr);
				}
				//Set the various number start seed values from the database
				object ret = DBUtil.GetScalarFromSQLString("SELECT MAX(aServiceNumber) FROM aWorkorderService");
				// MAX over an empty table gives DBNull, which becomes 0. The unboxing cast then
				// needs the scalar to arrive as a boxed Int32.
				if (ret == null || ret == DBNull.Value)
					ret = 0;
				mWorkorderServiceStartSeed = (int)ret;

				ret = DBUtil.GetScalarFromSQLString("SELECT MAX(aQuoteNumber) FROM aWorkorderQuote");
				if (ret == null || ret == DBNull.Value)
					ret = 0;
				mQuoteNumberStartSeed = (int)ret;

				ret = DBUtil.GetScalarFromSQLString("SELECT MAX(aPONumber) FROM aPurchaseOrder");
				if (ret == null || ret == DBNull.Value)
					ret = 0;
				mPurchaseOrderStartSeed = (int)ret;
				ret = DBUtil.GetScalarFromSQLString("SELECT MAX(AADJUSTMENTNUMBER) FROM aPartInventoryAdjustment");
				if (ret == null || ret == DBNull.Value)
					ret = 0;
				mInventoryAdjustmentStartSeed = (int)ret;

			}
			finally
			{
				// Closes whichever reader is still open, on success or when an exception leaves
				// the try.
				if (dr != null)
					dr.Close();
			}
			//Mark this object as being old
			MarkOld();
			//important: Update the bizutils user Cached copy data portal
			CSLA.Security.BusinessPrincipal principal = (CSLA.Security.BusinessPrincipal)System.Threading.Thread.CurrentPrincipal;
			// The current principal must be a BusinessPrincipal, or the cast throws. After this,
			// bReadOnly is set from the Object.Global right: anything below ReadWrite makes every
			// property setter throw.
			principal.CJKIndex = mCJKIndex;
			principal.UseNotification = mUseNotification;//this only matters for outgoing mail via notification so only applies for global object

			//Determine readonly status according to current users role
			bReadOnly = (AyaBizUtils.Right("Object.Global") < (int)SecurityLevelTypes.ReadWrite);

		}



		/// <summary>
		/// Updates the last Global in the database
		/// </summary>
		protected override void DataPortal_Update()
		{


			//Test for updates by other users before doing anything
			if (!IsNew)
				CheckSafeToUpdate(mModified.Date);

			// Checked after the concurrency test; this object cannot be deleted, only updated.
			if (IsDeleted)
				throw new ApplicationException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Object.NotDeleteable"), LocalizedTextTable.GetLocalizedTextDirect("O.Global")));

			// One timestamp serves both the stored aModified, written as UTC, and the in-memory
			// mModified after commit, so the next CheckSafeToUpdate matches.
			DateTime SavedDate = DBUtil.CurrentWorkingDateTime;
			// The UPDATE has no WHERE clause and relies on aGlobal holding exactly one row.
			DBCommandWrapper dbCommandWrapper = null;
			//Always update this
			dbCommandWrapper = DBUtil.GetCommandFromSQL("UPDATE aGlobal SET aTaxPartSaleID=@TaxPartSaleID, aTaxRateSaleID=@TaxRateSaleID,aTaxPartPurchaseID=@TaxPartPurchaseID, ADEFAULTSERVICETEMPLATEID=@ADEFAULTSERVICETEMPLATEID, aMaxFileSizeMB=@MaxFileSizeMB, aLaborSchedUserDfltTimeSpan=@LaborSchedUserDfltTimeSpan, aTravelDfltTimeSpan=@TravelDfltTimeSpan, AALLOWSCHEDULECONFLICTS=@AllowScheduleConflicts, aLanguage=@DefaultLanguage, aWorkorderClosedStatus=@WorkorderClosedStatus, aWorkorderSummaryTemplate=@WorkorderSummaryTemplate, aModifier=@CurrentUserID, aUseInventory=@UseInventory, aUnitNameFormat=@DefaultUnitNameDisplayFormat, aScheduleableUserNameFormat=@DefaultScheduleableUserNameDisplayFormat, aWorkorderCloseByAge=@WorkorderCloseByAge,aUseNotification=@UseNotification, aNotifySMTPHost=@NotifySMTPHost, aNotifySMTPAccount=@NotifySMTPAccount, aNotifySMTPPassword=@NotifySMTPPassword,aNotifySMTPFrom=@NotifySMTPFrom, aNotifyEncryption=@NOTIFYENCRYPTION, ASMTPRETRY=@SMTPRETRY, AFORMCUSTOM=@FORMCUSTOM, aCJKIndex=@CJKIndex,aPartFormat=@PartFormat,aCoordinateStyle=@CoordinateStyle, ASIGNATURETITLE=@SIGNATURETITLE, ASIGNATUREHEADER=@SIGNATUREHEADER, ASIGNATUREFOOTER=@SIGNATUREFOOTER, ASCHEDUSERNONTODAYSTARTTIME=@SCHEDUSERNONTODAYSTARTTIME, AMAINGRIDAUTOREFRESH=@MAINGRIDAUTOREFRESH, aDefaultLatitude=@DefaultLatitude, aDefaultLongitude=@DefaultLongitude, aModified=@Modified;");
			dbCommandWrapper.AddInParameter("@CurrentUserID", DbType.Guid, base.CurrentUserID);//we're in the Global object so no need to check null current user
			dbCommandWrapper.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(SavedDate));
			dbCommandWrapper.AddInParameter("@TaxPartSaleID", DbType.Guid, mTaxPartSaleID);
			// Keeps Lite databases free of a purchase tax default, matching what DataPortal_Fetch
			// loads.
			if (AyaBizUtils.Lite)
				mTaxPartPurchaseID = Guid.Empty;
			dbCommandWrapper.AddInParameter("@TaxPartPurchaseID", DbType.Guid, mTaxPartPurchaseID);
			dbCommandWrapper.AddInParameter("@TaxRateSaleID", DbType.Guid, mTaxRateSaleID);
			dbCommandWrapper.AddInParameter("@ADEFAULTSERVICETEMPLATEID", DbType.Guid, mDefaultServiceTemplateID);
			dbCommandWrapper.AddInParameter("@AllowScheduleConflicts", DbType.Boolean, mAllowScheduleConflicts);
			dbCommandWrapper.AddInParameter("@DefaultLanguage", DbType.String, mDefaultLanguage);
			dbCommandWrapper.AddInParameter("@WorkorderClosedStatus", DbType.Guid, mWorkorderClosedStatus);
			dbCommandWrapper.AddInParameter("@WorkorderSummaryTemplate", DbType.String, mWorkorderSummaryTemplate);
			dbCommandWrapper.AddInParameter("@UseInventory", DbType.Boolean, mUseInventory);
			dbCommandWrapper.AddInParameter("@DefaultUnitNameDisplayFormat", DbType.Int16, (int)mDefaultUnitNameDisplayFormat);
			dbCommandWrapper.AddInParameter("@DefaultScheduleableUserNameDisplayFormat", DbType.Int16, (int)mDefaultScheduleableUserNameDisplayFormat);
			dbCommandWrapper.AddInParameter("@CJKIndex", DbType.Boolean, mCJKIndex);
			dbCommandWrapper.AddInParameter("@PartFormat", DbType.Int16, (int)mDefaultPartDisplayFormat);
			dbCommandWrapper.AddInParameter("@WorkorderCloseByAge", DbType.Int32, mWorkorderCloseByAge);
			dbCommandWrapper.AddInParameter("@UseNotification", DbType.Boolean, mUseNotification);
			dbCommandWrapper.AddInParameter("@NotifySMTPHost", DbType.String, mNotifySMTPHost);
			dbCommandWrapper.AddInParameter("@NotifySMTPAccount", DbType.String, mNotifySMTPAccount);
			dbCommandWrapper.AddInParameter("@NotifySMTPPassword", DbType.String, mNotifySMTPPassword);
			dbCommandWrapper.AddInParameter("@NotifySMTPFrom", DbType.String, mNotifySMTPFrom);
			dbCommandWrapper.AddInParameter("@NOTIFYENCRYPTION", DbType.String, mNotifySMTPEncryptionMethod);
			dbCommandWrapper.AddInParameter("@SMTPRETRY", DbType.Boolean, mSMTPRetry);

			// Joins the entries with commas and trims the trailing one: A and B give "A,B,", which
			// becomes "A,B". An empty list gives "".
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			foreach (string s in mHiddenControls)
			{
				sb.Append(s);
				sb.Append(",");
			}
			if (sb.Length > 0)
				sb.Length = sb.Length - 1;
			dbCommandWrapper.AddInParameter("@FORMCUSTOM", DbType.String, sb.ToString());
			dbCommandWrapper.AddInParameter("@CoordinateStyle", DbType.Int16, (int)mCoordinateStyle);
			dbCommandWrapper.AddInParameter("@DefaultLatitude", DbType.Int16, (int)mDefaultLatitude);
			dbCommandWrapper.AddInParameter("@DefaultLongitude", DbType.Int16, (int)mDefaultLongitude);
			dbCommandWrapper.AddInParameter("@MaxFileSizeMB", DbType.Int32, mMaxFileSizeMB);
			dbCommandWrapper.AddInParameter("@LaborSchedUserDfltTimeSpan", DbType.Int32, mLaborSchedUserDfltTimeSpan);
			dbCommandWrapper.AddInParameter("@TravelDfltTimeSpan", DbType.Int32, mTravelDfltTimeSpan);
			dbCommandWrapper.AddInParameter("@SIGNATURETITLE", DbType.String, mSignatureTitle);
			dbCommandWrapper.AddInParameter("@SIGNATUREHEADER", DbType.String, mSignatureHeader);
			dbCommandWrapper.AddInParameter("@SIGNATUREFOOTER", DbType.String, mSignatureFooter);
			// The time is converted to UTC; DBValue lets an empty time be stored as a database
			// null.
			dbCommandWrapper.AddInParameter("@SCHEDUSERNONTODAYSTARTTIME", DbType.DateTime, DBUtil.ToUTC(mSchedUserNonTodayStartTime).DBValue);
			dbCommandWrapper.AddInParameter("@MAINGRIDAUTOREFRESH", DbType.Boolean, mMainGridAutoRefresh);



			using (System.Data.IDbConnection cn = DBUtil.DB.GetConnection())
			{
				cn.Open();
				// Both addresses and the settings row share this transaction, so either all three
				// writes commit or none do.
				IDbTransaction myTransaction = cn.BeginTransaction();

				try
				{
					mGoToAddress.Update(RootObjectTypes.Global, Address.GlobalAddressID, AddressTypes.Physical, myTransaction);
					mMailToAddress.Update(RootObjectTypes.Global, Address.GlobalAddressID, AddressTypes.Postal, myTransaction);
					DBUtil.DB.ExecuteNonQuery(dbCommandWrapper, myTransaction);
					// Marks the object old before the commit inside the try, so a commit failure
					// still reaches the rollback.
					MarkOld();
					myTransaction.Commit();

				}
				catch
				{
					// After rollback the exception is rethrown, and mModified keeps its old stamp,
					// so a retry compares against the row as it was.
					myTransaction.Rollback();
					throw;

				}
				finally
				{
					cn.Close();
				}

				// Reached only after a successful commit; the principal's cached flags are
				// refreshed to match the saved values.
				mModified.Date = SavedDate;
				CSLA.Security.BusinessPrincipal principal = (CSLA.Security.BusinessPrincipal)System.Threading.Thread.CurrentPrincipal;
				principal.CJKIndex = mCJKIndex;
				principal.UseNotification = mUseNotification;//this only matters for outgoing mail via notification so only applies for global object

			}

			//bit of a hack to update these here but it works
			//update number seed ints if seed has changed
			if (mUpdateWorkorderServiceStartSeed)
				WorkorderService.SetVisibleIDNumber(mWorkorderServiceStartSeed);
			// Seeds are pushed after the transaction has committed, only for those whose setter
			// raised a flag; a failure here leaves the settings row already saved.
			if (mUpdateQuoteNumberStartSeed)
				WorkorderQuote.SetVisibleIDNumber(mQuoteNumberStartSeed);
			if (mUpdatePurchaseOrderStartSeed)
				PurchaseOrder.SetVisibleIDNumber(mPurchaseOrderStartSeed);
			if (mUpdateInventoryAdjustmentStartSeed)
				PartInventoryAdjustment.SetVisibleIDNumber(mInventoryAdjustmentStartSeed);
			// Resets the data portal's cache so later reads see the newly saved settings.
			DBManager.ResetCacheInDataPortal.Reset();
		}

		#endregion//Data Access


		#region Validation Rules
		//This assures that any changes of a child object get saved to db
		[Browsable(false)]
		public override bool IsValid
		{
			get
			{
				// Folds in both addresses, so an invalid address blocks saving the whole object.
				return (base.IsValid && mGoToAddress.IsValid && mMailToAddress.IsValid);
			}
		}

		[Browsable(false)]
		public override bool IsDirty
		{
			get
			{
				// An edit to either address alone makes the whole object dirty, so saving it
				// writes the address changes too.
				return (base.IsDirty || mGoToAddress.IsDirty || mMailToAddress.IsDirty);
			}
		}
		#endregion


	}//eoc
}//eons
