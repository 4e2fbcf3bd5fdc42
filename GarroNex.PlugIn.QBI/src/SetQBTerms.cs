using System;
using System.Data;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Settings dialog: picks one row of the cache table the caller hands in (QBTerms) and answers
	/// its QuickBooks ID (SelectedQBTerm).
	/// </summary>
	public class SetQBTerms : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboPick;
		private DataTable _table;
		private string _selected = "";

		public SetQBTerms()
		{
			cboPick = AddPicker("QuickBooks terms", 299);
			this.Name = "SetQBTerms";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			FillPicker(cboPick, _table, _selected);
		}

		public DataTable QBTerms { set { _table = value; } }

		public string SelectedQBTerm
		{
			get { return PickedID(cboPick); }
			set { _selected = value; }
		}
	}
}
