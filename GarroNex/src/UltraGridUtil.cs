namespace GarroNex
{
    /// <summary>
    /// Column keys and number format of the work order's labor and travel grids, written from
    /// their callers (WorkorderForm): the keys are the bound properties of WorkorderItemLabor and
    /// WorkorderItemTravel, the bank image column and the delete button column.
    /// </summary>
    internal static class UltraGridUtil
    {
        /// <summary>Number format of the quantity columns.</summary>
        internal const string gridNumberFormatString = "#,##0.00";

        // Shared by both grids
        /// <summary>The bank image button column (see WorkorderForm.ShowBankColumn).</summary>
        internal const string grcst = "_linkbankimage";
        internal const string grcID = "ID";
        internal const string grcbanktransactionid = "ServiceBankID";
        /// <summary>The delete button column that Util.GridAddDeleteButton adds.</summary>
        internal static readonly string grcdelete = global::A.W.A(37621);

        // Labor grid
        internal const string grcserviceType = "ServiceRateID";
        internal const string grchours = "ServiceRateQuantity";

        // Travel grid
        internal const string grtuser = "UserID";
        internal const string grtserviceType = "TravelRateID";
        internal const string grthours = "TravelRateQuantity";
        internal const string grttotal = "NoChargeQuantity";
        internal const string grtExpense = "Distance";
        internal const string grtaxCodeId = "TaxRateSaleID";
        internal const string grctemU = "TravelDetails";
        /// <summary>Start and stop date columns (hidden for templates).</summary>
        internal const string grserviceType = "TravelStartDate";
        internal const string grserviceTypeID = "TravelStopDate";
    }
}
