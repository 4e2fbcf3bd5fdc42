using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>Settings dialog: one yes/no option (AutoClose) shown as a check box.</summary>
	public class SetAutoClose : GarroNex.PlugIn.QBI.SetBase
	{
		private CheckBox chkOption;

		public SetAutoClose()
		{
			chkOption = AddCheck("Close work orders automatically once they are invoiced", 299);
			this.Name = "SetAutoClose";
		}

		public bool AutoClose
		{
			get { return chkOption.Checked; }
			set { chkOption.Checked = value; }
		}
	}
}
