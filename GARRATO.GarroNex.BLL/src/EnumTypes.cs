using System;
using System.ComponentModel;

//NOTE: These enums use a string to lookup the localized string table 
//You must add a table entry in the string tables for each new
//enum value
//In these files a special prefix string is used:
//"LT:" 
//This string tells the localizer to pass the remaining value after the : to 
//the localizer for a match

//The TypeConverterAttribute("EnumDescConverter") allows the enum to 
//query the string table for values

//Where there's a stored value, enums and constants are kept SINGULAR

//But be specific with the name such that "PartInventory"
//can be used going forwards and "PartInventoryJounral" etc
//would still be possble in the future

//IMPORTANT NOTE: After editing any value in this file, use MOVETOOL switch:
// -enums to regenerate enum header files for client lib AND server code



namespace GARRATO.GarroNex.BLL
{

    public enum ContactPhoneTypes
    { //Values are saved to the database, please do not change
        //If adding new types then add a new number AND chg the code in the Deserialize method of the ContactPhones class that 
        //converts them to make sure they are mapped properly when deserializing
        Unset = 0,
        Business = 1,
        Mobile = 4,
        Fax = 5,
        Pager = 6,
        Home = 8
    }


    public enum AddressTypes
    { //Values are saved to the database, please do not change
        Unset = 0,
        Postal = 1,
        Physical = 2
    }

    //-------------------------------------------------------
    //You'll need to change some code and some of these look-a-like enums if you add extra constants to Aya Day Of Week
    [TypeConverter(typeof(EnumDescConverter))]
    public enum AyaDayOfWeek
    {
        //nb: Monday is 3 due to SQL server funniness with sunday always being day one of the week no matter what
        [Description("LT:UI.Label.Day.Saturday")]
        Saturday = 1,
        [Description("LT:UI.Label.Day.Sunday")]
        Sunday = 2,
        [Description("LT:UI.Label.Day.Monday")]
        Monday = 3,
        [Description("LT:UI.Label.Day.Tuesday")]
        Tuesday = 4,
        [Description("LT:UI.Label.Day.Wednesday")]
        Wednesday = 5,
        [Description("LT:UI.Label.Day.Thursday")]
        Thursday = 6,
        [Description("LT:UI.Label.Day.Friday")]
        Friday = 7,
        [Description("LT:UI.Label.Day.Any")]
        AnyDayOfWeek = 8
    }
    //-------------------------------------------------------
    //You'll need to change some code and some of these look-a-like enums if you add extra constants to Aya Units Of Time
    [TypeConverter(typeof(EnumDescConverter))]
    public enum AyaUnitsOfTime
    {
        [Description("LT:UI.Label.TimeSpan.Seconds")]
        Seconds = 1,
        [Description("LT:UI.Label.TimeSpan.Minutes")]
        Minutes = 2,
        [Description("LT:UI.Label.TimeSpan.Hours")]
        Hours = 3,
        [Description("LT:UI.Label.TimeSpan.Days")]
        Days = 4,
        [Description("LT:UI.Label.TimeSpan.Weeks")]
        Weeks = 5,
        [Description("LT:UI.Label.TimeSpan.Months")]
        Months = 6,
        [Description("LT:UI.Label.TimeSpan.Years")]
        Years = 7
    }
    //-------------------------------------------------------
    //You'll need to change some code and some of these look-a-like enums if you add extra constants to Latitude Hemisphere
    [TypeConverter(typeof(EnumDescConverter))]
    public enum LatitudeHemisphere
    {
        [Description("LT:UI.Label.North")]
        North = 0,
        [Description("LT:UI.Label.South")]
        South = 1
    }
    //-------------------------------------------------------


    public enum CompareType
    { //Values are saved to the database, please do not change
        //WARNING: CHG TO THIS ENUM REQUIRE CHG TO report.cs file compare dialog results parse tables
        Default = 0,
        StringToDate = 1,
        StringToInt32 = 2,
        //Named by the web grid: a column whose filter offers no pick list of literal values
        NoLiteralPickListItems = 3
    }


    public enum ClientServiceRequestEvent
        {
        //Values are saved to the database, please do not change
        [Description("LT:ClientServiceRequest.Label.Event.Created")]
        Created = 1
    }



