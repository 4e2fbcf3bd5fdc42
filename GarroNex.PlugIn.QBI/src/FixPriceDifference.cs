/*
 * Builds a fixed-size modal dialog with a description label and four radio options, each paired by
 * index with a StringTable string stored in its Tag. The caller sets PriceDescription, shows the
 * dialog and, after OK, reads SelectedResolution to learn which option's tag was checked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Resources;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Offers the ways to settle a part whose GarroNex price differs from its QuickBooks price;
	/// SelectedResolution answers the key of the chosen way, as the caller compares it.
	/// </summary>
	public class FixPriceDifference : System.Windows.Forms.Form
	{
		private Label lblDescription;
		/// <summary>
		/// Filled in the same order as the texts and keys arrays, so options[i] shows texts[i] and
		/// carries the string looked up for keys[i].
		/// </summary>
		private RadioButton[] options;
		private Button btnOK;
		private Button btnCancel;

		public FixPriceDifference()
		{
			lblDescription = new Label();
			lblDescription.Location = new Point(12, 12);
			lblDescription.Size = new Size(460, 48);
			this.Controls.Add(lblDescription);
			string[] texts = {
				"Use the GarroNex price on this invoice only",
				"Change the price on the work order",
				"Change the price on the work order and the part's retail price",
				"Change the QuickBooks item's price" };
			int[] keys = { 1292, 1307, 1320, 1339 };
			options = new RadioButton[texts.Length];
			for (int i = 0; i < texts.Length; i++)
			{
				options[i] = new RadioButton();
				options[i].Text = texts[i];
				// The Tag holds the looked-up string rather than the key, so SelectedResolution
				// returns text the caller can compare directly.
				options[i].Tag = StringTable.GetString(keys[i]);
				options[i].Location = new Point(12, 68 + i * 28);
				options[i].Size = new Size(460, 24);
				this.Controls.Add(options[i]);
			}
			// Checking the first option up front means a plain OK still returns a resolution.
			options[0].Checked = true;
			btnOK = new Button();
			btnOK.Text = "OK";
			btnOK.DialogResult = DialogResult.OK;
			btnOK.Location = new Point(296, 190);
			btnOK.Size = new Size(85, 28);
			btnCancel = new Button();
			btnCancel.Text = "Cancel";
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Location = new Point(387, 190);
			btnCancel.Size = new Size(85, 28);
			this.Controls.Add(btnOK);
			this.Controls.Add(btnCancel);
			this.AcceptButton = btnOK;
			this.CancelButton = btnCancel;
			this.ClientSize = new Size(484, 230);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Price difference";
			this.Name = "FixPriceDifference";
		}

		public string PriceDescription { set { lblDescription.Text = value; } }

		public string SelectedResolution
		{
			get
			{
				foreach (RadioButton r in options)
					if (r.Checked)
						return (string)r.Tag;
				// Reached only if no option is checked.
				return "";
			}
		}
	}
}
