using System;
using System.Data;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Settings dialog: picks one row of the cache table the caller hands in (QBItems) and answers
	/// its QuickBooks ID (SelectedQBItem).
	/// </summary>
	public class SetQBChargeAs : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboPick;
		private DataTable _table;
		private string _selected = "";

		public SetQBChargeAs()
		{
			cboPick = AddPicker("QuickBooks item", 299);
			this.Name = "SetQBChargeAs";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			FillPicker(cboPick, _table, _selected);
		}

		public DataTable QBItems { set { _table = value; } }

		public string SelectedQBItem
		{
			get { return PickedID(cboPick); }
			set { _selected = value; }
		}
	}
}
