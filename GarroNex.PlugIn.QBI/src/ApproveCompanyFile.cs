using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Asks the user to confirm that the QuickBooks company file that is open is the one to link
	/// with: OK goes on, Cancel stops.
	/// </summary>
	public class ApproveCompanyFile : GarroNex.PlugIn.QBI.SetBase
	{
		private TextBox txtCompany;

		public ApproveCompanyFile()
		{
			DialogTitle = "QuickBooks company file";
			OptionTitle = "Is this the QuickBooks company to work with?";
			OptionDescription = "GarroNex is connected to the QuickBooks company below. Choose OK to work with it, or Cancel, open the right company file in QuickBooks and try again.";
			txtCompany = new TextBox();
			txtCompany.Multiline = true;
			txtCompany.ReadOnly = true;
			txtCompany.Location = new Point(13, 299);
			txtCompany.Size = new Size(613, 56);
			this.Controls.Add(txtCompany);
			this.Name = "ApproveCompanyFile";
		}

		private string _name = "", _path = "";

		public string QBCompanyName { set { _name = value; ShowCompany(); } }
		public string QBCompanyPath { set { _path = value; ShowCompany(); } }

		private void ShowCompany()
		{
			txtCompany.Text = "Company: " + _name + "\r\nFile: " + _path;
		}
	}
}
