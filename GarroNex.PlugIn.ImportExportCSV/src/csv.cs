/*
 * Describes three comma-separated text layouts, for clients, parts and units, that the FileHelpers
 * library maps to and from objects. Each public field is one column, taken in declaration order,
 * so reordering or inserting fields changes which column fills which field. Every field is a plain
 * string, so the engine does no number, date or flag conversion; any parsing of those values
 * happens outside these classes. The three record types share no state and are independent of one
 * another.
 */
using FileHelpers;

namespace GarroNex.PlugIn.ImportExportCSV
{
    #region FHClient
    /// <summary>
    /// Blank lines are skipped rather than read as records. Every field lacks FieldOptional, so
    /// each non-empty line must supply all 27 columns in this order, from Name through Region; a
    /// line with fewer columns fails to parse.
    /// </summary>
    [IgnoreEmptyLines(), DelimitedRecord(",")]
    public sealed class FHClient
    {
        /// <summary>
        /// OptionalForBoth lets a value be read with or without surrounding double quotes, and
        /// quotes it on write only when needed, for example when it contains a comma. TrimMode.Both
        /// strips whitespace on both sides, so " Smith " is read as "Smith". Every other field
        /// repeats this same pair of settings.
        /// </summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Name;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string MailAddress;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string MailCity;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string MailStateProvince;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string MailCountry;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string MailPostal;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DeliveryAddress;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DeliveryCity;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DeliveryStateProvince;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DeliveryCountry;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DeliveryPostal;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Contact;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string ContactNotes;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Phone1;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Phone2;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Phone3;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Phone4;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Phone5;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string EmailAddress;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string AccountNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string WebSite;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string GeneralNotes;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string TechNotes;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string PopupNotes;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string ClientGroup;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string DispatchZone;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Region;
    }
    #endregion

    #region FHPart
    /// <summary>
    /// Parts use the same comma-delimited, blank-line-skipping layout with 15 required columns,
    /// from Name through Notes, none optional.
    /// </summary>
    [IgnoreEmptyLines(), DelimitedRecord(",")]

    public sealed class FHPart
    {
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Name;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Number;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string UnitOfMeasure;
        /// <summary>
        /// Cost and Retail stay as text, so a value such as "12.50" is not checked as a number when
        /// a line is read.
        /// </summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Cost;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Retail;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Category;

        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string UPC;
        /// <summary>
        /// Kept as text like every other column, so no yes/no or true/false form is enforced when
        /// the line is read.
        /// </summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string TrackSerialNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string WholeSaler;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string WholeSalerNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string AlternativeWholeSaler;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string AlternativeWholeSalerNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Manufacturer;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string ManufacturerNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Notes;
    }
    #endregion

    #region FHUnit
    /// <summary>
    /// Units need only the first three columns, Serial, Client and UnitModel. The remaining seven
    /// fields are marked optional, so a line may stop early: "A1,Acme,X200" is accepted and leaves
    /// the missing fields unset.
    /// </summary>
    [IgnoreEmptyLines(), DelimitedRecord(",")]
    public sealed class FHUnit
    {
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Serial;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Client;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string UnitModel;
        /// <summary>
        /// Optional fields must all come after the required ones. Adding a required field below
        /// this point would break that rule and the engine would reject the layout.
        /// </summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Notes;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string PurchasedFromVendor;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string SalesReceiptNumber;
        /// <summary>
        /// The date is kept as raw text, so no date format is checked on read and whatever was in
        /// the column is what appears here.
        /// </summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string PurchasedDate;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Description;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Metered;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string WarrantyLength;
    }
    #endregion

}
