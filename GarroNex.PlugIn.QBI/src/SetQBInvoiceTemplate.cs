using System;
using System.Data;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Settings dialog: picks one row of the cache table the caller hands in (QBInvoiceTemplates) and answers
	/// its QuickBooks ID (SelectedQBInvoiceTemplate).
	/// </summary>
	public class SetQBInvoiceTemplate : GarroNex.PlugIn.QBI.SetBase
	{
		private ComboBox cboPick;
		private DataTable _table;
		private string _selected = "";

		public SetQBInvoiceTemplate()
		{
			cboPick = AddPicker("QuickBooks invoice template", 299);
			this.Name = "SetQBInvoiceTemplate";
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			FillPicker(cboPick, _table, _selected);
		}

		public DataTable QBInvoiceTemplates { set { _table = value; } }

		public string SelectedQBInvoiceTemplate
		{
			get { return PickedID(cboPick); }
			set { _selected = value; }
		}
	}
}
