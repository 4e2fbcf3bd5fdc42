/*
 * Turns localized text keys into the integer values of several enums: purchase order status, day
 * of week, units of time, vendor types, client service request status and priority, user types,
 * workorder quote status and loan item rates. Convert is one flat switch with one or more keys per
 * enum member. Every key must match exactly, and anything it does not list comes back as -1. The
 * class holds no state, so calls can come in any order.
 */
using System;
using GARRATO.GarroNex.BLL;
using GARRATO.GarroNex.DAL;
using ADL = GARRATO.GarroNex.DAL;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Converts Localized text keys to enum values ONLY Server side converter!
    /// </summary>
    public sealed class AyaEnumConverter
    {

        /// <summary>
        /// Given a key in localizedtextkeys file return corresponding enum value
        /// </summary>
        /// <param name="LocalizedTextKey">String to convert</param>
        /// <returns>int of enum value selected </returns>
        public static int Convert(string LocalizedTextKey)
        {
            // C# string switches compare ordinally and case-sensitively, so a key that differs
            // only in letter case or spacing falls through to default. A null key also falls to
            // default and is not an error.
            switch (LocalizedTextKey)
            {
                // Purchase order status keys use the full
                // "PurchaseOrder.Label.PurchaseOrderStatus." prefix; the shorter
                // "PurchaseOrderStatus.ClosedFullReceived" would return -1.
                case "PurchaseOrder.Label.PurchaseOrderStatus.ClosedFullReceived":
                    return (int)PurchaseOrderStatus.ClosedFullReceived;
                case "PurchaseOrder.Label.PurchaseOrderStatus.ClosedNoneReceived":
                    return (int)PurchaseOrderStatus.ClosedNoneReceived;
                case "PurchaseOrder.Label.PurchaseOrderStatus.ClosedPartialReceived":
                    return (int)PurchaseOrderStatus.ClosedPartialReceived;
                case "PurchaseOrder.Label.PurchaseOrderStatus.OpenNotYetOrdered":
                    return (int)PurchaseOrderStatus.OpenNotYetOrdered;
                case "PurchaseOrder.Label.PurchaseOrderStatus.OpenOrdered":
                    return (int)PurchaseOrderStatus.OpenOrdered;
                case "PurchaseOrder.Label.PurchaseOrderStatus.OpenPartialReceived":
                    return (int)PurchaseOrderStatus.OpenPartialReceived;

                // "Any" maps to AnyDayOfWeek rather than to a real weekday, so callers get a
                // distinct value for "no particular day".
                case "UI.Label.Day.Any":
                    return (int)AyaDayOfWeek.AnyDayOfWeek;
                case "UI.Label.Day.Monday":
                    return (int)AyaDayOfWeek.Monday;
                case "UI.Label.Day.Tuesday":
                    return (int)AyaDayOfWeek.Tuesday;
                case "UI.Label.Day.Wednesday":
                    return (int)AyaDayOfWeek.Wednesday;
                case "UI.Label.Day.Thursday":
                    return (int)AyaDayOfWeek.Thursday;
                case "UI.Label.Day.Friday":
                    return (int)AyaDayOfWeek.Friday;
                case "UI.Label.Day.Saturday":
                    return (int)AyaDayOfWeek.Saturday;
                case "UI.Label.Day.Sunday":
                    return (int)AyaDayOfWeek.Sunday;

                // The TimeSpan keys cover only Minutes through Years; other units such as weeks
                // have no key here and return -1.
                case "UI.Label.TimeSpan.Minutes":
                    return (int)AyaUnitsOfTime.Minutes;
                case "UI.Label.TimeSpan.Hours":
                    return (int)AyaUnitsOfTime.Hours;
                case "UI.Label.TimeSpan.Days":
                    return (int)AyaUnitsOfTime.Days;
                case "UI.Label.TimeSpan.Months":
                    return (int)AyaUnitsOfTime.Months;
                case "UI.Label.TimeSpan.Years":
                    return (int)AyaUnitsOfTime.Years;


                // Two different keys fall through to the same Manufacturer value, so the mapping
                // is not one-to-one, and turning the number back into a key cannot tell which key
                // was given.
                case "Vendor.Label.VendorType.Manufacturer":
                case "Part.Label.ManufacturerID":
                    return (int)VendorTypes.Manufacturer;
                case "Vendor.Label.VendorType.Shipper":
                    return (int)VendorTypes.Shipper;
                case "Vendor.Label.VendorType.SubContractor":
                    return (int)VendorTypes.SubContractor;
                case "Vendor.Label.VendorType.ThirdPartyRepair":
                    return (int)VendorTypes.ThirdPartyRepair;
                case "Vendor.Label.VendorType.Wholesaler":
                    return (int)VendorTypes.Wholesaler;

                // The service request status and priority keys have no ".Label." segment, unlike
                // most other groups, and must be passed exactly as written.
                case "ClientServiceRequestStatus.Accepted":
                    return (int)ClientServiceRequestStatus.Accepted;
                case "ClientServiceRequestStatus.Declined":
                    return (int)ClientServiceRequestStatus.Declined;
                case "ClientServiceRequestStatus.Open":
                    return (int)ClientServiceRequestStatus.Open;
                case "ClientServiceRequestStatus.Closed":
                    return (int)ClientServiceRequestStatus.Closed;
                case "ClientServiceRequestPriority.ASAP":
                    return (int)ClientServiceRequestPriority.ASAP;
                case "ClientServiceRequestPriority.Emergency":
                    return (int)ClientServiceRequestPriority.Emergency;
                case "ClientServiceRequestPriority.NotUrgent":
                    return (int)ClientServiceRequestPriority.NotUrgent;


                //AyaUser
                case "UserTypes.Label.Administrator":
                    // The key ends in upper-case "UTILITY" while the enum member is Utility;
                    // because matching is case-sensitive, "UserTypes.Label.Utility" would return
                    // -1.
                    return (int)UserTypes.Administrator;
                case "UserTypes.Label.Schedulable":
                    return (int)UserTypes.Schedulable;
                case "UserTypes.Label.NonSchedulable":
                    return (int)UserTypes.NonSchedulable;
                case "UserTypes.Label.Client":
                    return (int)UserTypes.Client;
                case "UserTypes.Label.HeadOffice":
                    return (int)UserTypes.HeadOffice;
                case "UserTypes.Label.UTILITY":
                    return (int)UserTypes.Utility;

                //AyaWorkorderQuote


                case "WorkorderQuoteStatusTypes.Label.Awarded":
                    return (int)WorkorderQuoteStatusTypes.Awarded;
                case "WorkorderQuoteStatusTypes.Label.InProgress":
                    return (int)WorkorderQuoteStatusTypes.InProgress;
                case "WorkorderQuoteStatusTypes.Label.NotAwarded":
                    return (int)WorkorderQuoteStatusTypes.NotAwarded;
                case "WorkorderQuoteStatusTypes.Label.Submitted":
                    return (int)WorkorderQuoteStatusTypes.Submitted;
                case "WorkorderQuoteStatusTypes.Label.New":
                    return (int)WorkorderQuoteStatusTypes.New;
                case "WorkorderQuoteStatusTypes.Label.NotAwarded2":
                    // NotAwarded2 has its own key and its own enum member, separate from
                    // NotAwarded.
                    return (int)WorkorderQuoteStatusTypes.NotAwarded2;

                //LoanItem
                case "LoanItem.Label.RateNone":
                    // The loan rate keys are singular ("RateHour") while the members they map to
                    // are plural (Hours), for example "LoanItem.Label.RateHalfDay" gives HalfDays.
                    return (int)LoanItemRates.None;
                case "LoanItem.Label.RateHour":
                    return (int)LoanItemRates.Hours;
                case "LoanItem.Label.RateHalfDay":
                    return (int)LoanItemRates.HalfDays;
                case "LoanItem.Label.RateDay":
                    return (int)LoanItemRates.Days;
                case "LoanItem.Label.RateWeek":
                    return (int)LoanItemRates.Weeks;
                case "LoanItem.Label.RateMonth":
                    return (int)LoanItemRates.Months;
                case "LoanItem.Label.RateYear":
                    return (int)LoanItemRates.Years;

                // Every unlisted, empty or null key ends here, so callers must check for -1 before
                // casting the result to an enum.
                default:

                    return -1;
            } //end switch statement
        } //end function Convert



    } //end class AyaEnumConverter
}
