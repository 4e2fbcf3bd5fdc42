/*
 * Modal dialog that pairs one GarroNex item with a QuickBooks item picked from a bound list or,
 * when permitted, asks for a new import instead. Its write-only properties only fill fields, and
 * Form1_Load reads those fields when the form loads: it binds the combo to the table, preselects a
 * row, sets the heading label and shows or hides the import controls. Each button handler stores a
 * choice string, and the caller reads it through Choice after the dialog returns.
 */
namespace GarroNex.PlugIn.QBOI
{
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Modal picker: the caller sets QBItems, AyaItem and CanImport before showing, then reads
    /// Choice, and SelectedQBItem only when Choice is "Link".
    /// </summary>
    public class LinkOrImportAyaObject : Form
    {
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button button1;
        private UltraLabel ultraLabel1;
        private UltraComboEditor ultraComboEditor1;
        private UltraLabel ultraLabel2;
        private UltraLabel ultraLabel3;
        private System.ComponentModel.Container components;
        /// <summary>
        /// Used only once, as the combo's data source in Form1_Load. Its rows must carry Value and
        /// Text columns, which the two selection getters read back.
        /// </summary>
        private DataTable dtQBItems;
        private string strAyaItem;
        /// <summary>
        /// Read only in Form1_Load, so it has to be set before the form is shown to have any
        /// effect. The same holds for the other two fields.
        /// </summary>
        private bool bCanImport = false;
        /// <summary>
        /// Stays "Cancel" unless a button handler changes it.
        /// </summary>
        private string strUserChoice = "Cancel";

        public LinkOrImportAyaObject()
        {
            this.InitializeComponent();
            // The images are assigned after InitializeComponent because that method is what
            // creates the two buttons.
            this.btnCancel.Image = Util.AyaImage(313);
            this.btnOk.Image = Util.AyaImage(330);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraComboEditor1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize) this.ultraComboEditor1).BeginInit();
            base.SuspendLayout();
            this.btnOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOk.BackColor = SystemColors.Control;
            this.btnOk.DialogResult = DialogResult.OK;
            this.btnOk.Location = new Point(0x188, 0xdd);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new Size(0x66, 0x29);
            this.btnOk.TabIndex = 0x20;
            this.btnOk.UseVisualStyleBackColor = false;
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnCancel.BackColor = SystemColors.Control;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(10, 0xe1);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(0x66, 40);
            this.btnCancel.TabIndex = 0x1f;
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.button1.BackColor = SystemColors.Control;
            this.button1.DialogResult = DialogResult.OK;
            this.button1.Dock = DockStyle.Top;
            this.button1.Location = new Point(0, 0x87);
            this.button1.Name = "button1";
            this.button1.Size = new Size(0x1f8, 0x29);
            this.button1.TabIndex = 0x21;
            this.button1.Text = "Import GarroNex information as a new QuickBooks Item";
            this.button1.UseVisualStyleBackColor = false;
            this.button1.Visible = false;
            this.button1.Click += new EventHandler(this.button1_Click);
            appearance.TextVAlignAsString = "Middle";
            this.ultraLabel1.Appearance = appearance;
            this.ultraLabel1.BackColorInternal = SystemColors.Window;
            this.ultraLabel1.Dock = DockStyle.Top;
            this.ultraLabel1.Font = new Font("Arial", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
            this.ultraLabel1.Location = new Point(0, 0);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new Size(0x1f8, 0x24);
            this.ultraLabel1.TabIndex = 0x22;
            this.ultraLabel1.Text = "Test";
            appearance2.TextVAlignAsString = "Bottom";
            this.ultraLabel2.Appearance = appearance2;
            this.ultraLabel2.Dock = DockStyle.Top;
            this.ultraLabel2.Location = new Point(0, 0x24);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new Size(0x1f8, 0x25);
            this.ultraLabel2.TabIndex = 0x24;
            this.ultraLabel2.Text = "Please select the corresponding QuickBooks Item:";
            this.ultraComboEditor1.Dock = DockStyle.Top;
            this.ultraComboEditor1.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
            this.ultraComboEditor1.LimitToList = true;
            this.ultraComboEditor1.Location = new Point(0, 0x49);
            this.ultraComboEditor1.MaxDropDownItems = 0x10;
            this.ultraComboEditor1.Name = "ultraComboEditor1";
            this.ultraComboEditor1.Nullable = false;
            this.ultraComboEditor1.Size = new Size(0x1f8, 0x18);
            this.ultraComboEditor1.TabIndex = 0x23;
            appearance3.TextVAlignAsString = "Bottom";
            this.ultraLabel3.Appearance = appearance3;
            this.ultraLabel3.Dock = DockStyle.Top;
            this.ultraLabel3.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ultraLabel3.Location = new Point(0, 0x61);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new Size(0x1f8, 0x26);
            this.ultraLabel3.TabIndex = 0x25;
            this.ultraLabel3.Text = "Choose if you want to reuse an existing QuickBooks Item to synchronize all changes";
            base.AcceptButton = this.btnOk;
            this.AutoScaleBaseSize = new Size(6, 15);
            base.CancelButton = this.btnCancel;
            base.ClientSize = new Size(0x1f8, 0x11f);
            base.ControlBox = false;
            base.Controls.Add(this.button1);
            base.Controls.Add(this.ultraLabel3);
            base.Controls.Add(this.ultraComboEditor1);
            base.Controls.Add(this.ultraLabel2);
            base.Controls.Add(this.ultraLabel1);
            base.Controls.Add(this.btnOk);
            base.Controls.Add(this.btnCancel);
            base.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            base.MinimumSize = new Size(0x204, 0x132);
            base.Name = "LinkOrImportAyaObject";
            this.Text = "Link or Import";
            base.Load += new EventHandler(this.Form1_Load);
            ((System.ComponentModel.ISupportInitialize) this.ultraComboEditor1).EndInit();
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        /// <summary>
        /// Escape also ends up here, since this is the CancelButton. The field already starts as
        /// Cancel, so a dialog closed without any button handler also reports Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.strUserChoice = "Cancel";
        }

