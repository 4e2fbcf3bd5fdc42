/*
 * Shows one vendor's parts that need restocking in a grid, lets the user tick parts and set a
 * quantity for each, and adds each ticked row as a line on a purchase order supplied by the
 * caller. The caller sets PartInventoriesToEdit, PurchaseOrderToEdit and VendorNameToDisplay after
 * construction and before showing the form, because Load reads them. Load restores the saved grid
 * layout, adds the unbound AddPart and Warehouse2 columns, binds the list and seeds the
 * quantities. The AddItem button reads those two columns row by row. Closing saves the layout that
 * the next Load restores.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// Summary description for PartRestockRequiredByVendorForm.
	/// </summary>
	public class PartRestockRequiredByVendorForm : System.Windows.Forms.Form
	{
        private System.Windows.Forms.CheckBox checkBoxHideCollapseExpandMode;
        private System.Windows.Forms.ErrorProvider ErrorProvider1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridMain;


        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Supplied through PartInventoriesToEdit and bound to the grid in Load; its rows are the
        /// only rows the grid shows, since adding new rows is turned off in LoadDataForm.
        /// </summary>
        private GARRATO.GarroNex.BLL.PartRestockRequiredByVendorList _restockParts;
        /// <summary>
        /// The order that AddItem appends lines to; the form only calls OrderItems.Add on it and
        /// never replaces it, so the caller sees the new lines through its own reference.
        /// </summary>
        private GARRATO.GarroNex.BLL.PurchaseOrder _purchaseOrderToEdit;

        /// <summary>
        /// Read only in Load to build the title; if it is never set, concatenating null yields a
        /// title that ends in " - ".
        /// </summary>
        private string _vendorName;
        /// <summary>
        /// Nothing in this form ever sets this to true.
        /// </summary>
        private bool _changesMade = false;


        /// <summary>
        /// Only builds the controls; the data properties are set by the caller afterwards, and the
        /// grid is not bound until Load.
        /// </summary>
        public PartRestockRequiredByVendorForm()
		{
			InitializeComponent();		
			
		}
	
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
            // components holds the toolbars manager and the error provider, so they are released
            // here only on an explicit Dispose, not from the finalizer path.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar btool = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Tools");
            Infragistics.Win.UltraWinToolbars.ButtonTool Tool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("AddItem");
            Infragistics.Win.UltraWinToolbars.ButtonTool Tool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Help");
            Infragistics.Win.UltraWinToolbars.ButtonTool Tool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Help");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool Tool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("AddItem");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PartRestockRequiredByVendorForm));
            this.checkBoxHideCollapseExpandMode = new System.Windows.Forms.CheckBox();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ErrorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraGridMain = new Infragistics.Win.UltraWinGrid.UltraGrid();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridMain)).BeginInit();
            this.SuspendLayout();
            // 
            // checkBoxHideCollapseExpandMode
            // 
            this.checkBoxHideCollapseExpandMode.Location = new System.Drawing.Point(-336, 28);
            this.checkBoxHideCollapseExpandMode.Name = "checkBoxHideCollapseExpandMode";
            this.checkBoxHideCollapseExpandMode.Size = new System.Drawing.Size(191, 27);
            this.checkBoxHideCollapseExpandMode.TabIndex = 5;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.True;
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            btool.DockedColumn = 0;
            btool.DockedRow = 0;
            btool.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Tool6,
            Tool7});
            btool.Text = "Tools";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            btool});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;

            appearance4.Image = ((object)(resources.GetObject("btncancel.Image")));
            Tool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance4;
            appearance5.Image = ((object)(resources.GetObject("btncancel.Image1")));
            Tool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            Tool8.SharedPropsInternal.Caption = "Help";

            appearance2.Image = ((object)(resources.GetObject("btnOk32.Image")));
            Tool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
            appearance3.Image = ((object)(resources.GetObject("btnOk16.Image")));
            Tool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
            Tool5.SharedPropsInternal.Caption = "AddItem";

            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Tool8,
            Tool5});
            this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // ErrorProvider1
            // 
            this.ErrorProvider1.ContainerControl = this;
            // 
            // _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left
            // 
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.Name = "_PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left";
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 258);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right
            // 
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632, 43);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.Name = "_PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right";
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 258);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top
            // 
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.Name = "_PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top";
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632, 43);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom
            // 
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 301);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.Name = "_PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom";
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632, 0);
            this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraGridMain
            // 
            this.ultraGridMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraGridMain.Location = new System.Drawing.Point(0, 43);
            this.ultraGridMain.Name = "ultraGridMain";
            this.ultraGridMain.Size = new System.Drawing.Size(632, 258);
            this.ultraGridMain.TabIndex = 101;
            this.ultraGridMain.Tag = "";
            // 
            // PartRestockRequiredByVendorForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 301);
            this.Controls.Add(this.ultraGridMain);
            this.Controls.Add(this.checkBoxHideCollapseExpandMode);
            this.Controls.Add(this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._PartRestockRequiredByVendorForm_Toolbars_Dock_Area_Top);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "PartRestockRequiredByVendorForm";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.PartRestockRequiredByVendorForm_Closing);
            this.Load += new System.EventHandler(this.PartRestockRequiredByVendorForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridMain)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion



        private void PartRestockRequiredByVendorForm_Load(object sender, System.EventArgs e)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // The form stays hidden while the grid is rebound and relaid out, and is shown again
            // only after the quantities are copied.
            this.Visible = false;


            //Bind the grid to the parts list
            this.ultraGridMain.DataSource = PartRestockRequiredByVendorList.GetEmptyList();
            // The grid is first bound to an empty list so the band and its columns exist before
            // LoadDataForm fetches the saved layout and adds the AddPart and Warehouse2 columns;
            // binding the real list afterwards keeps those settings.
            LoadDataForm();
            this.ultraGridMain.DataSource = _restockParts;
            // The title is the localized caption plus the vendor name, for example "Parts Required
            // by Vendor - " followed by the name set through VendorNameToDisplay.
            this.Text = Util._ControlText.GetLocalizedText("Parts Required by Vendor") + " - " + this._vendorName;
            // Restores saved form customization under the same key that Closing saves under.
            Util.LoadFormCustomization("PartRestockRequiredByVendorForm", this, ultraToolbarsManager1, false);
            Util.LocalizeHelperInsertMenu(this.ultraToolbarsManager1, this);
            Util.Localize(this);
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

            foreach(UltraGridRow row in this.ultraGridMain.Rows) 
            {
                // Copies each row's restock quantity into the editable "Quantity to Purchase"
                // column, so an unedited row orders exactly the suggested amount. This runs after
                // binding to _restockParts, because rows only exist once the real data source is
                // set.
                row.Cells["Warehouse2"].Value = (decimal)row.Cells["REQUIRED"].Value;
            }
            this.Visible = true;
        }

		private void PartRestockRequiredByVendorForm_Closing(object sender, System.ComponentModel.CancelEventArgs e) 
		{
			// Layout and grid settings are saved on every close, whether the user cancelled or
			// added items, and are restored the next time the form loads.
			Util.SaveFormCustomization("PartRestockRequiredByVendorForm", this, this.ultraToolbarsManager1, false );
            // The saved grid layout includes the unbound AddPart and Warehouse2 columns, which is
            // why LoadDataForm checks whether they exist before adding them.
            Util.SaveGridLayout("PartRestockRequiredByVendorForm", "", "", this.ultraGridMain);
		}
        private void ultraToolbarsManager1_ToolClick(object sender, ToolClickEventArgs e)
        {

            // The keys match the ButtonTool keys created in InitializeComponent; any other key
            // matches no case and does nothing.
            string key = e.Tool.Key;

            switch (key)
            {
                case "Help":
                    // The "Help" tool is the cancel button here: it carries the cancel image and
                    // closes without touching the purchase order.
                    this.DialogResult = DialogResult.Cancel;
                    // Closing still runs on this path, so the layout is saved on cancel too.
                    this.Close();
                    break;

                case "AddItem":

                    // The result is set to OK before the loop, so the dialog returns OK even when
                    // no row is ticked and no line is added.
                    this.DialogResult = DialogResult.OK;
                    // Commits any cell still being edited, so a tick or quantity typed just before
                    // pressing the button is read by the loop below.
                    this.ultraGridMain.UpdateData();

                    foreach (UltraGridRow row in this.ultraGridMain.Rows)
                    {

                        // An unbound checkbox cell can hold null or DBNull until it is ticked, so
                        // only a real true value counts; anything else skips the row.
                        bool addpart = row.Cells["AddPart"].Value is bool && (bool)row.Cells["AddPart"].Value;

                        if (addpart)
                        {
                            // Each ticked row becomes a new order line on the purchase order
                            // passed in by the caller. The form adds lines and never removes them,
                            // and nothing stops the same part from being added twice across
                            // separate uses of the dialog.
                            PurchaseOrderItem poi = _purchaseOrderToEdit.OrderItems.Add(_purchaseOrderToEdit);
                            // Identifiers and cost come from columns that LoadDataForm hides;
                            // hidden cells can still be read here.
                            poi.PartID = (Guid)row.Cells["PartID"].Value;
                            poi.PartWarehouseID = (Guid)row.Cells["PartWarehouseID"].Value;
                            poi.PurchaseOrderCost = (decimal)row.Cells["PartCost"].Value;
                            // The quantity ordered is the user's edited value, not
                            // REQUIRED.
                            poi.QuantityOrdered = (decimal)row.Cells["Warehouse2"].Value;
                        }

                    }

                    // DialogResult is already OK, so the caller can read PurchaseOrderToEdit for
                    // the added lines once the dialog returns.
                    this.Close();
                    break;


            }
        }

        //Accepts data
		public GARRATO.GarroNex.BLL.PartRestockRequiredByVendorList PartInventoriesToEdit 
		{
			get {return _restockParts;}
			set {_restockParts = value;}
		}

        /// <summary>
        /// The caller must set this before the user presses AddItem with a ticked row, because each
        /// ticked row calls OrderItems.Add on it.
        /// </summary>
        public GARRATO.GarroNex.BLL.PurchaseOrder PurchaseOrderToEdit
        {
            get { return _purchaseOrderToEdit; }
            set { _purchaseOrderToEdit = value; }
        }

        /// <summary>
        /// Write-only, and read only during Load, so setting it after the form has loaded does not
        /// change the title.
        /// </summary>
        public string VendorNameToDisplay
        {
            set { this._vendorName = value; }
        }

        public bool ChangesMade
        {
            get { return this._changesMade; }
        }

        private void LoadDataForm()
        {
            // The saved layout is fetched first so that the column hiding, captions and types set
            // below take precedence over whatever was stored.
            Util.FetchGridLayout("PartRestockRequiredByVendorForm", "", this.ultraGridMain);


            // A saved layout may have hidden columns, so every column is shown again and then the
            // identifier, restock and cost columns are hidden. This keeps the hidden set the same
            // whatever layout was stored.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn column in this.ultraGridMain.DisplayLayout.Bands[0].Columns)
                column.Hidden = false;
            
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["PartWarehouseID"].Hidden = true;
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["PartID"].Hidden = true;
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["REQUIRED"].Hidden = true;
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["PartCost"].Hidden = true;


            //localize the grid.
            Util.LocalizeGrid(this.ultraGridMain);

            // Clicking a header sorts by that one column only. New rows cannot be added, so the
            // rows always match the bound list.
            this.ultraGridMain.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ultraGridMain.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;

            //Remove Row Selectors from the view.
            this.ultraGridMain.DisplayLayout.Bands[0].Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;

            this.ultraGridMain.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;



            // A saved layout may already contain the unbound AddPart and Warehouse2 columns, so
            // they are only added when missing, to avoid a duplicate key; the type and style are
            // set again in both cases.
            if (this.ultraGridMain.DisplayLayout.Bands[0].Columns.Exists("AddPart"))
            {
                // The caption is set again even when the column came from a saved layout, so it
                // follows the current localization rather than the stored text.
                this.ultraGridMain.DisplayLayout.Bands[0].Columns["AddPart"].Header.Caption = Util._ControlText.GetLocalizedText("Add Item to PO");
            }
            else
            {
                Infragistics.Win.UltraWinGrid.UltraGridColumn gc = this.ultraGridMain.DisplayLayout.Bands[0].Columns.Add("AddPart", Util._ControlText.GetLocalizedText("Add Item to PO"));
            }
            // The type and style are applied after both branches, so a column restored from a
            // layout and a newly added one behave the same as a checkbox.
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["AddPart"].DataType = typeof(bool);
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["AddPart"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;

            if (this.ultraGridMain.DisplayLayout.Bands[0].Columns.Exists("Warehouse2"))
            {
                // Like AddPart, the caption is refreshed from the current localized text when the
                // column was restored from a layout.
                this.ultraGridMain.DisplayLayout.Bands[0].Columns["Warehouse2"].Header.Caption = Util._ControlText.GetLocalizedText("Quantity to Purchase");
            }
            else
            {
                Infragistics.Win.UltraWinGrid.UltraGridColumn gc = this.ultraGridMain.DisplayLayout.Bands[0].Columns.Add("Warehouse2", Util._ControlText.GetLocalizedText("Quantity to Purchase"));
            }
            // Declared as decimal so that the Load loop can store REQUIRED in it and AddItem can
            // cast it straight to decimal for QuantityOrdered.
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["Warehouse2"].DataType = typeof(decimal);
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["Warehouse2"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default;
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["Warehouse2"].CellAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
            // The "n1" format shows one decimal place with group separators for the current
            // culture; for example 1234.56 displays as 1,234.6, while the stored value keeps its
            // full precision.
            this.ultraGridMain.DisplayLayout.Bands[0].Columns["Warehouse2"].Format = "n1";
        }
	}
}
