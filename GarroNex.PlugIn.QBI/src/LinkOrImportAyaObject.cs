/*
 * Builds a modal dialog that shows one local object, a drop-down of QuickBooks records to link it
 * to, and an optional export button. The caller sets QBItems, AyaItem and CanImport before showing
 * it, and QBItems is bound only in OnLoad. Link and export both go through Finish, which records
 * the choice string and closes with OK, while Cancel leaves Choice at its default.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Resources;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// For a GarroNex object that is not linked: pick the QuickBooks record to link it to, or
	/// (when CanImport) export it to QuickBooks. The caller sets QBItems, AyaItem and CanImport,
	/// then reads Choice, and SelectedQBItem / SelectedQBItemName when it linked.
	/// </summary>
	public class LinkOrImportAyaObject : System.Windows.Forms.Form
	{
		private Label lblAyaItem;
		private ComboBox cboQBItems;
		private Button btnLink;
		private Button btnImport;
		private Button btnCancel;
		private DataTable _items;
		/// <summary>
		/// Stays "Cancel" unless Finish runs, so closing with the Cancel button or the window frame
		/// reports Cancel.
		/// </summary>
		private string _choice = "Cancel";

		public LinkOrImportAyaObject()
		{
			lblAyaItem = new Label();
			lblAyaItem.Location = new Point(12, 12);
			lblAyaItem.Size = new Size(460, 36);
			Label lblPick = new Label();
			lblPick.Text = "Link to this QuickBooks record:";
			lblPick.Location = new Point(12, 52);
			lblPick.Size = new Size(460, 18);
			cboQBItems = new ComboBox();
			// DropDownList lets the user pick only bound rows and never type a value.
			cboQBItems.DropDownStyle = ComboBoxStyle.DropDownList;
			cboQBItems.Location = new Point(12, 72);
			cboQBItems.Size = new Size(460, 24);
			cboQBItems.MaxDropDownItems = 16;
			btnLink = new Button();
			btnLink.Text = "Link";
			btnLink.Location = new Point(205, 110);
			btnLink.Size = new Size(85, 28);
			btnLink.Click += delegate { Finish("Link"); };
			btnImport = new Button();
			btnImport.Text = "Export to QuickBooks";
			btnImport.Location = new Point(12, 110);
			btnImport.Size = new Size(150, 28);
			// Export reports a StringTable string while Link reports the literal "Link", so the
			// caller must compare Choice with these same values.
			btnImport.Click += delegate { Finish(StringTable.GetString(1356)); };
			btnCancel = new Button();
			btnCancel.Text = "Cancel";
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Location = new Point(387, 110);
			btnCancel.Size = new Size(85, 28);
			this.Controls.AddRange(new Control[] { lblAyaItem, lblPick, cboQBItems, btnLink, btnImport, btnCancel });
			this.AcceptButton = btnLink;
			this.CancelButton = btnCancel;
			this.ClientSize = new Size(484, 150);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Link or export";
			this.Name = "LinkOrImportAyaObject";
		}

		private void Finish(string choice)
		{
			_choice = choice;
			// Setting DialogResult before Close makes ShowDialog return OK.
			DialogResult = DialogResult.OK;
			Close();
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			// First column the QuickBooks ID, second the name, as in every cache table.
			if (_items != null)
			{
				// Binding by column position lets the table's column names vary, as long as the ID
				// comes first and the name second.
				cboQBItems.DisplayMember = _items.Columns[1].ColumnName;
				cboQBItems.ValueMember = _items.Columns[0].ColumnName;
				cboQBItems.DataSource = _items.DefaultView;
			}
		}

		public DataTable QBItems { set { _items = value; } }

		public string AyaItem { set { lblAyaItem.Text = "GarroNex: " + value; } }

		public bool CanImport { set { btnImport.Visible = value; } }

		public string Choice { get { return _choice; } }

		public string SelectedQBItem
		{
			// Empty when nothing is bound or selected.
			get { return cboQBItems.SelectedValue == null ? "" : cboQBItems.SelectedValue.ToString(); }
		}

		public string SelectedQBItemName
		{
			get { return cboQBItems.SelectedIndex < 0 ? "" : cboQBItems.GetItemText(cboQBItems.SelectedItem); }
		}
	}
}