        /// <summary>
        /// This is the AcceptButton, so pressing Enter also records Link. The form then closes
        /// through the button's OK DialogResult.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            this.strUserChoice = "Link";
        }

        /// <summary>
        /// This button is not the form's AcceptButton, so it sets OK and closes the form itself.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            this.strUserChoice = "Import";
            base.DialogResult = DialogResult.OK;
            base.Close();
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            Util.SetControlBackQBOIColor(this);
            // The member names are set before DataSource so that binding picks up the Value and
            // Text columns straight away.
            this.ultraComboEditor1.ValueMember = "Value";
            this.ultraComboEditor1.DisplayMember = "Text";
            this.ultraComboEditor1.DataSource = this.dtQBItems;
            // With no selection, the first item is forced so the selection getters have an item to
            // read; an empty table leaves nothing to select.
            int selectedIndex = this.ultraComboEditor1.SelectedIndex;
            if (selectedIndex == -1 && this.ultraComboEditor1.Items.Count > 0)
            {
                this.ultraComboEditor1.SelectedIndex = 0;
            }
            this.ultraLabel1.Text = this.strAyaItem;
            // The import button and its hint are hidden by default and appear together only when
            // CanImport is true.
            this.ultraLabel3.Visible = this.button1.Visible = this.bCanImport;
        }

        /// <summary>
        /// Write-only. The table is bound only during Form1_Load, so a table set after that point
        /// is never shown.
        /// </summary>
        public DataTable QBItems
        {
            set
            {
                this.dtQBItems = value;
            }
        }

        public string AyaItem
        {
            set
            {
                this.strAyaItem = value;
            }
        }

        /// <summary>
        /// Reads the bound "Value" column of the chosen row.
        /// </summary>
        public string SelectedQBItem
        {
            get
            {
                return this.ultraComboEditor1.SelectedItem.DataValue.ToString();
            }
        }

        /// <summary>
        /// Reads the bound "Text" column of the chosen row.
        /// </summary>
        public string SelectedQBItemName
        {
            get
            {
                return this.ultraComboEditor1.SelectedItem.DisplayText.ToString();
            }
        }

        public string Choice
        {
            get
            {
                return this.strUserChoice;
            }
        }

        public bool CanImport
        {
            set
            {
                this.bCanImport = value;
            }
        }
    }
}
