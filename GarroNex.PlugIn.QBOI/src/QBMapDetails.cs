using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Lists the GarroNex objects linked to one accounting record (DTRows: ID, name, linked) under
    /// the ToLabel caption; clearing a row's linked box and choosing OK tells the caller to unlink it.
    /// Shared by the QuickBooks desktop (GarroNex.PlugIn.QBI) and Peachtree (GarroNex.PlugIn.PTI) plug-ins.
    /// </summary>
    public class QBMapDetails : LinkAyaObjectToQBConfirm
    {
        public QBMapDetails()
        {
            UltraGrid grid = (UltraGrid)this.Controls["dataGrid1"];
            grid.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            grid.InitializeLayout += delegate(object sender, InitializeLayoutEventArgs e)
            {
                // The ID column stays hidden and only the linked flag may be changed.
                foreach (UltraGridColumn c in e.Layout.Bands[0].Columns)
                    c.CellActivation = c.DataType == typeof(bool) ? Activation.AllowEdit : Activation.NoEdit;
                e.Layout.Bands[0].Columns[0].Hidden = true;
            };
            // Ends an edit in progress so the last change reaches the table.
            this.FormClosing += delegate { grid.UpdateData(); };
            this.Text = "Map details";
            this.Name = "QBMapDetails";
        }
    }
}
