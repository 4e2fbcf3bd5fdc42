/*
 * Defines the numbered option sets the business layer uses: display formats for units, parts and
 * scheduleable users, root object types, notification event kinds, rate and loan rate units, user
 * and vendor kinds, security levels, delivery methods, and work order, quote and purchase order
 * states. Most members carry a Description attribute whose text is an "LT:" prefix followed by a
 * dotted name, not display text. Some of the enums also attach EnumDescConverter as their
 * TypeConverter; the rest only have the attributes. Most enums set each member's number
 * explicitly, so a member's integer value does not depend on its position in the source.
 */
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// The TypeConverter attribute makes TypeDescriptor.GetConverter return EnumDescConverter for
    /// this type instead of the default EnumConverter, so bound controls and property grids convert
    /// it through that class; West is 0, which is also default(LongitudeHemisphere).
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum LongitudeHemisphere
    {
        [Description("LT:UI.Label.West")]
        West = 0,
        [Description("LT:UI.Label.East")]
        East = 1,
    }

    /// <summary>
    /// No TypeConverter is attached here, so the Description strings are found only by code that
    /// reads the attribute itself; values run 0 to 10 with no gaps.
    /// </summary>
    public enum UnitNameDisplayFormats
    {
        [Description("LT:UnitNameDisplayFormats.Label.SerialOnly")]
        SerialOnly = 0,
        [Description("LT:UnitNameDisplayFormats.Label.VendorModelSerial")]
        VendorModelSerial = 1,
        [Description("LT:UnitNameDisplayFormats.Label.VendorSerial")]
        VendorSerial = 2,
        [Description("LT:UnitNameDisplayFormats.Label.ModelSerial")]
        ModelSerial = 3,
        [Description("LT:UnitNameDisplayFormats.Label.SerialModelVendor")]
        SerialModelVendor = 4,
        [Description("LT:UnitNameDisplayFormats.Label.SerialModel")]
        SerialModel = 5,
        [Description("LT:UnitNameDisplayFormats.Label.ModelNumberModelSerial")]
        ModelNumberModelSerial = 6,
        [Description("LT:UnitNameDisplayFormats.Label.ModelModelNumberSerial")]
        ModelModelNumberSerial = 7,
        [Description("LT:UnitNameDisplayFormats.Label.VendorModelModelNumberSerial")]
        VendorModelModelNumberSerial = 8,
        [Description("LT:UnitNameDisplayFormats.Label.SerialDescription")]
        SerialDescription = 9,
        [Description("LT:UnitNameDisplayFormats.Label.VendorSerialDescription")]
        VendorSerialDescription = 10,
    }

    public enum PartDisplayFormats
    {
        [Description("LT:PartDisplayFormats.Label.Name")]
        Name = 0,
        [Description("LT:PartDisplayFormats.Label.Number")]
        Number = 1,
        /// <summary>
        /// No member has the value 2: casting 2 to PartDisplayFormats gives a value that matches no
        /// name, and Enum.IsDefined returns false for it.
        /// </summary>
        [Description("LT:PartDisplayFormats.Label.NumberName")]
        NumberName = 3,
        [Description("LT:PartDisplayFormats.Label.NameNumber")]
        NameNumber = 4,
        [Description("LT:PartDisplayFormats.Label.UPC")]
        UPC = 5,
        [Description("LT:PartDisplayFormats.Label.NameUPC")]
        NameUPC = 6,
        [Description("LT:PartDisplayFormats.Label.NumberNameManufacturer")]
        NumberNameManufacturer = 7,
        [Description("LT:PartDisplayFormats.Label.ManufacturerName")]
        ManufacturerName = 8,
        [Description("LT:PartDisplayFormats.Label.ManufacturerNumber")]
        ManufacturerNumber = 9,
        [Description("LT:PartDisplayFormats.Label.CategoryNumberName")]
        CategoryNumberName = 10,
        [Description("LT:PartDisplayFormats.Label.AssemblyNumberName")]
        AssemblyNumberName = 11,
        [Description("LT:PartDisplayFormats.Label.NameNumberManufacturer")]
        NameNumberManufacturer = 12,
        [Description("LT:PartDisplayFormats.Label.NameCategoryNumberManufacturer")]
        NameCategoryNumberManufacturer = 13,
    }


    /// <summary>
    /// Converts RootObjectTypes to a Text field as seen in the Localization table
    /// </summary>
    public enum RootObjectTypes
    {
        /// <summary>
        /// Nothing is 0, so default(RootObjectTypes), and any field of this type left unassigned,
        /// reads as Nothing; every value below is explicit, so adding or moving members changes no
        /// existing number.
        /// </summary>
        [Description("LT:O.Nothing")]
        Nothing = 0,
        [Description("LT:O.Global")]
        Global = 1,
        [Description("LT:O.Region")]
        Region = 2,
        [Description("LT:O.Client")]
        Client = 3,
        [Description("LT:O.Vendor")]
        Vendor = 4,
        [Description("LT:O.HeadOffice")]
        HeadOffice = 5,
        [Description("LT:O.RentalUnit")]
        RentalUnit = 6,
        [Description("LT:O.Unit")]
        Unit = 7,
        [Description("LT:O.UnitModel")]
        UnitModel = 8,
        [Description("LT:O.Workorder")]
        Workorder = 9,
        [Description("LT:O.WorkorderItem")]
        WorkorderItem = 10,
        [Description("LT:O.UserSkillAssigned")]
        UserSkillAssigned = 11,
        [Description("LT:O.UserCertificationAssigned")]
        UserCertificationAssigned = 12,
        [Description("LT:O.User")]
        User = 13,
        [Description("LT:O.Part")]
        Part = 14,
        [Description("LT:O.LoanItem")]
        LoanItem = 15,
        [Description("LT:O.DispatchZone")]
        DispatchZone = 16,
        [Description("LT:O.Rate")]
        Rate = 17,
        [Description("LT:O.Contract")]
        Contract = 18,
        [Description("LT:O.Project")]
        Project = 19,
        [Description("LT:O.PurchaseOrder")]
        PurchaseOrder = 20,
        [Description("LT:O.ClientGroup")]
        ClientGroup = 21,
        [Description("LT:O.WorkorderCategory")]
        WorkorderCategory = 22,
        [Description("LT:O.WorkorderItemScheduledUser")]
        WorkorderItemScheduledUser = 23,
        [Description("LT:O.WorkorderItemOutsideService")]
        WorkorderItemOutsideService = 24,
        [Description("LT:O.WorkorderItemPart")]
        WorkorderItemPart = 25,
        [Description("LT:O.WorkorderItemLabor")]
        WorkorderItemLabor = 26,
        [Description("LT:O.WorkorderItemTravel")]
        WorkorderItemTravel = 27,
        [Description("LT:O.WorkorderItemMiscExpense")]
        WorkorderItemMiscExpense = 28,
        [Description("LT:O.WorkorderItemPartRequest")]
        WorkorderItemPartRequest = 29,
        [Description("LT:O.WorkorderItemLoan")]
        WorkorderItemLoan = 30,
        [Description("LT:O.ClientNote")]
        ClientNote = 31,
        [Description("LT:O.ServiceBank")]
        ServiceBank = 32,
        [Description("LT:O.WorkorderQuote")]
        WorkorderQuote = 33,
        [Description("LT:O.WorkorderService")]
        WorkorderService = 34,
        /// <summary>
        /// The description key ends in AssignedDoc while the member is AssignedDocument, so the key
        /// cannot be built from the member name; look it up through the attribute.
        /// </summary>
        [Description("LT:O.AssignedDoc")]
        AssignedDocument = 35,
        [Description("LT:O.PartWarehouse")]
        PartWarehouse = 36,
        [Description("LT:O.UnitMeterReading")]
        UnitMeterReading = 37,
        [Description("LT:O.UnitModelCategory")]
        UnitModelCategory = 38,
        [Description("LT:O.Locale")]
        Locale = 39,
        [Description("LT:O.SearchResult")]
        SearchResult = 40,
        [Description("LT:O.WorkorderItemType")]
        WorkorderItemType = 41,
        [Description("LT:O.UnitServiceType")]
        UnitServiceType = 42,
        [Description("LT:O.PartAssembly")]
        PartAssembly = 43,
        [Description("LT:O.AyaFile")]
        AyaFile = 44,
        [Description("LT:O.Contact")]
        Contact = 45,
        [Description("LT:O.ContactPhone")]
        ContactPhone = 46,
        [Description("LT:O.WorkorderPreventiveMaintenance")]
        WorkorderPreventiveMaintenance = 47,
        [Description("LT:O.TaskGroup")]
        TaskGroup = 48,
        [Description("LT:O.ScheduleMarker")]
        ScheduleMarker = 49,
        [Description("LT:O.ClientServiceRequest")]
        ClientServiceRequest = 50,
        [Description("LT:O.ScheduleableUserGroup")]
        ScheduleableUserGroup = 51,
        [Description("LT:O.Task")]
        Task = 52,
        [Description("LT:O.Memo")]
        Memo = 53,
        [Description("LT:O.PartCategory")]
        PartCategory = 54,
        [Description("LT:O.UnitOfMeasure")]
        UnitOfMeasure = 55,
        [Description("LT:O.TaxCode")]
        TaxCode = 56,
        [Description("LT:O.PartSerial")]
        PartSerial = 57,
        [Description("LT:O.PartInventoryAdjustment")]
        PartInventoryAdjustment = 58,
        [Description("LT:O.PartInventoryAdjustmentItem")]
        PartInventoryAdjustmentItem = 59,
        [Description("LT:O.Priority")]
        Priority = 60,
        [Description("LT:O.UserSkill")]
        UserSkill = 61,
        [Description("LT:O.WorkorderStatus")]
        WorkorderStatus = 62,
        [Description("LT:O.UserCertification")]
        UserCertification = 63,
        [Description("LT:O.ClientNoteType")]
        ClientNoteType = 64,
        [Description("LT:O.SecurityGroup")]
        SecurityGroup = 65,
        [Description("LT:O.PurchaseOrderReceiptItem")]
        PurchaseOrderReceiptItem = 66,
        [Description("LT:O.PartByWarehouseInventory")]
        PartByWarehouseInventory = 67,
        [Description("LT:O.Report")]
        Report = 68,
        [Description("LT:O.WorkorderQuoteTemplate")]
        WorkorderQuoteTemplate = 69,
        [Description("LT:O.WorkorderServiceTemplate")]
        WorkorderServiceTemplate = 70,
        [Description("LT:O.WorkorderPreventiveMaintenanceTemplate")]
        WorkorderPreventiveMaintenanceTemplate = 71,
        [Description("LT:O.WikiPage")]
        WikiPage = 72,
        [Description("LT:O.GridFilter")]
        GridFilter = 73,
        [Description("LT:O.NotifySubscription")]
        NotifySubscription = 74,
        [Description("LT:O.PurchaseOrderReceipt")]
        PurchaseOrderReceipt = 75,
        [Description("LT:O.Notification")]
        Notification = 76,
        /// <summary>
        /// Schedule takes its description from the UI.Go group and FollowUp from the
        /// ScheduleMarker.Label group, not from the O. group the other members use.
        /// </summary>
        [Description("LT:UI.Go.Schedule")]
        Schedule = 77,
        [Description("LT:O.WorkorderItemTask")]
        WorkorderItemTask = 78,
        [Description("LT:O.WorkorderItemUnit")]
        WorkorderItemUnit = 79,
        [Description("LT:ScheduleMarker.Label.FollowUp")]
        FollowUp = 80,
        /// <summary>
        /// IntegrationModule has no Description attribute, so attribute lookups find nothing for
        /// 81; no member has 82, and Maintenance follows at 83.
        /// </summary>
        IntegrationModule = 81,
        [Description("LT:O.Maintenance")]
        Maintenance = 83,
    }


    /// <summary>
    /// The event enums start at 1, so 0, their default value, names no member in any of them.
    /// </summary>
    public enum ScheduleMarkerEvent
    {
        [Description("LT:ScheduleMarker.Label.Event.Created")]
        Created = 1,

        /// <summary>
        /// PendingAlert is 256 here and also in WorkorderItemScheduledUserEvent, so the same number
        /// appears in two event enums; a bare integer does not say which enum it belongs to.
        /// </summary>
        [Description("LT:ScheduleMarker.Label.Event.PendingAlert")]
        PendingAlert = 256,
    }

    public enum WorkorderEvent
    {
        [Description("LT:Workorder.Label.Event.Status")]
        Status = 1,

        [Description("LT:Workorder.Label.Event.CloseByDatePassed")]
        CloseByDatePassed = 2,

        [Description("LT:Workorder.Label.Event.QuoteUpdated")]
        QuoteUpdated = 3,
    }

    public enum WorkorderItemOutsideServiceEvent
    {
        [Description("LT:WorkorderItemOutsideService.Label.Event.UnitBackFromService")]
        UnitBackFromService = 1,

        [Description("LT:WorkorderItemOutsideService.Label.Event.UnitNotBackFromServiceByETA")]
        UnitNotBackFromServiceByETA = 2,
    }

    /// <summary>
    /// Only one member, PartsReceived = 1.
    /// </summary>
    public enum WorkorderItemPartRequestEvent
    {
        [Description("LT:WorkorderItemPartRequest.Label.Event.PartsReceived")]
        PartsReceived = 1,

    }

    public enum WorkorderItemScheduledUserEvent
    {
        [Description("LT:WorkorderItemScheduledUser.Label.Event.CreatedUpdated")]
        CreatedUpdated = 1,

        [Description("LT:WorkorderItemScheduledUser.Label.Event.PendingAlert")]
        PendingAlert = 256,
    }

    public enum ServiceBankEvent
    {
        [Description("LT:ServiceBank.Label.Event.IncidentsBalanceZero")]
        IncidentsBalanceZero = 1,
        [Description("LT:ServiceBank.Label.Event.HoursBalanceZero")]
        HoursBalanceZero = 2,
        [Description("LT:ServiceBank.Label.Event.CurrencyBalanceZero")]
        CurrencyBalanceZero = 3,
    }

    public enum MemoEvent
    {
        [Description("LT:Memo.Label.Event.Created")]
        Created = 1
    }
    public enum UserEvent
    {
        [Description("LT:User.Label.Event.QuickNotification")]
        QuickNotification = 1
    }



    /// <summary>
    /// RateTypes has no 0 member, so default(RateTypes) is an unnamed value.
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum RateTypes
    {
        [Description("LT:Rate.Label.RateType.Service")]
        Service = 1,
        [Description("LT:Rate.Label.RateType.Travel")]
        Travel = 2
    }
    public enum UserTypes
    {
        [Description("LT:UserTypes.Label.Administrator")]
        Administrator = 1,
        [Description("LT:UserTypes.Label.Schedulable")]
        Schedulable = 2,
        [Description("LT:UserTypes.Label.NonSchedulable")]
        NonSchedulable = 3,
        [Description("LT:UserTypes.Label.Client")]
        Client = 4,
        [Description("LT:UserTypes.Label.HeadOffice")]
        HeadOffice = 5,
        /// <summary>
        /// UTILITY is the only Description text in this file without the LT: prefix.
        /// </summary>
        [Description("UTILITY")]
        Utility = 6,
    }





    /// <summary>
    /// Only None is numbered explicitly; Expired and Active take 2 and 3 by counting on from it, so
    /// inserting a member after None would shift them, and 0 names no member.
    /// </summary>
    public enum WarrantyStatus
    {
        None = 1,
        Expired,
        Active
    }
    /// <summary>
    /// None is 0; the rate units then run 1 to 6 as the unit of time grows from hours to years.
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum LoanItemRates
    {
        [Description("LT:LoanItem.Label.RateNone")]
        None = 0,
        [Description("LT:LoanItem.Label.RateHour")]
        Hours = 1,
        [Description("LT:LoanItem.Label.RateHalfDay")]
        HalfDays = 2,
        [Description("LT:LoanItem.Label.RateDay")]
        Days = 3,
        [Description("LT:LoanItem.Label.RateWeek")]
        Weeks = 4,
        [Description("LT:LoanItem.Label.RateMonth")]
        Months = 5,
        [Description("LT:LoanItem.Label.RateYear")]
        Years = 6,
    }

    /// <summary>
    /// Like PartDisplayFormats, this enum has no member equal to 2; FirstLast is 1 and Initials is
    /// 3.
    /// </summary>
    public enum ScheduleableUserNameDisplayFormats
    {
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.LastFirst")]
        LastFirst = 0,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.FirstLast")]
        FirstLast = 1,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.Initials")]
        Initials = 3,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.EmployeeNumberFirstLast")]
        EmployeeNumberFirstLast = 4,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.EmployeeNumberInitials")]
        EmployeeNumberInitials = 5,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.RegionLastFirst")]
        RegionLastFirst = 6,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.RegionFirstLast")]
        RegionFirstLast = 7,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.FirstLastRegion")]
        FirstLastRegion = 8,
        [Description("LT:ScheduleableUserNameDisplayFormats.Label.LastFirstRegion")]
        LastFirstRegion = 9
    }

    [TypeConverter(typeof(EnumDescConverter))]
    public enum VendorTypes
    {
        /// <summary>
        /// All has no Description, unlike the other vendor types, so describing 0 through the
        /// attribute finds none.
        /// </summary>
        All = 0,
        [Description("LT:Vendor.Label.VendorType.Manufacturer")]
        Manufacturer = 1,
        [Description("LT:Vendor.Label.VendorType.Wholesaler")]
        Wholesaler = 2,
        [Description("LT:Vendor.Label.VendorType.Shipper")]
        Shipper = 3,
        [Description("LT:Vendor.Label.VendorType.ThirdPartyRepair")]
        ThirdPartyRepair = 4,
        [Description("LT:Vendor.Label.VendorType.SubContractor")]
        SubContractor = 5,
    }

    /// <summary>
    /// The levels run 1 to 4, each granting one more kind of access than the one below it (none,
    /// read, write, delete); 0 names no level.
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum SecurityLevelTypes
    {
        [Description("LT:SecurityLevelTypes.Label.NoAccess")]
        NoAccess = 1,
        [Description("LT:SecurityLevelTypes.Label.ReadOnly")]
        ReadOnly = 2,
        [Description("LT:SecurityLevelTypes.Label.ReadWrite")]
        ReadWrite = 3,
        [Description("LT:SecurityLevelTypes.Label.ReadWriteDelete")]
        ReadWriteDelete = 4,
    }

    /// <summary>
    /// Neither delivery enum carries Description attributes or a converter.
    /// </summary>
    public enum NotifyDeliveryMethods
    {
        PopUp = 1,
        SMTP = 2,
        SMS = 3,
        Memo = 4,
    }
    public enum NotifyDeliveryMessageFormats
    {
        Brief = 1,
        Full = 2,
    }

    /// <summary>
    /// Open states are 1 to 3 and closed states 4 to 6, so, for example, ClosedPartialReceived (4)
    /// is the first value above 3 and every closed state is greater than every open one.
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum PurchaseOrderStatus
    {
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.OpenNotYetOrdered")]
        OpenNotYetOrdered = 1,
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.OpenOrdered")]
        OpenOrdered = 2,
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.OpenPartialReceived")]
        OpenPartialReceived = 3,
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.ClosedPartialReceived")]
        ClosedPartialReceived = 4,
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.ClosedFullReceived")]
        ClosedFullReceived = 5,
        [Description("LT:PurchaseOrder.Label.PurchaseOrderStatus.ClosedNoneReceived")]
        ClosedNoneReceived = 6,
    }

    /// <summary>
    /// Numbered 1 to 3 with no 0 member and no descriptions.
    /// </summary>
    public enum WorkorderItemPartDiscountTypes
    {
        Manual = 1,
        Contract = 2,
        Other = 3,
    }

    /// <summary>
    /// Complete and NotApplicable take 2 and 3 implicitly after Incomplete = 1.
    /// </summary>
    public enum WorkorderItemTaskCompletionTypes
    {
        Incomplete = 1,
        Complete,
        NotApplicable
    }



    /// <summary>
    /// Source kinds run 1 to 5; 0 names none.
    /// </summary>
    public enum ScheduleMarkerSourceTypes
    {
        Global = 1,
        Regional = 2,
        User = 3,
        DispatchZone = 4,
        ScheduleableUserGroup = 5,
    }


    /// <summary>
    /// None is 0, so default(ScheduleViews) is None.
    /// </summary>
    public enum ScheduleViews
    {
        None = 0,
        SingleDay = 1,
        WorkWeek = 2,
        Week = 3,
        Month = 4,
    }

    /// <summary>
    /// Each template type is its plain type plus 3: Service 1 and TemplateService 4,
    /// PreventiveMaintenance 2 and TemplatePreventiveMaintenance 5, Quote 3 and TemplateQuote 6;
    /// Unknown is 0.
    /// </summary>
    public enum WorkorderTypes
    {
        Unknown = 0,
        Service = 1,
        PreventiveMaintenance = 2,
        Quote = 3,
        TemplateService = 4,
        TemplatePreventiveMaintenance = 5,
        TemplateQuote = 6
    }

    [TypeConverter(typeof(EnumDescConverter))]
    public enum WorkorderQuoteStatusTypes
    {
        /// <summary>
        /// NotSet is 0 with no Description; the remaining members have no explicit numbers, so they
        /// count on from it: InProgress 1, Submitted 2, Awarded 3, NotAwarded 4, New 5, NotAwarded2
        /// 6.
        /// </summary>
        NotSet = 0,
        [Description("LT:WorkorderQuoteStatusTypes.Label.InProgress")]
        InProgress,
        [Description("LT:WorkorderQuoteStatusTypes.Label.Submitted")]
        Submitted,
        [Description("LT:WorkorderQuoteStatusTypes.Label.Awarded")]
        Awarded,
        [Description("LT:WorkorderQuoteStatusTypes.Label.NotAwarded")]
        NotAwarded,
        [Description("LT:WorkorderQuoteStatusTypes.Label.New")]
        New,
        /// <summary>
        /// Because these values are implicit, inserting a member anywhere above shifts every later
        /// one; for example, a new member after Awarded would move NotAwarded from 4 to 5.
        /// </summary>
        [Description("LT:WorkorderQuoteStatusTypes.Label.NotAwarded2")]
        NotAwarded2
    }

}
