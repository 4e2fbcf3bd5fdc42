using System;
using CSLA;
using CSLA.Data;
using System.Threading;
using System.Text;
using System.Security;
using System.Security.Cryptography;
using System.Data;
using System.ComponentModel;
using AyaBizUtils=GARRATO.GarroNex.BLL.AyaBizUtils;

namespace GARRATO.GarroNex.BLL
{
	///<summary>User business objects</summary>
	[Serializable()]
		public class User : BusinessBase
	{
		#region Enums, Private Variables and Constructors

		bool bReadOnly=false;
		private Guid mID;
		private SmartDate mCreated;
		private SmartDate mModified;
		private bool mActive;
		private Guid mCreator = Guid.Empty;
		private Guid mModifier = Guid.Empty;
		private string mFirstName;
		private string mLastName;
		private string mInitials;
		private AssignedDocs mDocs;
		private UserTypes mUserType;
		private Guid mDispatchZoneID;
		private string mEmployeeNumber = "";
		private string mNotes = "";
		private string mEmailAddress = "";
		private string mPhone1 = "";
		private string mPhone2 = "";
		private string mPageAddress = "";
		private int mPageMaxText;
		private string mDefaultLanguage = "English";
		private Guid mVendorID;
		private Guid mRegionID;
		private UserCertificationAssignments mUserCertification;
		private UserSkillAssignments mUserSkill;
		private bool mSubContractor;
		private string mtempPassword="";
		private string mtempLogin="";
		private string mPassword="";
		private string mLogin="";
		private Guid mMemberOfGroup;
		private Guid mDefaultWarehouseID;
		private Guid mDefaultServiceTemplateID;
		private bool mFetching;
		private bool wasActive;
		private bool wasScheduleableUser;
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
		private int mScheduleBackColor=0;
		private string mLastView="";
		private Guid mClientID;
		private Guid mHeadOfficeID;
		private Guid mLastSchedGroupID;
		private SmartDate mLastSchedStartDate;
		private SmartDate mLastSchedStopDate;
		private int mLastSchedView;
		private Nullable<decimal> mTimeZoneOffset;
		private int mMainGridLastRowCount;
		private bool mScheduleLastViewOpenOnly;
		private string mScheduleLastGraphicalPrintSettings;
		internal bool mCheckFollowUps;
		private Nullable<bool> bCanWiki;

		private User()
		{
			bReadOnly=false;
			//set defaults

			mID = Guid.NewGuid();
			mActive = true;
			mUserType = 0;

			FirstName = "";
			Initials = "";
			LastName = "";
			mtempPassword="";
			mtempLogin="";
			mPassword="";
			mLogin="";
			mUserCertification = UserCertificationAssignments.NewItems();
			mUserSkill = UserSkillAssignments.NewItems();
			mRegionID = Region.DefaultRegionID;
			mDefaultWarehouseID = PartWarehouse.DefaultWarehouseID;
			mLastSchedGroupID=ScheduleableUserGroup.AllUsersGroupID;
			this.mCreated = new SmartDate(DBUtil.CurrentWorkingDateTime);
			this.mModified = new SmartDate();
			this.mCreator = Guid.Empty;
			this.mModifier = Guid.Empty;
			this.mDocs = AssignedDocs.NewItems();
			mScheduleBackColor=0;

			MemberOfGroup = Guid.NewGuid();
			MemberOfGroup = Guid.Empty;

			base.BrokenRules.Assert("PasswordRequired", "Error.Object.RequiredFieldEmpty,User.Label.Password", "Password", true);
			base.BrokenRules.Assert("LoginRequired", "Error.Object.RequiredFieldEmpty,User.Label.Login", "Login", true);
			mUserType = UserTypes.NonSchedulable;
			//set global culture defaults

			mDefaultLanguage = AyaBizUtils.GlobalSettings.DefaultLanguage;
		
			mTimeZoneOffset=null;
            mLastSchedStartDate=new SmartDate();
			mLastSchedStopDate=new SmartDate();
			mLastSchedView=0;

			mMainGridLastRowCount=100;
			mScheduleLastViewOpenOnly=true;
			mScheduleLastGraphicalPrintSettings="";
		}

		private void SetHashes()
		{
			//set hashes
			SHA256Managed sha256 = new SHA256Managed();
			UTF8Encoding utf8 = new UTF8Encoding();
			mLogin=BitConverter.ToString(sha256.ComputeHash(utf8.GetBytes(mtempLogin))).Replace("-","");
			mPassword=BitConverter.ToString(sha256.ComputeHash(utf8.GetBytes(mtempLogin+mtempPassword))).Replace("-","");
		}

		#endregion
		#region Properties
		public string Login
		{
			set
			{
				if(!mFetching && bReadOnly){ThrowSetError();return;}
				if(mtempLogin!=value)
				{
					mtempLogin = value;
					base.BrokenRules.Assert("LoginRequired", "Error.Object.RequiredFieldEmpty,User.Label.Login", "Login", (value.Length == 0));
					MarkDirty();
					//set hashes
					SetHashes();
				}
			}
		}
		//
		///<summary>Set user password</summary>
		public string Password
		{
			set{
				if(!mFetching && bReadOnly){ThrowSetError();return;}
				if(mtempPassword!=value)
				{
					mtempPassword = value;
					base.BrokenRules.Assert("PasswordRequired", "Error.Object.RequiredFieldEmpty,User.Label.Password", "Password", (value.Length == 0));
					base.BrokenRules.Assert("LoginRequired", "Error.Object.RequiredFieldEmpty,User.Label.Login", "Login", (mtempLogin.Length == 0));
					MarkDirty();
					//set hashes
					SetHashes();
				}
			}
		}

		
		/// <summary>
		/// Gets or sets DefaultLanguage
		/// <para>Property value must not be empty</para>
		/// </summary>
		public string DefaultLanguage
		{
			get {return mDefaultLanguage;}
			set 
			{
				if(!mFetching && bReadOnly){ThrowSetError();return;}
				if(mDefaultLanguage != value)
				{
					mDefaultLanguage = value;
					base.BrokenRules.Assert("DefaultLanguageRequired", "Error.Object.RequiredFieldEmpty,Common.Label.DefaultLanguage", "DefaultLanguage", (value.Length == 0));					MarkDirty();
				}
			}
		}


