using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
	/// <summary>
	/// Base of the settings dialogs: a title, a description of the option, and OK / Cancel.
	/// Derived dialogs add their own editor in the free band below the description and override
	/// btnOK_Click; closing the window any other way answers Cancel.
	/// </summary>
	public class SetBase : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label lblOptionTitle;
		private System.Windows.Forms.Label lblOptionDescription;
		protected System.Windows.Forms.Button btnOK;
		protected System.Windows.Forms.Button btnCancel;

		private bool _closingHandled = false;

		public SetBase()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.lblOptionTitle = new System.Windows.Forms.Label();
			this.lblOptionDescription = new System.Windows.Forms.Label();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.lblOptionTitle.Font = new System.Drawing.Font(System.Drawing.SystemFonts.DefaultFont, System.Drawing.FontStyle.Bold);
			this.lblOptionTitle.Location = new System.Drawing.Point(13, 13);
			this.lblOptionTitle.Size = new System.Drawing.Size(613, 24);
			this.lblOptionDescription.Location = new System.Drawing.Point(13, 45);
			this.lblOptionDescription.Size = new System.Drawing.Size(613, 240);
			this.btnOK.Text = "OK";
			this.btnOK.Location = new System.Drawing.Point(430, 365);
			this.btnOK.Size = new System.Drawing.Size(95, 30);
			this.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Location = new System.Drawing.Point(531, 365);
			this.btnCancel.Size = new System.Drawing.Size(95, 30);
			this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(637, 408);
			this.Controls.Add(this.lblOptionTitle);
			this.Controls.Add(this.lblOptionDescription);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Name = "SetBase";
			this.ResumeLayout(false);
		}

		public string DialogTitle { get { return this.Text; } set { this.Text = value; } }
		public string OptionTitle { get { return lblOptionTitle.Text; } set { lblOptionTitle.Text = value; } }
		public string OptionDescription { get { return lblOptionDescription.Text; } set { lblOptionDescription.Text = value; } }

		/// <summary>Set by a derived OK handler before it closes the dialog itself.</summary>
		public bool ClosingHandled { get { return _closingHandled; } set { _closingHandled = value; } }

		public virtual void btnOK_Click(object sender, System.EventArgs e)
		{
			ClosingHandled = true;
			DialogResult = DialogResult.OK;
			Close();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			ClosingHandled = true;
			DialogResult = DialogResult.Cancel;
			Close();
		}

		protected override void OnClosing(CancelEventArgs e)
		{
			if (!ClosingHandled)
				DialogResult = DialogResult.Cancel;
			base.OnClosing(e);
		}

		/// <summary>
		/// Adds a labelled drop-down list in the free band of the dialog, filled from a cache table
		/// whose first column is the QuickBooks ID and second the name shown.
		/// </summary>
		protected ComboBox AddPicker(string caption, int top)
		{
			Label l = new Label();
			l.Text = caption;
			l.Location = new Point(13, top);
			l.Size = new Size(613, 18);
			ComboBox c = new ComboBox();
			c.DropDownStyle = ComboBoxStyle.DropDownList;
			c.Location = new Point(13, top + 18);
			c.Size = new Size(613, 24);
			c.MaxDropDownItems = 16;
			this.Controls.Add(l);
			this.Controls.Add(c);
			return c;
		}

		/// <summary>Binds a picker to a cache table and selects the given ID, or the first row.</summary>
		protected static void FillPicker(ComboBox c, DataTable table, string selectedID)
		{
			if (table == null)
				return;
			c.DisplayMember = table.Columns[1].ColumnName;
			c.ValueMember = table.Columns[0].ColumnName;
			c.DataSource = table.DefaultView;
			if (!string.IsNullOrEmpty(selectedID) && table.Rows.Contains(selectedID))
				c.SelectedValue = selectedID;
			else if (c.Items.Count > 0)
				c.SelectedIndex = 0;
		}

		/// <summary>The ID of the picked row, or "" when nothing is picked.</summary>
		protected static string PickedID(ComboBox c)
		{
			return c.SelectedValue == null ? "" : c.SelectedValue.ToString();
		}

		/// <summary>Adds a check box in the free band of the dialog.</summary>
		protected CheckBox AddCheck(string caption, int top)
		{
			CheckBox b = new CheckBox();
			b.Text = caption;
			b.Location = new Point(13, top);
			b.Size = new Size(613, 24);
			this.Controls.Add(b);
			return b;
		}
	}
}
