// CSV layouts of the pick-list imports (part assemblies, part categories, priorities, unit service
// types, work order statuses / categories / item types, rates), in the manner of csv.cs; the
// shipped sources hold only the client, part and unit layouts.
using FileHelpers;

namespace GarroNex.PlugIn.ImportExportCSV
{
    #region FHNameDescription
    /// <summary>
    /// Name, then an optional description (kept where the record has one).
    /// </summary>
    [IgnoreEmptyLines(), DelimitedRecord(",")]
    public sealed class FHNameDescription
    {
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Name;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Description;
    }
    #endregion

    #region FHRate
    [IgnoreEmptyLines(), DelimitedRecord(",")]
    public sealed class FHRate
    {
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both)]
        public string Name;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Description;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string AccountNumber;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Cost;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Charge;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string ContractRate;
        /// <summary>Service or Travel.</summary>
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string RateType;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string UnitChargeDescription;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string ClientGroup;
        [FieldQuoted('"', QuoteMode.OptionalForBoth), FieldTrim(TrimMode.Both), FieldOptional]
        public string Region;
    }
    #endregion
}