		/// <summary>
		/// Gets or sets DefaultServiceTemplateID
		/// </summary>
		public Guid DefaultServiceTemplateID
		{
			get{ return mDefaultServiceTemplateID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mDefaultServiceTemplateID != value)
				{
					mDefaultServiceTemplateID = value;
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets UserType
		/// </summary>
		[TypeConverter(typeof(EnumDescConverter))]
		public UserTypes UserType
		{
			get{ return mUserType;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mUserType != value)
				{

					//make sure this user is not scheduled in open workorders if demoting
					base.BrokenRules.Assert("UserType", "User.Label.MustBeScheduleable", "UserType", (mUserType==UserTypes.Schedulable && ScheduledUserCount(mID,false)>0));
					mUserType = value;
					base.BrokenRules.Assert("UserTypeInvalid", "Error.Object.FieldValueNotBetween,User.Label.UserType,1,7", "UserType", (int)(value)<1 || (int)(value)>6);
				
					//Make sure it is legal for not exceeding licensed users
					bool OOL=OutOfLicenses;
					base.BrokenRules.Assert("ActiveLicense","Error.Security.UserCapacity", "Active", OOL);
					base.BrokenRules.Assert("UserTypeLicense","Error.Security.UserCapacity", "UserType", OOL);

					//and it must be associated with a client or a head office

base.BrokenRules.Assert("ClientIDInvalid","Error.Object.RequiredFieldEmpty,O.Client", "ClientID",(mUserType==UserTypes.Client && mClientID==Guid.Empty));
base.BrokenRules.Assert("HeadOfficeIDInvalid","Error.Object.RequiredFieldEmpty,O.HeadOffice", "HeadOfficeID",(mUserType==UserTypes.HeadOffice && mHeadOfficeID==Guid.Empty));

					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets or sets Active
		/// </summary>
		public bool Active
		{
			get{ return mActive;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mActive != value)
				{
					if(mActive=!base.IsNew)
						mCheckFollowUps=true;
					mActive = value;
					
					bool OOL=OutOfLicenses;
					base.BrokenRules.Assert("ActiveLicense","Error.Security.UserCapacity", "Active", OOL);
					base.BrokenRules.Assert("UserTypeLicense","Error.Security.UserCapacity", "UserType", OOL);
					
					//scheduled workorders are needed for this user then abort we cannot deactivate

					base.BrokenRules.Assert("Scheduled",
						"User.Label.MustBeActive", "Active",
						 (value==false && ScheduledUserCount(mID,true)>0));

					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets or sets ClientID
		/// </summary>
		public Guid ClientID
		{
			get{ return mClientID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mClientID != value)
				{
					mClientID = value;
					base.BrokenRules.Assert("ClientIDInvalid","Error.Object.RequiredFieldEmpty,O.Client", "ClientID",(mUserType==UserTypes.Client && mClientID==Guid.Empty));
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets HeadOfficeID
		/// </summary>
		public Guid HeadOfficeID
		{
			get{ return mHeadOfficeID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mHeadOfficeID != value)
				{
					mHeadOfficeID = value;
					base.BrokenRules.Assert("HeadOfficeIDInvalid","Error.Object.RequiredFieldEmpty,O.HeadOffice", "HeadOfficeID",(mUserType==UserTypes.HeadOffice && mHeadOfficeID==Guid.Empty));
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets MemberOfGroup
		/// </summary>
		public Guid MemberOfGroup
		{
			get{ return mMemberOfGroup;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mMemberOfGroup != value)
				{
					mMemberOfGroup = value;
				
					base.BrokenRules.Assert("SecurityGroupInvalid", "Error.Object.RequiredFieldEmpty,O.SecurityGroup", "MemberOfGroup", (value==Guid.Empty));

					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets Date this object was created (stored as local time)
		/// </summary>
		public string Created
		{
			get{return mCreated.ToString();}
		}
		/// <summary>
		/// Gets Date this object was last modified (stored as local time)
		/// </summary>
		public string Modified
		{
			get{return mModified.ToString();}
		}
		/// <summary>
		/// Gets ID of the user who created this object
		/// </summary>
		public Guid Creator
		{
			get{return mCreator;}
		}
		/// <summary>
		/// Gets ID of the user who last modified this object
		/// </summary>
		public Guid Modifier
		{
			get{return mModifier;}
		}
		/// <summary>
		/// Gets the unique object identifier
		/// </summary>
		public Guid ID
		{
			get{ return mID;}
		}

		/// <summary>
		/// Gets or sets FirstName
		/// <para>Property value must not be empty</para>
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string FirstName
		{
			get{ return mFirstName;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mFirstName != value)
				{
					mFirstName = value;
					base.BrokenRules.Assert("FirstNameRequired", "Error.Object.RequiredFieldEmpty,User.Label.FirstName", "FirstName", (value.Length == 0));					base.BrokenRules.Assert("FirstNameLength", "Error.Object.FieldLengthExceeded255,User.Label.FirstName", "FirstName", (value.Length > 255));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Last
		/// <para>Property value must not be empty</para>
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string LastName
		{
			get{ return mLastName;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mLastName != value)
				{
					mLastName = value;
					base.BrokenRules.Assert("LastNameRequired", "Error.Object.RequiredFieldEmpty,User.Label.LastName", "LastName", (value.Length == 0));					base.BrokenRules.Assert("LastNameLength", "Error.Object.FieldLengthExceeded255,User.Label.LastName", "LastName", (value.Length > 255));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Initials
		/// <para>Property value must not be empty</para>
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string Initials
		{
			get{ return mInitials;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mInitials != value)
				{
					mInitials = value;
					base.BrokenRules.Assert("InitialsRequired", "Error.Object.RequiredFieldEmpty,User.Label.Initials", "Initials", (value.Length == 0));					base.BrokenRules.Assert("InitialsLength", "Error.Object.FieldLengthExceeded255,User.Label.Initials", "Initials", (value.Length > 255));					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets or sets EmployeeNumber
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string EmployeeNumber
		{
			get{ return mEmployeeNumber;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mEmployeeNumber != value)
				{
					mEmployeeNumber = value;
					base.BrokenRules.Assert("EmployeeNumberLength", "Error.Object.FieldLengthExceeded255,User.Label.EmployeeNumber", "EmployeeNumber", (value.Length > 255));					MarkDirty();
				}}
		}

		
		/// <summary>
		/// Gets or sets PageAddress
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string PageAddress
		{
			get{ return mPageAddress;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mPageAddress != value)
				{
					mPageAddress = value;
					base.BrokenRules.Assert("PageAddressLength", "Error.Object.FieldLengthExceeded255,User.Label.PageAddress", "PageAddress", (value.Length > 255));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets PageMaxText
		/// </summary>
		public int PageMaxText
		{
			get{ return mPageMaxText;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mPageMaxText != value)
				{
					mPageMaxText = value;
					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets or sets Phone1
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string Phone1
		{
			get{ return mPhone1;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mPhone1 != value)
				{
					mPhone1 = value;
					base.BrokenRules.Assert("Phone1Length", "Error.Object.FieldLengthExceeded255,User.Label.Phone1", "Phone1", (value.Length > 255));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Phone2
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string Phone2
		{
			get{ return mPhone2;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mPhone2 != value)
				{
					mPhone2 = value;
					base.BrokenRules.Assert("Phone2Length", "Error.Object.FieldLengthExceeded255,User.Label.Phone2", "Phone2", (value.Length > 255));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets EmailAddress
		/// <para>Property value must be less than 255 characters</para>
		/// </summary>
		public string EmailAddress
		{
			get{ return mEmailAddress;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mEmailAddress != value)
				{
					mEmailAddress = value;
					base.BrokenRules.Assert("EmailAddressLength", "Error.Object.FieldLengthExceeded255,User.Label.EmailAddress", "EmailAddress", (value.Length > 255));					MarkDirty();
				}}
		}


		/// <summary>
		/// Gets current users certification list
		/// </summary>
		public UserCertificationAssignments UserCertifications
		{
			get{ 
				if(mID==AdministratorID || IsGenerator) return null;
				return mUserCertification;
			}
		}

		/// <summary>
		/// Gets current users skill list
		/// </summary>
		public UserSkillAssignments UserSkills
		{
			get{ 
				if(mID==AdministratorID || IsGenerator) return null;
				return mUserSkill;
			}
		}

		/// <summary>
		/// Gets or sets Notes
		/// </summary>
		public string Notes
		{
			get{ return mNotes;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mNotes != value)
				{
					mNotes = value;
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets VendorID
		/// </summary>
		public Guid VendorID
		{
			get{ return mVendorID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mVendorID != value)
				{
					mVendorID = value;
					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets reference collection to linked document objects
		/// </summary>
		public AssignedDocs Docs
		{
			get{ 
				if(mID==AdministratorID || IsGenerator) return null;
				return mDocs;}
		}

		// Region-------------------------
		/// <summary>
		/// Gets or sets Region
		/// <para>Property value must not be empty</para>
		/// </summary>
		public Guid RegionID
		{
			get{ return mRegionID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mRegionID != value)
				{
					mRegionID = value;
					base.BrokenRules.Assert("RegionIDInvalid", "Error.Object.RequiredFieldEmpty,O.Region", "RegionID", (value==Guid.Empty));
					MarkDirty();
				}
			}
		}

		// DispatchZone-------------------------
		/// <summary>
		/// Gets or sets DispatchZone
		/// </summary>
		public Guid DispatchZoneID
		{
			get{ return mDispatchZoneID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mDispatchZoneID != value)
				{
					mDispatchZoneID = value;
					MarkDirty();
				}}
		}



		/// <summary>
		/// Gets or sets SubContractor
		/// </summary>
		public bool SubContractor
		{
			get{ return mSubContractor;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mSubContractor != value)
				{
					mSubContractor = value;
					MarkDirty();
				}}
		}

		// Warehouse-------------------------
		/// <summary>
		/// Gets or sets DefaultWarehouseID
		/// <para>Property value must not be empty if UserType==UserTypes.Schedulable</para>
		/// </summary>
		public Guid DefaultWarehouseID
		{
			get{ return mDefaultWarehouseID;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mDefaultWarehouseID != value)
				{
					mDefaultWarehouseID = value;
					base.BrokenRules.Assert("DefaultWarehouseIDInvalid", "Error.Object.RequiredFieldEmpty,O.PartWarehouse", "DefaultWarehouseID", (value==Guid.Empty && mUserType==UserTypes.Schedulable));
					MarkDirty();
				}}
		}


		/// <summary>
		/// Gets or sets Custom1
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom1
		{
			get{ return mCustom1;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom1 != value)
				{
					mCustom1 = value;
					base.BrokenRules.Assert("Custom1Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom1", "Custom1", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom2
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom2
		{
			get{ return mCustom2;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom2 != value)
				{
					mCustom2 = value;
					base.BrokenRules.Assert("Custom2Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom2", "Custom2", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom3
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom3
		{
			get{ return mCustom3;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom3 != value)
				{
					mCustom3 = value;
					base.BrokenRules.Assert("Custom3Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom3", "Custom3", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom4
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom4
		{
			get{ return mCustom4;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom4 != value)
				{
					mCustom4 = value;
					base.BrokenRules.Assert("Custom4Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom4", "Custom4", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom5
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom5
		{
			get{ return mCustom5;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom5 != value)
				{
					mCustom5 = value;
					base.BrokenRules.Assert("Custom5Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom5", "Custom5", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom6
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom6
		{
			get{ return mCustom6;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom6 != value)
				{
					mCustom6 = value;
					base.BrokenRules.Assert("Custom6Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom6", "Custom6", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom7
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom7
		{
			get{ return mCustom7;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom7 != value)
				{
					mCustom7 = value;
					base.BrokenRules.Assert("Custom7Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom7", "Custom7", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom8
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom8
		{
			get{ return mCustom8;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom8 != value)
				{
					mCustom8 = value;
					base.BrokenRules.Assert("Custom8Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom8", "Custom8", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom9
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom9
		{
			get{ return mCustom9;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom9 != value)
				{
					mCustom9 = value;
					base.BrokenRules.Assert("Custom9Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom9", "Custom9", (value.Length > 500));					MarkDirty();
				}}
		}
		/// <summary>
		/// Gets or sets Custom0
		/// <para>Property value must be less than 500 characters</para>
		/// </summary>
		public string Custom0
		{
			get{ return mCustom0;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mCustom0 != value)
				{
					mCustom0 = value;
					base.BrokenRules.Assert("Custom0Length", "Error.Object.FieldLengthExceeded500,User.Label.Custom0", "Custom0", (value.Length > 500));					MarkDirty();
				}}
		}

		/// <summary>
		/// Gets or sets ScheduleBackColor. if 0 then it is not set
		/// </summary>
		public int ScheduleBackColor
		{
			get{ return mScheduleBackColor;}
			set {
				if(SetPropertyNotAllowed){ThrowSetError();return;}
				if(mScheduleBackColor != value)
				{
					mScheduleBackColor = value;
					MarkDirty();
				}}
		}

		public string Name(ScheduleableUserNameDisplayFormats Format)
		{
			string RegionName="";
			if(Format>=ScheduleableUserNameDisplayFormats.LastFirstRegion)
			{
				RegionName=NameFetcher.GetItem("REGION","NAME",mRegionID).RecordName;
			}
			switch(Format)
			{
				case ScheduleableUserNameDisplayFormats.LastFirst:
					return AyaBizUtils.SS("",LastName,", ")+FirstName;
				case ScheduleableUserNameDisplayFormats.FirstLast:
					return AyaBizUtils.SS("",FirstName," ")+LastName;	
				case ScheduleableUserNameDisplayFormats.Initials:
					return AyaBizUtils.SS("",Initials,"");		
				case ScheduleableUserNameDisplayFormats.EmployeeNumberFirstLast:
					return AyaBizUtils.SS("",EmployeeNumber," - ")+ AyaBizUtils.SS("",FirstName," ")+LastName;	
				case ScheduleableUserNameDisplayFormats.EmployeeNumberInitials:
					return AyaBizUtils.SS("",EmployeeNumber," - ")+ Initials;							
				case ScheduleableUserNameDisplayFormats.LastFirstRegion:
					return AyaBizUtils.SS("",LastName,", ")+FirstName+AyaBizUtils.SS(" - ",RegionName,"");
				case ScheduleableUserNameDisplayFormats.FirstLastRegion:
					return AyaBizUtils.SS("",FirstName," ")+LastName + AyaBizUtils.SS(" - ",RegionName,"");							
				case ScheduleableUserNameDisplayFormats.RegionLastFirst:
					return AyaBizUtils.SS("",RegionName," - ")+AyaBizUtils.SS("",LastName,", ")+FirstName;
				case ScheduleableUserNameDisplayFormats.RegionFirstLast:
					return AyaBizUtils.SS("",RegionName," - ")+AyaBizUtils.SS("",FirstName," ")+LastName;	
				default://error
					return "NO FORMAT SPECIFIED";
			}
		}

		/// <summary>
		/// Gets or sets the Schedule control view state for this user
		/// </summary>
		public string LastView
		{
			get{ return mLastView;}
			set
			{
				if(mLastView != value)
				{
					mLastView = value;
					base.BrokenRules.Assert("mLastView", "Error.Object.FieldLengthExceeded255,User.Label.LastView", "LastView", (value.Length > 255));					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets the Schedule control last group selection
		/// </summary>
		public Guid LastSchedGroupID
		{
			get{ return mLastSchedGroupID;}
			set
			{
				if(mLastSchedGroupID != value)
				{
					mLastSchedGroupID = value;					MarkDirty();
				}
			}
		}



		/// <summary>
		/// Gets last schedule view start date
		/// </summary>
		public SmartDate LastSchedStartDate
		{
			get{ return mLastSchedStartDate;}
			set
			{
				if(mLastSchedStartDate != value)
				{
					mLastSchedStartDate = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Gets last schedule view stop date
		/// </summary>
		public SmartDate LastSchedStopDate
		{
			get{ return mLastSchedStopDate;}
			set
			{
				if(mLastSchedStopDate != value)
				{
					mLastSchedStopDate = value;
					MarkDirty();
				}
			}
		}
		/// <summary>
		/// Gets or sets last schedule view id
		/// </summary>
		public int LastSchedView
		{
			get{ return mLastSchedView;}
			set
			{
				if(mLastSchedView != value)
				{
					mLastSchedView = value;
					MarkDirty();
				}
			}
		}

		/// <summary>
		/// Gets or sets this user's time zone offset setting. Null means not set for this user.
		/// </summary>
		public Nullable<decimal> TimeZoneOffset
		{
			get{ return mTimeZoneOffset;}
			set
			{
				if(!mFetching && bReadOnly){ThrowSetError();return;}
				if(TimeZoneOffset != value)
				{
					mTimeZoneOffset = value;
					MarkDirty();
				}
			}
		}


		/// <summary>
		/// retain the last schedule print settings for when ScheduleName='GRAPHICAL'
		/// </summary>
		public string ScheduleLastGraphicalPrintSettings{
			get{return mScheduleLastGraphicalPrintSettings;}
			set{
				if(mScheduleLastGraphicalPrintSettings!=value)
				{
					mScheduleLastGraphicalPrintSettings=value;
					MarkDirty();
				}
			}
		}




		/// <summary>
		/// Last row count for the main grid
		/// </summary>
		public int MainGridLastRowCount{
			get{return mMainGridLastRowCount;}
			set{
				if(mMainGridLastRowCount!=value)
				{
					mMainGridLastRowCount=value;
					MarkDirty();
				}
			}
		}


		/// <summary>
		/// Retain the last schedule view open setting
		/// </summary>
		public bool ScheduleLastViewOpenOnly{
			get{return mScheduleLastViewOpenOnly;}
			set{
				if(mScheduleLastViewOpenOnly!=value)
				{
					mScheduleLastViewOpenOnly=value;
					MarkDirty();
				}}}


		#endregion



		#region Business Methods

		private bool SetPropertyNotAllowed
		{
			get
			{
				//allow direct property setting for up front defaults on new objects etc.
				//all objects are fetched using this properties array access
				//so it won't be preempted even if it should
				if(mFetching){return false;}
					//these below are for security
				else if(bReadOnly ||(!mFetching && mID==AdministratorID) || (!mFetching && IsGenerator)) {return true;}				
				else {return false;}

			}
		}


		/// <summary>Gets whether this is administradtor account or not</summary>
		public bool IsAdministrator
		{
			get{ if(mID==AdministratorID) return true; return false;}
		}
		/// <summary>Gets whether the user type is utility user or not</summary>
		public bool IsGenerator
		{
			get{ if(mUserType==UserTypes.Utility) return true; return false;}
		}
		/// <summary>Gets whether the user is schedulable type user or not</summary>
		public bool IsScheduleable
		{
			get{ if(mUserType==UserTypes.Schedulable) return true; return false;}
		}

		
		//
		///<summary>returns true if out of licenses based on user type and whether this is an existing user or not,
		///ignores expired for purpose where this method is used</summary>
		private bool OutOfLicenses
		{
			get{
				if(mID==User.LiteUserID)return false;//<--lite user functions as many as you want, it allows testing on lite so don't go preventing the lite user from the usual
				if(mUserType==UserTypes.Schedulable && mActive)
				{
					if(base.IsNew || !wasActive || !wasScheduleableUser)
					{
						//get count of schedulable and preferred advanced 
						if((ScheduleableUserCountFetcher.GetItem()+1)> AyaBizUtils.GlobalX.ScheduleableUsers)
						{
							return true;;
						}
					}
				}
				return false;
			}
		}

		/// <summary>Gets whether the user is a client or head office account or not</summary>
		public bool IsClientOrHeadOfficeAccount
		{
			get{ if(UserType==UserTypes.Client || UserType==UserTypes.HeadOffice) return true; return false;}
		}			


		/// <summary>Gets whether the user is database client account or not</summary>
		public bool IsClientAccount
		{
			get{ if(UserType==UserTypes.Client) return true; return false;}
		}	
	
		/// <summary>Gets whether the user is a head office account or not</summary>
		public bool IsHeadOfficeAccount
		{
			get{ if(UserType==UserTypes.HeadOffice) return true; return false;}
		}	

		/// <summary>
		/// Gets the appropriate organization type and id if user is an organizational type
		/// </summary>
		public TypeAndID OrganizationTypeAndID
		{
			get
			{

				if(IsClientAccount)return new TypeAndID(RootObjectTypes.Client,mClientID);
				if(IsHeadOfficeAccount)return new TypeAndID(RootObjectTypes.HeadOffice,mHeadOfficeID);
				return new TypeAndID(RootObjectTypes.Nothing,Guid.Empty);
			}
		}

		/// <summary>
		/// Gets whether a wiki link should be shown for this user
		/// </summary>
		public bool CanWiki
		{
			get
			{
				if(!bCanWiki.HasValue)
					bCanWiki=WikiPage.ShowWikiLink(RootObjectTypes.User,mID);
				return bCanWiki.Value;
			}
		}

		/// <summary>
		/// Throws a security exception for an unauthorized property change
		/// </summary>
		private void ThrowSetError()
		{
			throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToChange"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));
		}


		/// <summary>
		/// Provides summary information about the object
		/// </summary>
		public override string ToString()
		{return "User" + this.mID.ToString();}


		/// <summary>
		/// Determines whether two instances represent the same User instance
		/// </summary>
		public override bool Equals(object obj)
		{
			// If the objects are not of the same type, they cannot be equal
			if(obj==null || this.GetType() != obj.GetType())
				return false;

			// Typecast the object so as to access its members
			User t = (User) obj;
			return (this.mID == t.mID);
		}

		/// <summary>
		/// Returns a hash code value for the current instance.
		/// </summary>
		public override int GetHashCode()
		{
			return("User"+this.mID.ToString()).GetHashCode();
		}
		





		#endregion

		#region Search and DontShow

		/// <summary>
		/// Search index support method
		/// </summary>
		public static SearchResult GetSearchResult(Guid ID, string[] searchTerms)
		{
			if(AyaBizUtils.Right("Object.User") < 2)
				return new SearchResult();
			SearchResult myResult = new SearchResult();
			StringBuilder sb = new StringBuilder();
			//Call database
			SafeDataReader dr=null;
			try
			{
				dr=DBUtil.GetReaderFromSQLString("SELECT aRegionID, aCreated, aModified, aCreator, aModifier, aFirstName, "
				+"aLastName, aInitials, aEmailAddress, aEmployeeNumber, "
				+"aNotes, aPhone1, aPhone2, aPageAddress, aLanguage, "
				+"aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, "
				+"aCustom6, aCustom7, aCustom8, aCustom9, aCustom0 "
				+"FROM aUser WHERE (aID = @ID)",ID);

				if(!dr.Read())return new SearchResult();
				if(!AyaBizUtils.InYourRegion(dr.GetGuid("aRegionID")))
					return new SearchResult();

				myResult.Description = dr.GetString("aLastName") + ", " + dr.GetString("aFirstName");
                sb.Append(myResult.Description);  
       			sb.Append(" ");			        
				sb.Append(dr.GetString("aInitials"));
				sb.Append(" ");
				sb.Append(dr.GetString("aEmailAddress"));
				sb.Append(" ");
				sb.Append(dr.GetString("aEmployeeNumber"));

				sb.Append(" ");
				sb.Append(dr.GetString("aNotes"));
				sb.Append(" ");
				sb.Append(dr.GetString("aPhone1"));
				sb.Append(" ");
				sb.Append(dr.GetString("aPhone2"));
				sb.Append(" ");
				sb.Append(dr.GetString("aPageAddress"));
				sb.Append(" ");
				sb.Append(dr.GetString("aLanguage"));

				sb.Append(" ");
				sb.Append(dr.GetString("aCustom0"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom1"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom2"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom3"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom4"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom5"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom6"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom7"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom8"));
				sb.Append(" ");
				sb.Append(dr.GetString("aCustom9"));

				myResult.Created = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				myResult.Modified = DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				myResult.Creator = dr.GetGuid("aCreator");
				myResult.Modifier = dr.GetGuid("aModifier");

			}
			finally
			{
				if(dr!=null)dr.Close();
			}
			//----------
			ExtractAndRank erCont = new ExtractAndRank();
			erCont.Process(sb.ToString().Trim(), searchTerms);
			myResult.Extract=erCont.Extract;
			myResult.Rank=erCont.Ranking;

			//*****************************************************************	
			//Drill up of root object valid here if ref object field provided:
			//*****************************************************************	
			myResult.AncestorRootObjectID=ID;
			myResult.AncestorRootObjectType=RootObjectTypes.User;

			return myResult;
		}
		#endregion Search
		

		#region Authorisation
		/// <summary>The unique identifier of the built-in, administrator user</summary>
		public static Guid AdministratorID
		{
			get{ return new Guid("{2ECC77FC-69E2-4A7E-B88D-BD0ECAF36AED}");}
		}
		/// <summary>The unique identifier of the built-in, Lite user</summary>
		public static Guid LiteUserID
		{
			get{ return new Guid("{0A6AF710-366D-4ca8-BBC7-FCC75F0D1BD3}");}
		}

		/// <summary>Gets whether the user is admin or not</summary>
		public static bool IsAdmin
		{
			get
			{
				CSLA.Security.BusinessPrincipal currentUser=(CSLA.Security.BusinessPrincipal)Thread.CurrentPrincipal;
				if(!currentUser.Identity.IsAuthenticated) return false;
				return (currentUser.ID==AdministratorID);
			}
		}

		/// <summary>
		/// Gets the user type of the current user
		/// </summary>
		public static UserTypes CurrentUserType
		{
			get
			{
				return UserTypeFetcher.UserType(CurrentThreadUserID);
			}
		}


		/// <summary>
		/// Gets whether the user is a client type or not
		/// </summary>
		public static bool CurrentUserIsACustomer
		{
			get
			{
				return (CurrentUserType==UserTypes.Client || CurrentUserType==UserTypes.HeadOffice);
			}
		}
		
		/// <summary>
		/// Gets whether the user is an administrator type or not
		/// </summary>
		public static bool CurrentUserIsAnAdministrator
		{
			get{return (CurrentUserType==UserTypes.Administrator);}
		}
		

		/// <summary>
		/// Gets whether the user is a supported RI user type or not
		/// </summary>
		public static bool CurrentUserTypeSupportedInRI
		{
			get
			{
				UserTypes ut=UserTypeFetcher.UserType(CurrentThreadUserID);
				if(ut==UserTypes.Administrator || ut==UserTypes.NonSchedulable || ut==UserTypes.Schedulable)return true;
				return false;
			}
		}
		
		/// <summary>
		/// Gets the currently logged in user
		/// </summary>
		public static Guid CurrentThreadUserID
		{
			get
			{
				return ((CSLA.Security.BusinessPrincipal)Thread.CurrentPrincipal).ID;
			}
		}

		/// <summary>
		/// Return a formatted user's name given the name components
		/// </summary>
		public static string NameFormatter(string First, string Last, string Initials, string EmployeeNumber, string RegionName, ScheduleableUserNameDisplayFormats Format)
		{
			switch(Format)
			{
				case ScheduleableUserNameDisplayFormats.LastFirst:
					return AyaBizUtils.SS("",Last,", ")+First;
				case ScheduleableUserNameDisplayFormats.FirstLast:
					return AyaBizUtils.SS("",First," ")+Last;	
				case ScheduleableUserNameDisplayFormats.Initials:
					return AyaBizUtils.SS("",Initials,"");		
				case ScheduleableUserNameDisplayFormats.EmployeeNumberFirstLast:
					return AyaBizUtils.SS("",EmployeeNumber," - ")+ AyaBizUtils.SS("",First," ")+Last;	
				case ScheduleableUserNameDisplayFormats.EmployeeNumberInitials:
					return AyaBizUtils.SS("",EmployeeNumber," - ")+ Initials;							
				case ScheduleableUserNameDisplayFormats.LastFirstRegion:
					return AyaBizUtils.SS("",Last,", ")+First+AyaBizUtils.SS(" - ",RegionName,"");
				case ScheduleableUserNameDisplayFormats.FirstLastRegion:
					return AyaBizUtils.SS("",First," ")+Last + AyaBizUtils.SS(" - ",RegionName,"");							
				case ScheduleableUserNameDisplayFormats.RegionLastFirst:
					return AyaBizUtils.SS("",RegionName," - ")+AyaBizUtils.SS("",Last,", ")+First;
				case ScheduleableUserNameDisplayFormats.RegionFirstLast:
					return AyaBizUtils.SS("",RegionName," - ")+AyaBizUtils.SS("",First," ")+Last;	
				default:
					return AyaBizUtils.SS("",Last,", ")+First;
			}
		}

		/// <summary>
		/// Gets the current user language
		/// </summary>
		public static string CurrentUserLanguage
		{
			get
			{
				return GetUserLanguage(CurrentThreadUserID);
			}
		}
	
		//---------------------------------------
		/// <summary>
		/// Gets the current user RegionID
		/// </summary>
		public static Guid CurrentUserRegionID
		{
			get
			{
				return UserRegionIDFetcher.UserRegion(CurrentThreadUserID);
			}
		}

		//---------------------------------------
		/// <summary>
		/// Gets whether the current user is in the default region
		/// </summary>
		public static bool CurrentUserIsInDefaultRegion
		{
			get
			{
				return UserRegionIDFetcher.UserRegion(CurrentThreadUserID)==Region.DefaultRegionID;
			}
		}

		//---------------------------------------
		/// <summary>
		/// Gets the current user SecurityGroupID
		/// </summary>
		public static Guid CurrentUserSecurityGroupID
		{
			get
			{
				return UserSecurityGroupIDFetcher.UserSecurityGroup(CurrentThreadUserID);
			}
		}

		#endregion

		#region User Factory Methods

		/// <summary>
		/// Create a new, empty user
		/// </summary>
		public static User NewItem()
		{
			if(AyaBizUtils.Right("Object.User")>2)
			{
				return new User();
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToCreate"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));
			}
		}

		#endregion

		#region Lite User
		
		/// <summary>
		/// Create a stub row for the lite user
		/// </summary>
		internal static void CreateLiteUser()
		{

			UserList ul=UserList.GetListForSingleItem(User.LiteUserID); 
			if(ul.Count>0)return;

			User u=new User();
			//special mID get
			u.mID=LiteUserID;
			u.FirstName="Lite";
			u.LastName="User";
			u.UserType=UserTypes.Schedulable;
			u.Initials="usr";
			u.Login="user";
			u.Password="user";
			u.MemberOfGroup=new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");//ScheduleableGroup
			u.Save();
		}
			

		#endregion

		#region User Factory Methods

		/// <summary>
		/// Returns an item of given ID if authorized
		/// </summary>
		public static User GetItem(Guid _ID)
		{
			//users may always retrieve themselves
			if(_ID==AyaBizUtils.NewObjectGuid)
				return NewItem();
			if((CurrentThreadUserID!=_ID && AyaBizUtils.Right("Object.User")>1) || (CurrentThreadUserID==_ID))
				{
					User tmp=(User)DataPortal.Fetch(new Criteria(_ID));
					tmp.bReadOnly=false;
					if(AyaBizUtils.Right("Object.User") <3)tmp.bReadOnly=true;
					return tmp;
				}
			else
				{
					throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToRetrieve"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));
				}
		}
		
		/// <summary>
		/// Deletes an item if authorized
		/// </summary>
		public static void DeleteItem(Guid _ID)
		{
			if(AyaBizUtils.Lite)return;
			if(_ID!=AdministratorID
				&& AyaBizUtils.Right("Object.User")>3)
			{
				DataPortal.Delete(new Criteria(_ID));
				//Remove any notification subscriptions if pertinent
				NotifySubscriber.DeleteItem(_ID);
			}
			else
			{
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));
			}
		}

		/// <summary>
		/// given a user id retrieves the user language
		/// </summary>
		public static string GetUserLanguage(Guid UserID)
		{
			return NameFetcher.GetItem("aUser","aLanguage",UserID).RecordName;
		}

		/// <summary>
		/// Given a user ID the user timezone is returned or zero if invalid or not found
		/// </summary>
		/// <param name="UserID"></param>
		/// <returns></returns>
		public static double GetUserTimeZoneOffset(Guid UserID)
		{
			try
			{
				//gets the users time zone--if not set return 0 
				double utzo =System.Convert.ToDouble(DBUtil.GetScalarFromSQLString("SELECT ATIMEZONEOFFSET FROM AUSER WHERE aID=@ID",UserID));
				if(utzo==9999)return 0.00;//not set so return 0
				return utzo;
			}
			catch//in the case the user id is bogus return 0
			{
				return 0.00;
			}
		}



		/// <summary>
		/// return admin user locale
		/// </summary>
		public static string AdminUserLocale
		{
			get{return GetUserLanguage(User.AdministratorID);}
		}

		/// <summary>
		/// Clears all user interface layout settings for the user
		/// </summary>
		public static void ClearUILayoutSettings(Guid _UserID)
		{
			ClearLayout.Clear(_UserID);
		}

		/// <summary>
		/// Gets the number of workorders the user is scheduled on
		/// </summary>
		public static long ScheduledUserCount(Guid _UserID, bool OpenWorkordersOnly)
		{
			return ScheduledUserCountFetcher.ScheduledCount(_UserID,OpenWorkordersOnly);
		}

		/// <summary>
		/// Returns the notification message for the requested event
		/// </summary>
		internal static NotifyMessage GetNotificationMessage(NotifyMessageRequestData d)
		{
			if(d.EventType==1)
				return new NotifyMessage("predefined","predefined");
			return null;
		}




		#endregion

		#region Shared Notification Message Processor
		#endregion

		#region DAL DATA ACCESS

		/// <summary>
		/// Fetch the user from the database
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
		{
			bReadOnly=false;
			mFetching=true;
			User.Criteria crit = (User.Criteria)Criteria;
			SafeDataReader dr=null;
			try
			{
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM aUser WHERE aID=@ID;",crit.ID);
				if(!dr.Read())
					DBUtil.ThrowFetchError("User ID: " + crit.ID.ToString());

				//Standard fields
				mID=dr.GetGuid("aID");
				mCreated=DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
				mModified=DBUtil.ToLocal(dr.GetSmartDate("aModified"));
				wasActive=false;
				mActive=dr.GetBoolean("AACTIVE");
				wasActive=mActive;
				mCreator=dr.GetGuid("aCreator");
				mModifier=dr.GetGuid("aModifier");

				//User fields
				FirstName=dr.GetString("aFirstName");
				LastName=dr.GetString("aLastName");
				Initials=dr.GetString("aInitials");
				mEmailAddress=dr.GetString("aEmailAddress");
				mEmployeeNumber=dr.GetString("aEmployeeNumber");
				mNotes=dr.GetString("aNotes");
				mUserType=(UserTypes)dr.GetInt16("aUserType");
				wasScheduleableUser=false;
				if(mUserType==UserTypes.Schedulable)
					wasScheduleableUser=true;
				mDispatchZoneID=dr.GetGuid("aDispatchZoneID");
				mPhone1=dr.GetString("aPhone1");
				mPhone2=dr.GetString("aPhone2");
				mPageAddress=dr.GetString("aPageAddress");
				mPageMaxText=dr.GetInt16("aPageMaxText");
				RegionID=dr.GetGuid("aRegionID");
				mVendorID=dr.GetGuid("aVendorID");
				mSubContractor=dr.GetBoolean("aSubContractor");
				MemberOfGroup=dr.GetGuid("aMemberOfGroup");
				DefaultWarehouseID=dr.GetGuid("aWarehouseID");
				if(AyaBizUtils.GlobalX.DBSchemaVersion>45)
					mDefaultServiceTemplateID=dr.GetGuid("ADEFAULTSERVICETEMPLATEID");
				DefaultLanguage=dr.GetString("aLanguage");
				mPassword=dr.GetString("aPassword");
				mLogin=dr.GetString("aLogin");

				//Custom fields
				mCustom1=dr.GetString("aCustom1");
				mCustom2=dr.GetString("aCustom2");
				mCustom3=dr.GetString("aCustom3");
				mCustom4=dr.GetString("aCustom4");
				mCustom5=dr.GetString("aCustom5");
				mCustom6=dr.GetString("aCustom6");
				mCustom7=dr.GetString("aCustom7");
				mCustom8=dr.GetString("aCustom8");
				mCustom9=dr.GetString("aCustom9");
				mCustom0=dr.GetString("aCustom0");

				mScheduleBackColor=dr.GetInt32("aScheduleBackColor");
				mLastView=dr.GetString("aLastView");
				mClientID=dr.GetGuid("aClientID");
				mHeadOfficeID=dr.GetGuid("aHeadOfficeID");

				if(AyaBizUtils.GlobalX.DBSchemaVersion>43)
					mLastSchedGroupID=dr.GetGuid("ALASTSCHEDGROUPID");

				if(AyaBizUtils.GlobalX.DBSchemaVersion>89)
				{
					mLastSchedView=dr.GetInt16("ALASTSCHEDVIEW");
					mLastSchedStartDate=DBUtil.ToLocal(dr.GetSmartDate("ALASTSCHEDSTARTDATE"));
					mLastSchedStopDate=DBUtil.ToLocal(dr.GetSmartDate("ALASTSCHEDSTOPDATE"));
				}

				if(AyaBizUtils.GlobalX.DBSchemaVersion>90)
					mTimeZoneOffset=dr.GetDecimal("ATIMEZONEOFFSET");
				else
					mTimeZoneOffset=9999;

				//9999 in the database means not set
				if(mTimeZoneOffset==9999)
					mTimeZoneOffset=null;

				if(AyaBizUtils.GlobalX.DBSchemaVersion>107)
				{
					mMainGridLastRowCount=dr.GetInt32("AMAINGRIDLASTROWCOUNT");
					mScheduleLastViewOpenOnly=dr.GetBoolean("ASCHEDULELASTVIEWOPENONLY");
					mScheduleLastGraphicalPrintSettings=dr.GetString("ASCHEDULELASTPRINTSETTINGS");
				}
				if(mMainGridLastRowCount==0)
					mMainGridLastRowCount=100;

				//existing records already have a login and password
				base.BrokenRules.Assert("LoginRequired","",false);
				base.BrokenRules.Assert("PasswordRequired","",false);

				if(dr!=null)dr.Close();

				//Certifications
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM aUserCertificationAssigned WHERE aUserID=@ID;",crit.ID);
				mUserCertification=UserCertificationAssignments.GetItems(dr,true);
				if(dr!=null)dr.Close();

				//Skills
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM aUserSkillAssigned WHERE aUserID=@ID;",crit.ID);
				mUserSkill=UserSkillAssignments.GetItems(dr,true);
				if(dr!=null)dr.Close();

				//Docs
				dr=DBUtil.GetReaderFromSQLString("SELECT * FROM AASSIGNEDDOC WHERE (aRootObjectID=@ID and aRootObjectType=13);",crit.ID);
				mDocs=AssignedDocs.GetItems(dr,RootObjectTypes.User,RootObjectTypes.User);
				if(dr!=null)dr.Close();
			}
			finally
			{
				mFetching=false;
				if(dr!=null)dr.Close();
			}
			MarkOld();
		}

		/// <summary>
		/// Insert, update or delete the user in the database
		/// </summary>
		protected override void DataPortal_Update()
		{
			//make sure nobody else has changed the record since it was fetched
			if(!base.IsNew)
				DBUtil.CheckSafeToUpdate(this.mModified.Date,this.mID,"aUser");

			#region Delete
			if(base.IsDeleted)
			{
				if(!base.IsNew)
				{
					//the administrator and the current user can not be deleted
					if(mID==AdministratorID || mID==CurrentThreadUserID)
						throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));

					GARRATO.Data.DBCommandWrapper cmDeleteUser=DBUtil.GetCommandFromSQL("DELETE FROM aUser WHERE aID = @ID;");
					cmDeleteUser.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteCertifications=DBUtil.GetCommandFromSQL("DELETE FROM aUserCertificationAssigned WHERE aUserID = @ID;");
					cmDeleteCertifications.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteSkills=DBUtil.GetCommandFromSQL("DELETE FROM aUserSkillAssigned WHERE aUserID = @ID;");
					cmDeleteSkills.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteExplorerBar=DBUtil.GetCommandFromSQL("DELETE FROM aUIExplorerBarLayout WHERE aUserID = @ID;");
					cmDeleteExplorerBar.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteGridLayout=DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID = @ID;");
					cmDeleteGridLayout.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteFormSetting=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID = @ID;");
					cmDeleteFormSetting.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteGridLastView=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserGridLastView WHERE aUserID = @ID;");
					cmDeleteGridLastView.AddInParameter("@ID",DbType.Guid,mID);

					GARRATO.Data.DBCommandWrapper cmDeleteDeliverySetting=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyDeliverySetting WHERE aUserID = @ID;");
					cmDeleteDeliverySetting.AddInParameter("@ID",DbType.Guid,mID);

					using(IDbConnection connection=DBUtil.DB.GetConnection())
					{
						connection.Open();
						IDbTransaction transaction=connection.BeginTransaction();
						try
						{
							NotifySubscriptions.DeleteItems(this.ID,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteGridLastView,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteGridLayout,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteFormSetting,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteExplorerBar,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteCertifications,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteSkills,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteDeliverySetting,transaction);
							DBUtil.DB.ExecuteNonQuery(cmDeleteUser,transaction);
							DBUtil.RemoveKeywords(transaction,RootObjectTypes.User,this.ID);
							DBUtil.RemoveDocs(transaction,RootObjectTypes.User,this.ID);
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
				MarkNew();
				return;
			}
			#endregion

			#region Add / Update
			DateTime dtModified=DBUtil.CurrentWorkingDateTime;

			//check licensed schedulable user capacity
			if(mUserType==UserTypes.Schedulable && mActive)
			{
				if(base.IsNew || !wasActive || !wasScheduleableUser)
				{
					if(mID!=LiteUserID && (ScheduleableUserCountFetcher.GetItem()+1) > AyaBizUtils.GlobalX.ScheduleableUsers)
						throw new System.Security.SecurityException(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.UserCapacity"));
				}
			}

			//only organization accounts keep an organization reference
			if(mUserType!=UserTypes.Client)
				mClientID=Guid.Empty;
			if(mUserType!=UserTypes.HeadOffice)
				mHeadOfficeID=Guid.Empty;

			GARRATO.Data.DBCommandWrapper cm=null;
			if(base.IsNew)
			{
				cm=DBUtil.GetCommandFromSQL("INSERT INTO aUser (aID, AACTIVE, aFirstName, aLastName, aInitials, aEmailAddress, "
					+"aEmployeeNumber, aNotes, aUserType, aDispatchZoneID, aPhone1, aPhone2, aPageAddress, aPageMaxText, "
					+"aVendorID, aRegionID, aSubContractor, aMemberOfGroup, aWarehouseID, aDefaultServiceTemplateID, aLanguage, "
					+"aCreated,aModified,aCreator,aModifier, aLogin, aPassword, "
					+"aCustom1, aCustom2, aCustom3, aCustom4, aCustom5, aCustom6, aCustom7, aCustom8, aCustom9, aCustom0, "
					+"aScheduleBackColor, aLastView, aClientID, aHeadOfficeID, ALASTSCHEDGROUPID, ALASTSCHEDVIEW, "
					+"ALASTSCHEDSTARTDATE, ALASTSCHEDSTOPDATE, ATIMEZONEOFFSET, AMAINGRIDLASTROWCOUNT, "
					+"ASCHEDULELASTVIEWOPENONLY, ASCHEDULELASTPRINTSETTINGS) "
					+"values (@ID,@Active,@FirstName,@LastName,@Initials,@EmailAddress,@EmployeeNumber,@Notes,@UserType, "
					+"@DispatchZoneID,@Phone1,@Phone2,@PageAddress,@PageMaxText,@VendorID,@RegionID,@SubContractor, "
					+"@MemberOfGroup,@DefaultWarehouseID,@DefaultServiceTemplateID, @DefaultLanguage, "
					+"@Created, @Modified, @CurrentUserID,@CurrentUserID,@Login,@Password, "
					+"@Custom1,@Custom2,@Custom3,@Custom4,@Custom5,@Custom6,@Custom7,@Custom8,@Custom9,@Custom0, "
					+"@ScheduleBackColor,@LastView,@ClientID,@HeadOfficeID,@LastSchedGroupID, "
					+"@LASTSCHEDVIEW, @LASTSCHEDSTARTDATE, @LASTSCHEDSTOPDATE, @TIMEZONEOFFSET, @MAINGRIDLASTROWCOUNT, "
					+"@SCHEDULELASTVIEWOPENONLY, @SCHEDULELASTPRINTSETTINGS)");
			}
			else
			{
				cm=DBUtil.GetCommandFromSQL("UPDATE aUser SET aID=@ID, AACTIVE=@Active, aFirstName=@FirstName, "
					+"aLastName=@LastName, aInitials=@Initials, aEmailAddress=@EmailAddress, "
					+"aEmployeeNumber=@EmployeeNumber, aNotes=@Notes, aUserType=@UserType, "
					+"aDispatchZoneID=@DispatchZoneID, aPhone1=@Phone1, aPhone2=@Phone2, "
					+"aPageAddress=@PageAddress, aPageMaxText=@PageMaxText, aVendorID=@VendorID, "
					+"aRegionID=@RegionID, aSubContractor=@SubContractor, aMemberOfGroup=@MemberOfGroup, "
					+"aWarehouseID=@DefaultWarehouseID, aDefaultServiceTemplateID=@DefaultServiceTemplateID, "
					+"aLanguage=@DefaultLanguage, aModifier=@CurrentUserID, aModified=@Modified, "
					+"aLogin=@Login, aPassword=@Password, "
					+"aCustom1=@Custom1, aCustom2=@Custom2, aCustom3=@Custom3, aCustom4=@Custom4, aCustom5=@Custom5, "
					+"aCustom6=@Custom6, aCustom7=@Custom7, aCustom8=@Custom8, aCustom9=@Custom9, aCustom0=@Custom0, "
					+"aScheduleBackColor=@ScheduleBackColor, aLastView=@LastView, aClientID=@ClientID, "
					+"aHeadOfficeID=@HeadOfficeID, ALASTSCHEDGROUPID=@LastSchedGroupID, "
					+"ALASTSCHEDVIEW=@LASTSCHEDVIEW, ALASTSCHEDSTARTDATE=@LASTSCHEDSTARTDATE, "
					+"ALASTSCHEDSTOPDATE=@LASTSCHEDSTOPDATE, ATIMEZONEOFFSET=@TIMEZONEOFFSET, "
					+"AMAINGRIDLASTROWCOUNT=@MAINGRIDLASTROWCOUNT, ASCHEDULELASTVIEWOPENONLY=@SCHEDULELASTVIEWOPENONLY, "
					+"ASCHEDULELASTPRINTSETTINGS=@SCHEDULELASTPRINTSETTINGS WHERE aID=@ID");
			}

			cm.AddInParameter("@ID",DbType.Guid,mID);
			cm.AddInParameter("@Active",DbType.Boolean,mActive);
			cm.AddInParameter("@FirstName",DbType.String,mFirstName);
			cm.AddInParameter("@LastName",DbType.String,mLastName);
			cm.AddInParameter("@Initials",DbType.String,mInitials);
			cm.AddInParameter("@EmailAddress",DbType.String,mEmailAddress);
			cm.AddInParameter("@EmployeeNumber",DbType.String,mEmployeeNumber);
			cm.AddLargeStringInParameter("@Notes",mNotes);
			cm.AddInParameter("@ScheduleBackColor",DbType.Int32,mScheduleBackColor);
			cm.AddInParameter("@LastView",DbType.String,mLastView);
			cm.AddInParameter("@ClientID",DbType.Guid,mClientID);
			cm.AddInParameter("@HeadOfficeID",DbType.Guid,mHeadOfficeID);
			cm.AddInParameter("@LastSchedGroupID",DbType.Guid,mLastSchedGroupID);
			cm.AddInParameter("@UserType",DbType.Int16,mUserType);
			cm.AddInParameter("@DispatchZoneID",DbType.Guid,mDispatchZoneID);
			cm.AddInParameter("@Phone1",DbType.String,mPhone1);
			cm.AddInParameter("@Phone2",DbType.String,mPhone2);
			cm.AddInParameter("@PageAddress",DbType.String,mPageAddress);
			cm.AddInParameter("@PageMaxText",DbType.Int16,mPageMaxText);
			cm.AddInParameter("@VendorID",DbType.Guid,mVendorID);
			cm.AddInParameter("@RegionID",DbType.Guid,mRegionID);
			cm.AddInParameter("@SubContractor",DbType.Boolean,mSubContractor);
			cm.AddInParameter("@MemberOfGroup",DbType.Guid,mMemberOfGroup);
			cm.AddInParameter("@DefaultWarehouseID",DbType.Guid,mDefaultWarehouseID);
			cm.AddInParameter("@DefaultServiceTemplateID",DbType.Guid,mDefaultServiceTemplateID);
			cm.AddInParameter("@DefaultLanguage",DbType.String,mDefaultLanguage);

			//no current user means the record is written by the system
			if(base.CurrentUserID==Guid.Empty)
				cm.AddInParameter("@CurrentUserID",DbType.Guid,AdministratorID);
			else
				cm.AddInParameter("@CurrentUserID",DbType.Guid,base.CurrentUserID);

			cm.AddInParameter("@Login",DbType.String,mLogin);
			cm.AddInParameter("@Password",DbType.String,mPassword);
			cm.AddInParameter("@Created",DbType.DateTime,DBUtil.ToUTC(mCreated).DBValue);
			cm.AddInParameter("@Modified",DbType.DateTime,DBUtil.ToUTC(dtModified));

			cm.AddLargeStringInParameter("@Custom1",mCustom1);
			cm.AddLargeStringInParameter("@Custom2",mCustom2);
			cm.AddLargeStringInParameter("@Custom3",mCustom3);
			cm.AddLargeStringInParameter("@Custom4",mCustom4);
			cm.AddLargeStringInParameter("@Custom5",mCustom5);
			cm.AddLargeStringInParameter("@Custom6",mCustom6);
			cm.AddLargeStringInParameter("@Custom7",mCustom7);
			cm.AddLargeStringInParameter("@Custom8",mCustom8);
			cm.AddLargeStringInParameter("@Custom9",mCustom9);
			cm.AddLargeStringInParameter("@Custom0",mCustom0);

			cm.AddInParameter("@LASTSCHEDVIEW",DbType.Int16,mLastSchedView);
			cm.AddInParameter("@LASTSCHEDSTARTDATE",DbType.DateTime,DBUtil.ToUTC(mLastSchedStartDate).DBValue);
			cm.AddInParameter("@LASTSCHEDSTOPDATE",DbType.DateTime,DBUtil.ToUTC(mLastSchedStopDate).DBValue);

			//9999 stored means not set
			if(!mTimeZoneOffset.HasValue)
				cm.AddInParameter("@TIMEZONEOFFSET",DbType.Decimal,9999m);
			else
				cm.AddInParameter("@TIMEZONEOFFSET",DbType.Decimal,mTimeZoneOffset);

			cm.AddInParameter("@SCHEDULELASTVIEWOPENONLY",DbType.Boolean,mScheduleLastViewOpenOnly);
			cm.AddInParameter("@MAINGRIDLASTROWCOUNT",DbType.Int32,mMainGridLastRowCount);
			cm.AddLargeStringInParameter("@SCHEDULELASTPRINTSETTINGS",mScheduleLastGraphicalPrintSettings);

			using(IDbConnection connection=DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction=connection.BeginTransaction();
				try
				{
					DBUtil.DB.ExecuteNonQuery(cm,transaction);

					if(base.CurrentUserID!=Guid.Empty)
					{
						mUserCertification.Update(this,transaction);
						mUserSkill.Update(this,transaction);

						//inactive users get no notifications
						if(!mActive)
							NotifySubscriptions.DeleteItems(this.ID,transaction);

						mDocs.Update(transaction);

						//Process keywords
						DBUtil.ProcessKeywords(transaction,this.mID,RootObjectTypes.User,IsNew,AyaBizUtils.Break(false,
							new string[]{mFirstName,mLastName,mInitials,mEmployeeNumber,mNotes,mEmailAddress,
											mPhone1,mPhone2,mPageAddress,
											mCustom1,mCustom2,mCustom3,mCustom4,mCustom5,
											mCustom6,mCustom7,mCustom8,mCustom9,mCustom0}));
					}

					MarkOld();
					transaction.Commit();

					//apply the time zone setting to the logged in user right away
					if(this.ID==CurrentThreadUserID)
					{
						CSLA.Security.BusinessPrincipal bp=(CSLA.Security.BusinessPrincipal)Thread.CurrentPrincipal;
						bp.TimeZoneOffset=TimeZoneOffset.HasValue ? (double)TimeZoneOffset.Value : 0;
						bp.OverrideTimeZone=TimeZoneOffset.HasValue;
					}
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

				mModified.Date=dtModified;

				//notify the manager of follow ups of a deactivated user
				if(mCheckFollowUps && !mActive)
					FollowUpListForUser.SendListViaMemoToManager(mID);
			}
			#endregion
		}

		/// <summary>
		/// Remove a user record and all of its related records
		/// </summary>
		protected override void DataPortal_Delete(object Criteria)
		{
			User.Criteria crit = (User.Criteria)Criteria;

			//the administrator and the current user can not be deleted
			if(crit.ID==AdministratorID || crit.ID==CurrentThreadUserID)
				throw new System.Security.SecurityException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.Security.NotAuthorizedToDelete"),LocalizedTextTable.GetLocalizedTextDirect("O.User")));

			GARRATO.Data.DBCommandWrapper cmDeleteUser=DBUtil.GetCommandFromSQL("DELETE FROM aUser WHERE aID = @ID;");
			cmDeleteUser.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteCertifications=DBUtil.GetCommandFromSQL("DELETE FROM aUserCertificationAssigned WHERE aUserID = @ID;");
			cmDeleteCertifications.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteSkills=DBUtil.GetCommandFromSQL("DELETE FROM aUserSkillAssigned WHERE aUserID = @ID;");
			cmDeleteSkills.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteExplorerBar=DBUtil.GetCommandFromSQL("DELETE FROM aUIExplorerBarLayout WHERE aUserID = @ID;");
			cmDeleteExplorerBar.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteGridLayout=DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID = @ID;");
			cmDeleteGridLayout.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteFormSetting=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID = @ID;");
			cmDeleteFormSetting.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteGridLastView=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserGridLastView WHERE aUserID = @ID;");
			cmDeleteGridLastView.AddInParameter("@ID",DbType.Guid,crit.ID);

			GARRATO.Data.DBCommandWrapper cmDeleteDeliverySetting=DBUtil.GetCommandFromSQL("DELETE FROM aNotifyDeliverySetting WHERE aUserID = @ID;");
			cmDeleteDeliverySetting.AddInParameter("@ID",DbType.Guid,crit.ID);

			using(IDbConnection connection=DBUtil.DB.GetConnection())
			{
				connection.Open();
				IDbTransaction transaction=connection.BeginTransaction();
				try
				{
					NotifySubscriptions.DeleteItems(crit.ID,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteGridLastView,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteGridLayout,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteFormSetting,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteExplorerBar,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteCertifications,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteSkills,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteDeliverySetting,transaction);
					DBUtil.DB.ExecuteNonQuery(cmDeleteUser,transaction);
					DBUtil.RemoveKeywords(transaction,RootObjectTypes.User,crit.ID);
					DBUtil.RemoveDocs(transaction,RootObjectTypes.User,crit.ID);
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

		#endregion

		#region Override IsValid / IsDirty

		/// <summary>
		/// Gets whether this object and its child collections are valid
		/// </summary>
		public override bool IsValid
		{
			get
			{
				return base.IsValid && mUserSkill.IsValid && mUserCertification.IsValid && mDocs.IsValid;
			}
		}

		/// <summary>
		/// Gets whether this object or its child collections have changed
		/// </summary>
		public override bool IsDirty
		{
			get
			{
				return base.IsDirty || mUserSkill.IsDirty || mUserCertification.IsDirty || mDocs.IsDirty;
			}
		}

		#endregion

		#region Criteria

		/// <summary>
		/// Criteria for identifying existing object
		/// </summary>
		[Serializable]
		private class Criteria
		{
			public Guid ID;
			public Criteria(Guid _ID)
			{
				ID=_ID;
			}
		}

		#endregion

		#region Custom Method Implementation

		/// <summary>
		/// Class is used to define parameters for the ClearLayout method custom data portal action
		/// defined at the end of this class file.
		/// </summary>
		[Serializable(),System.ComponentModel.Browsable(false)]
		public class ClearLayout
		{
			private Guid _UserID;
			/// <summary>
			/// Class is used to define parameters for the ClearLayout method custom data portal action
			/// defined at the end of this class file.
			/// </summary>
			/// <param name="UserID"> parameter for ClearLayout</param>

			public ClearLayout(Guid UserID)
			{
				_UserID = UserID;
			}
		
			/// <summary>
			/// Client portal access method
			/// </summary>
			/// <param name="UserID">User whose layout settings are cleared</param>
			public static void Clear(Guid UserID)
			{
				DataPortal.Update(new ClearLayout(UserID));
			}

			/// <summary>
			/// Activated by client via DataPortal.Update using this objects contents and criteria
			/// </summary>
			public void DataPortal_Update()
			{
				GARRATO.Data.DBCommandWrapper command=null;
				command=DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID=@UserID;");
				command.AddInParameter("@UserID", DbType.Guid, _UserID);
				DBUtil.DB.ExecuteNonQuery(command);

				GARRATO.Data.DBCommandWrapper command2=null;
				command2=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID=@UserID;");
				command2.AddInParameter("@UserID", DbType.Guid, _UserID);
				DBUtil.DB.ExecuteNonQuery(command2);

				//Clear user grid last view info
				GARRATO.Data.DBCommandWrapper command4=null;
				command4=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserGridLastView WHERE aUserID=@UserID;");
				command4.AddInParameter("@UserID", DbType.Guid, _UserID);
				DBUtil.DB.ExecuteNonQuery(command4);

				
			}
		}

		/// <summary>
		/// Class is used to define parameters for the Copy method custom data portal action
		/// defined at the end of this class file.
		/// </summary>
		[Serializable(),System.ComponentModel.Browsable(false)]
		public class CopyLayout
		{
			private Guid _FromUserID;
			private Guid _ToUserID;
			/// <summary>
			/// Class is used to define parameters for the CopyLayout method custom data portal action
			/// defined at the end of this class file.
			/// </summary>
			/// <param name="FromUserID">source user</param>
			/// <param name="ToUserID">target user</param>

			public CopyLayout(Guid FromUserID,Guid ToUserID)
			{
				_FromUserID = FromUserID;
				_ToUserID=ToUserID;
			}
		
			/// <summary>
			/// Client portal access method
			/// </summary>
			/// <param name="FromUserID">source user</param>
			/// <param name="ToUserID">target user</param>
			public static void Copy(Guid FromUserID,Guid ToUserID)
			{
				DataPortal.Update(new CopyLayout(FromUserID,ToUserID));
			}

			/// <summary>
			/// Activated by client via DataPortal.Update using this objects contents and criteria
			/// </summary>
			public void DataPortal_Update()
			{
				//grid layout
				GARRATO.Data.DBCommandWrapper command=null;
				command=DBUtil.GetCommandFromSQL("DELETE FROM aUIGridLayout WHERE aUserID=@UserID;");
				command.AddInParameter("@UserID", DbType.Guid, _ToUserID);
				DBUtil.DB.ExecuteNonQuery(command);

				//form settings
				GARRATO.Data.DBCommandWrapper command2=null;
				command2=DBUtil.GetCommandFromSQL("DELETE FROM aUIUserFormSetting WHERE aUserID=@UserID;");
				command2.AddInParameter("@UserID", DbType.Guid, _ToUserID);
				DBUtil.DB.ExecuteNonQuery(command2);
			}
		}

		#endregion
	}
}