    public enum AyaFileType
    {
        Unknown = 0,
        EmbeddedWikiImage = 1,
        WikiFile = 2
    }


    [TypeConverter(typeof(EnumDescConverter))]
    public enum ClientServiceRequestPriority
    {//Values are saved to the database, please do not change
        [Description("LT:ClientServiceRequestPriority.NotUrgent")]
        NotUrgent = 0,
        [Description("LT:ClientServiceRequestPriority.ASAP")]
        ASAP = 1,
        [Description("LT:ClientServiceRequestPriority.Emergency")]
        Emergency = 2
    }

    [TypeConverter(typeof(EnumDescConverter))]
    public enum ClientServiceRequestStatus
    {//Values are saved to the database, please do not change
        [Description("LT:ClientServiceRequestStatus.Open")]
        Open = 0,
        [Description("LT:ClientServiceRequestStatus.Accepted")]
        Accepted = 1,
        [Description("LT:ClientServiceRequestStatus.Declined")]
        Declined = 2,
        [Description("LT:ClientServiceRequestStatus.Closed")]
        Closed = 3
    }

    /// <summary>
    /// This enum is for defining the coordinates type for display in MapIT
    /// </summary>
    [TypeConverter(typeof(EnumDescConverter))]
    public enum CoordinateTypes
    {//Values are saved to the database, please do not change
        [Description("LT:CoordinateTypes.Label.DecimalDegrees")]
        DecimalDegrees = 1,
        [Description("LT:CoordinateTypes.Label.DegreesDecimalMinutes")]
        DegreesDecimalMinutes = 2,
        [Description("LT:CoordinateTypes.Label.DegreesMinutesSeconds")]
        DegreesMinutesSeconds = 3
    }//eo enum

    /// <summary>
    /// This enum is for defining custom events for the client
    /// </summary>
    public enum ClientEvent
    {//Values are saved to the database, please do not change
        //NOTE     Also add/remove same as notifyeventtype and serverevent AND CONSIDER:SERVICE
        [Description("LT:Client.Label.Event.ContractExpire")]
        ContractExpire = 256
    }//eo enum


    public enum ClientNotifyEventType
        //The values are exposed to the message sent to client notification event block during
        //serverside notification, change lost could have requirement for client upgrades if
        //this was in use
        //NOTE: Also add/remove in same as ClientEvent and ServerEvent AND CONSIDER:SERVICE and UPDATE ClientEvents helper object
    {
        CSRAccepted = 1,
        CSRRejected = 2,
        NewWorkorder = 3,
        WorkorderStatusSet = 4,
        WorkorderClosed = 5,
        WorkorderFollowUp = 6,
        QuoteStatusSet = 7
    }


    public enum DisplayType
    { //Values are saved to the database, please do not change
        Hidden = 0,
        DateTime = 1,
        DateOnly = 2,
        TimeOnly = 3,
        Text = 4,
        WholeNumber = 5,
        TrueFalse = 6,
        Currency = 7,
        URL_Email = 8,
        Button = 9,
        GeoCoordinate = 10,
        DecimalNumber = 11,
        Percentage = 12,
        URL_Web = 13,
        URL_Document = 14,
        ListAyaDayOfWeek = 15,
        ListAyaUnitsOfTime = 16,
        ListPurchaseOrderStatus = 17,
        ListVendorTypes = 18,
        ListUsers = 19,
        ListUserTypes = 20,
        MultiLineText = 21,
        ListClientServiceRequestStatus = 22,
        ListClientServiceRequestPriority = 23,
        ListQuoteStatusTypes = 24,
        ListLoanItemRates = 25,
        SpecialControl = 99,
        //Named by the web grid's column switch; no property of this layer is shown as these yet
        DateTimeFormatLongWeekday = 100,
        CurrencyWholeNumber = 101,
        EditableText = 102,
        Link_WorkOrder = 103,
        Link_Calendar = 104,
        ValueList = 105,
        Tendency = 106,
        ServiceWorkorderStatus = 107,
        LookupList = 108,
        PartSupplyType = 109
    }


    public enum FormFieldDataTypes
    { //Values are saved to the database, please do not change
        //NOT IN USE YET
        DateTime = 1,
        DateOnly = 2,
        TimeOnly = 3,
        Text = 4,
        Number = 5,
        TrueFalse = 6,
        Currency = 7
    }
}
