// Picker written from its caller (FixInvoiceProblems): the caller sets AyaItem, PTItems (a table
// of Util's caches: first column the Peachtree ID, second the name) and CanImport, then reads
// Choice, and SelectedPTItem / SelectedPTItemName when it links. Choice is "Cancel" unless a
// button changes it: "Link" on OK, the import key the caller compares (A.HB.A(1396)) on import.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// The constructor builds the whole form. The caller fills it through write-only properties
    /// before showing it, then reads the result properties after it closes.
    /// </summary>
    public class LinkOrImportAyaObject : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblAyaItem;
        private System.Windows.Forms.Label lblSelect;
        private System.Windows.Forms.ComboBox cbPTItems;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private DataTable dtPTItems;
        /// <summary>
        /// Backs Choice. It stays "Cancel" when the user presses Escape or Cancel, or when the form
        /// closes without OK or import.
        /// </summary>
        private string strUserChoice = "Cancel";

        public LinkOrImportAyaObject()
        {
            this.lblAyaItem = new System.Windows.Forms.Label();
            this.lblSelect = new System.Windows.Forms.Label();
            this.cbPTItems = new System.Windows.Forms.ComboBox();
            this.btnImport = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblAyaItem.BackColor = System.Drawing.SystemColors.Window;
            this.lblAyaItem.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold);
            this.lblAyaItem.Location = new System.Drawing.Point(0, 0);
            this.lblAyaItem.Name = "lblAyaItem";
            this.lblAyaItem.Size = new System.Drawing.Size(504, 36);
            this.lblAyaItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblSelect.Location = new System.Drawing.Point(0, 40);
            this.lblSelect.Name = "lblSelect";
            this.lblSelect.Size = new System.Drawing.Size(504, 30);
            this.lblSelect.Text = "Please select the corresponding Peachtree item:";
            // DropDownList limits the user to rows from the bound table, so the combo's text is
            // always one of the listed names.
            this.cbPTItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPTItems.Location = new System.Drawing.Point(0, 73);
            this.cbPTItems.MaxDropDownItems = 16;
            this.cbPTItems.Name = "cbPTItems";
            this.cbPTItems.Size = new System.Drawing.Size(504, 24);
            this.btnImport.Location = new System.Drawing.Point(0, 110);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(504, 41);
            this.btnImport.Text = "Import GarroNex information into Peachtree";
            // Stays hidden unless the caller sets CanImport to true, leaving link and cancel as
            // the only choices.
            this.btnImport.Visible = false;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // Because OK carries DialogResult.OK, the form closes as soon as btnOK_Click has
            // recorded "Link". That handler therefore needs no Close call.
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(392, 165);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(102, 40);
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(10, 165);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(102, 40);
            this.btnCancel.Text = "Cancel";
            // Enter acts as OK, which links to the current combo row, and Escape acts as Cancel.
            // With the control box off, these buttons are the visible way to leave the dialog.
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(504, 215);
            this.ControlBox = false;
            this.Controls.Add(this.lblAyaItem);
            this.Controls.Add(this.lblSelect);
            this.Controls.Add(this.cbPTItems);
            this.Controls.Add(this.btnImport);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "LinkOrImportAyaObject";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Link or Import";
            this.Load += new System.EventHandler(this.LinkOrImportAyaObject_Load);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Binding happens at Load, so PTItems must be set before the form is shown. A null table,
        /// or one with fewer than two columns, throws here. DisplayMember and ValueMember are set
        /// before DataSource so the first binding already shows column 1 and returns column 0 as
        /// the value.
        /// </summary>
        private void LinkOrImportAyaObject_Load(object sender, EventArgs e)
        {
            this.cbPTItems.DisplayMember = dtPTItems.Columns[1].ColumnName;
            this.cbPTItems.ValueMember = dtPTItems.Columns[0].ColumnName;
            this.cbPTItems.DataSource = dtPTItems;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The button's own DialogResult then closes the form, so the caller gets
            // DialogResult.OK with Choice "Link".
            this.strUserChoice = "Link";
        }

        private void btnImport_Click(object sender, EventArgs e)
        {
            // The import button has no DialogResult of its own, so this handler sets OK and closes
            // the form itself. Link and import both return OK, so the caller can only tell them
            // apart by reading Choice.
            this.strUserChoice = A.HB.A(1396);
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        public string AyaItem
        {
            set { this.lblAyaItem.Text = value; }
        }

        public bool CanImport
        {
            set { this.btnImport.Visible = value; }
        }

        public DataTable PTItems
        {
            set { dtPTItems = value; }
        }

        /// <summary>The Peachtree ID of the chosen row; null when nothing is chosen.</summary>
        public string SelectedPTItem
        {
            // SelectedValue is the column-0 value of the chosen row. It is null before binding or
            // when the table has no rows, and this getter then returns null instead of throwing.
            get { return this.cbPTItems.SelectedValue == null ? null : this.cbPTItems.SelectedValue.ToString(); }
        }

        public string SelectedPTItemName
        {
            // Reads the combo text rather than the table, so it holds the column-1 name of the
            // chosen row. It is empty when no row is chosen.
            get { return this.cbPTItems.Text; }
        }

        public string Choice
        {
            get { return this.strUserChoice; }
        }
    }
}
