using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Asks to confirm linking the GarroNex objects listed in DTRows to the QuickBooks record
	/// named in ToLabel: OK links, Cancel does nothing.
	/// </summary>
	public class LinkAyaObjectToQBConfirm : System.Windows.Forms.Form
	{
		protected Label lblTo;
		protected DataGridView grdRows;
		private Button btnOK;
		private Button btnCancel;

		public LinkAyaObjectToQBConfirm()
		{
			lblTo = new Label();
			lblTo.Location = new Point(12, 12);
			lblTo.Size = new Size(460, 36);
			grdRows = new DataGridView();
			grdRows.Location = new Point(12, 52);
			grdRows.Size = new Size(460, 260);
			grdRows.AllowUserToAddRows = false;
			grdRows.AllowUserToDeleteRows = false;
			grdRows.RowHeadersVisible = false;
			grdRows.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			grdRows.ReadOnly = true;
			btnOK = new Button();
			btnOK.Text = "OK";
			btnOK.DialogResult = DialogResult.OK;
			btnOK.Location = new Point(296, 322);
			btnOK.Size = new Size(85, 28);
			btnCancel = new Button();
			btnCancel.Text = "Cancel";
			btnCancel.DialogResult = DialogResult.Cancel;
			btnCancel.Location = new Point(387, 322);
			btnCancel.Size = new Size(85, 28);
			this.Controls.AddRange(new Control[] { lblTo, grdRows, btnOK, btnCancel });
			this.AcceptButton = btnOK;
			this.CancelButton = btnCancel;
			this.ClientSize = new Size(484, 362);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Link to QuickBooks";
			this.Name = "LinkAyaObjectToQBConfirm";
		}

		public string ToLabel { set { lblTo.Text = value; } }

		public DataTable DTRows
		{
			get { return grdRows.DataSource as DataTable; }
			set { grdRows.DataSource = value; }
		}
	}
}
