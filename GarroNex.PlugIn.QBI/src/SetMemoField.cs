using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>Settings dialog: one yes/no option (FillMemoField) shown as a check box.</summary>
	public class SetMemoField : GarroNex.PlugIn.QBI.SetBase
	{
		private CheckBox chkOption;

		public SetMemoField()
		{
			chkOption = AddCheck("Fill the invoice \"Memo\" field with the user name and work order numbers", 299);
			this.Name = "SetMemoField";
		}

		public bool FillMemoField
		{
			get { return chkOption.Checked; }
			set { chkOption.Checked = value; }
		}
	}
}
