using System;
using System.Data;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Lists the GarroNex objects linked to one QuickBooks record (DTRows: ID, name, linked);
	/// clearing a row's linked box and choosing OK tells the caller to unlink it.
	/// </summary>
	public class QBMapDetails : GarroNex.PlugIn.QBI.LinkAyaObjectToQBConfirm
	{
		public QBMapDetails()
		{
			grdRows.ReadOnly = false;
			grdRows.DataBindingComplete += new DataGridViewBindingCompleteEventHandler(grdRows_DataBindingComplete);
			this.Text = "QuickBooks map details";
			this.Name = "QBMapDetails";
		}

		private void grdRows_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
		{
			// The ID column stays hidden and only the linked flag may be changed.
			foreach (DataGridViewColumn c in grdRows.Columns)
				c.ReadOnly = c.ValueType != typeof(bool);
			if (grdRows.Columns.Count > 0)
				grdRows.Columns[0].Visible = false;
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			// Ends an edit in progress so the last change reaches the table.
			grdRows.EndEdit();
			base.OnFormClosing(e);
		}
	}
}
