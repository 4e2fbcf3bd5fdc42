using System;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>Settings step that only informs: the title and description, and OK.</summary>
	public class SetInfoOnly : GarroNex.PlugIn.QBI.SetBase
	{
		public SetInfoOnly()
		{
			btnCancel.Visible = false;
			this.Name = "SetInfoOnly";
		}
	}
}
