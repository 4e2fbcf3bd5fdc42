using System;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
	/// <summary>
	/// Shows one GarroNex object of the map and what it is linked to; a linked
	/// object can be unlinked by clearing IsLinked and choosing OK.
	/// </summary>
	public class AyaMapDetails : System.Windows.Forms.Form
	{
		private Label lblObject;
		private Label lblLinkedTo;
		private CheckBox chkLinked;
		private Button btnOK;
		private Button btnCancel;

		public AyaMapDetails()
		{
			lblObject = new Label();
			lblObject.Location = new Point(12, 12);
			lblObject.Size = new Size(420, 36);
			lblLinkedTo = new Label();
			lblLinkedTo.Location = new Point(12, 52);
			lblLinkedTo.Size = new Size(420, 36);
			chkLinked = new CheckBox();
			chkLinked.Text = "Linked (clear to unlink)";
			chkLinked.Location = new Point(12, 92);
			chkLinked.Size = new Size(420, 24);
			btnOK = new Button();
			btnOK.Text = "OK";
			btnOK.DialogResult = DialogResult.OK;
			btnOK.Location = new Point(256, 128);
			btnOK.Size = new Size(85, 28);
			btnCancel = new Button();
			btnCancel.Text = "Cancel";
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Location = new Point(347, 128);
			btnCancel.Size = new Size(85, 28);
			this.Controls.AddRange(new Control[] { lblObject, lblLinkedTo, chkLinked, btnOK, btnCancel });
			this.AcceptButton = btnOK;
			this.CancelButton = btnCancel;
			this.ClientSize = new Size(444, 168);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Map details";
			this.Name = "AyaMapDetails";
		}

		public string ObjectDescription { set { lblObject.Text = "GarroNex: " + value; } }
		public string LinkedToDescription { set { lblLinkedTo.Text = "Linked to: " + value; } }

		/// <summary>Only a link can be removed here; an unlinked object stays unlinked.</summary>
		public bool IsLinked
		{
			get { return chkLinked.Checked; }
			set { chkLinked.Checked = value; chkLinked.Enabled = value; }
		}
	}
}
