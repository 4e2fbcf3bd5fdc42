using System;
using System.Data;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Settings dialog: picks one row of the cache table the caller hands in (QBClasses) and answers
	/// its QuickBooks ID (SelectedQBClass).
	/// </summary>
	public class SetQBClass : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboPick;
		private DataTable _table;
		private string _selected = "";

		public SetQBClass()
		{
			cboPick = AddPicker("QuickBooks class", 299);
			this.Name = "SetQBClass";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			FillPicker(cboPick, _table, _selected);
		}

		public DataTable QBClasses { set { _table = value; } }

		public string SelectedQBClass
		{
			get { return PickedID(cboPick); }
		}
	}
}
