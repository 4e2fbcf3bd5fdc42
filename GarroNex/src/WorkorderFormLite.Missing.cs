using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.Misc;

namespace GarroNex
{
    // Members the Lite work order form's files use and no file holds. Its control fields are
    // the ones WorkorderFormLite.cs declares, joined to the short names the other parts used in
    // declaration order; one label the order has past label7 was not declared.
    public partial class WorkorderFormLite : Form
    {
        private UltraLabel label10;                          // name and address of the client

        // The layout key of the items grid, the one SaveGridLayouts saves it under.
        private static readonly string GRIDLAYOUTKEY = global::A.W.A(35367);

        /// <summary>
        /// Idle handler: keeps the tools and fields read-only while the work order is completed,
        /// closed or only readable; SetReadOnly redoes nothing while that state is unchanged.
        /// </summary>
        private void OnApplicationIdle(object sender, EventArgs e)
        {
            SetReadOnly(workorder.ServiceCompleted || workorder.Closed || workorder.Rights == SecurityLevelTypes.ReadOnly, false);
        }

        private void OnMainNoteRowResize(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            SetGridHeight();
        }

        // The labor grid's delete button, as the scheduled users and parts grids have theirs.
        private void OnHistoryNoteClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            if (e.Cell.Column.Key == "Delete")
                ultraGrid7.DisplayLayout.ActiveRow.Delete();
        }

        // A part row becoming active commits the edits of the row left.
        private void OnPartBeforeRowActivate(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            dataGrid1.UpdateData();
        }
    }

    public partial class Util
    {
        /// <summary>Format of currency columns (the Lite form's part prices), as other grids format money.</summary>
        public static string CurrencyMaskEdit
        {
            get { return "c"; }
        }
    }
}
