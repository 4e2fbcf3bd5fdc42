using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>Settings dialog: one yes/no option (ToBePrinted) shown as a check box.</summary>
	public class SetToBePrinted : GarroNex.PlugIn.QBI.SetBase
	{
		private CheckBox chkOption;

		public SetToBePrinted()
		{
			chkOption = AddCheck("Mark invoices \"To be printed\"", 299);
			this.Name = "SetToBePrinted";
		}

		public bool ToBePrinted
		{
			get { return chkOption.Checked; }
			set { chkOption.Checked = value; }
		}
	}
}
