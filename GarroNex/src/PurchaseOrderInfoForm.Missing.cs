using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    /// <summary>The purchase order form's item grid handler that InitializeComponent subscribes and no file held.</summary>
    public partial class PurchaseOrderInfoForm
    {
        /// <summary>After an item's cell changes, the row is initialized again so part numbers, taxes and totals follow the edit.</summary>
        private void gridParts_AfterCellUpdated(object sender, CellEventArgs e)
        {
            if (e.Cell != null && e.Cell.Row != null)
                e.Cell.Row.Refresh(RefreshRow.FireInitializeRow);
        }
    }
}
