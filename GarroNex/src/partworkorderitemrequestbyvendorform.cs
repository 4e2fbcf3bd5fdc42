/*
 * Shows one vendor's outstanding part requests in a grid, lets the user tick rows and adjust
 * quantities, and on save appends a purchase order line for each ticked row to the purchase order
 * supplied by the caller. Loading binds an empty list first so SetDataSources can restore the
 * saved grid layout, hide ID and cost columns and set up the Apply and QuantityOrdered columns.
 * The real list is then bound and each row's order quantity is prefilled from its needed quantity.
 * Toolbar clicks reach Manage_ItemClick, which sets DialogResult and closes the form. Closing
 * stores the layout and toolbar setup under the same key used to restore them.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;

using GARRATO.GarroNex.BLL;

#endregion

namespace GarroNex
{
    /// <summary>
    /// Dialog that turns ticked part requests for one vendor into new lines on the purchase order
    /// set through PurchaseOrderToEdit. Both that property and PartWorkorderItemRequestToEdit must
    /// be set before the form loads.
    /// </summary>
    public class PartWorkorderItemRequestByVendorForm : System.Windows.Forms.Form
    {
        private System.Windows.Forms.CheckBox showDocuments;
        private System.Windows.Forms.ErrorProvider errorProvider;
        /// <summary>
        /// Hosts the single "Main" toolbar holding the save and cancel buttons. Its ToolClick event
        /// drives Manage_ItemClick, and its customization is loaded and saved under the
        /// "PartWorkorderItemRequestByVendor" key.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager MainToolbarsManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom;
        /// <summary>
        /// Fills the space below the top dock area. Its first band holds the request columns plus
        /// the Apply and QuantityOrdered columns that SetDataSources adds or reuses.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid grid;
        private System.ComponentModel.IContainer components;

        public PartWorkorderItemRequestByVendorForm()
        {
            this.InitializeComponent();
        }
        /// <summary>
        /// Set only through PartWorkorderItemRequestToEdit and read only in Forms_LoadCore, where
        /// it becomes the grid's data source.
        /// </summary>
        private GARRATO.GarroNex.BLL.PartWorkorderItemRequestByVendorList partWorkorderItemRequestToEdit;
        /// <summary>
        /// Receives new OrderItems when save is clicked. It is changed in place, and nothing in
        /// this form persists it.
        /// </summary>
        private GARRATO.GarroNex.BLL.PurchaseOrder purchaseOrderToEdit;
        /// <summary>
        /// Used only in the window caption. A null value gives the localized title followed by " -
        /// ", because string concatenation treats null as empty.
        /// </summary>
        private string vendorNameToDisplay;
        private bool changesMade = false;

        /// <summary>
        /// The components container owns the toolbar manager and error provider created with it, so
        /// disposing it releases both. The grid and dock areas are child controls handled by the
        /// base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
                if (components != null)
                    components.Dispose();

            base.Dispose(disposing);
        }

        /// <summary>
        /// The toolbar's button instances use the keys "save" and "cancel", the same keys as the
        /// root tools that carry the images and captions. Manage_ItemClick switches on those exact
        /// strings. The Load and Closing events are also wired here.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar RibbonMainWorkorder = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Main");
            Infragistics.Win.UltraWinToolbars.ButtonTool saveOnToolbar = new Infragistics.Win.UltraWinToolbars.ButtonTool("save");
            Infragistics.Win.UltraWinToolbars.ButtonTool cancelOnToolbar = new Infragistics.Win.UltraWinToolbars.ButtonTool("cancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool cancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("cancel");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool save = new Infragistics.Win.UltraWinToolbars.ButtonTool("save");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PartWorkorderItemRequestByVendorForm));
            showDocuments = new System.Windows.Forms.CheckBox();
            MainToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(components);
            errorProvider = new System.Windows.Forms.ErrorProvider(components);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            ((System.ComponentModel.ISupportInitialize)(MainToolbarsManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(grid)).BeginInit();
            SuspendLayout();
            // 
            // showDocuments
            // 
            showDocuments.Location = new System.Drawing.Point(-336, 28);
            showDocuments.Name = "showDocuments";
            showDocuments.Size = new System.Drawing.Size(190, 27);
            showDocuments.TabIndex = 5;
            // 
            // MainToolbarsManager
            // 
            MainToolbarsManager.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.True;
            MainToolbarsManager.DesignerFlags = 1;
            MainToolbarsManager.DockWithinContainer = this;
            MainToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            MainToolbarsManager.ShowFullMenusDelay = 500;
            RibbonMainWorkorder.DockedColumn = 0;
            RibbonMainWorkorder.DockedRow = 0;
            RibbonMainWorkorder.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            saveOnToolbar,
            cancelOnToolbar});
            RibbonMainWorkorder.Text = "RibbonMainWorkorder";
            this.MainToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            RibbonMainWorkorder});

            MainToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            MainToolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            MainToolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance3.Image = resources.GetObject("appearance3.Image");
            cancel.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = ((object)(resources.GetObject("appearance4.Image")));
            cancel.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            cancel.SharedPropsInternal.Caption = "cancel";
            appearance7.Image = ((object)(resources.GetObject("appearance7.Image")));
            save.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = ((object)(resources.GetObject("appearance8.Image")));
            save.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            save.SharedPropsInternal.Caption = "save";
            this.MainToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            cancel,
            save});
            MainToolbarsManager.UseLargeImagesOnToolbar = true;
            MainToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(Manage_ItemClick);
            // 
            // errorProvider
            // 
            errorProvider.ContainerControl = this;
            // 
            // _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left
            // 
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.Name = "_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left";
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 258);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left.ToolbarsManager = MainToolbarsManager;
            // 
            // _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right
            // 
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632, 43);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.Name = "_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right";
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 258);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right.ToolbarsManager = MainToolbarsManager;
            // 
            // _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top
            // 
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.Name = "_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top";
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632, 43);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top.ToolbarsManager = MainToolbarsManager;
            // 
            // _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom
            // 
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 301);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.Name = "_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom";
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632, 0);
            _PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = MainToolbarsManager;
            // 
            // grid
            // 
            grid.Dock = System.Windows.Forms.DockStyle.Fill;
            grid.Location = new System.Drawing.Point(0, 43);
            grid.Name = "grid";
            grid.Size = new System.Drawing.Size(632, 258);
            grid.TabIndex = 101;
            grid.Tag = "";
            // 
            // PartWorkorderItemRequestByVendorForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 301);
            this.Controls.Add(grid);
            this.Controls.Add(showDocuments);
            this.Controls.Add(_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(_PartWorkorderItemRequestByVendorForm_Toolbars_Dock_Area_Top);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "PartWorkorderItemRequestByVendorForm";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(Forms_ClosingCore);
            this.Load += new System.EventHandler(Forms_LoadCore);
            ((System.ComponentModel.ISupportInitialize)(MainToolbarsManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(grid)).EndInit();
            ResumeLayout(false);
        }

        private void Forms_LoadCore(object sender, System.EventArgs e)
        {
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // The form stays hidden while the layout, localization and default quantities are
            // applied, so the user never sees the grid rebuild.
            this.Visible = false;
            //Initially set data source to empty list
            grid.DataSource = GARRATO.GarroNex.BLL.PartWorkorderItemRequestByVendorList.GetEmptyList();
            // Order matters: the empty list above gives the grid a band schema, so SetDataSources
            // can find Bands[0] columns and apply the saved layout before the real list is bound
            // on the next line.
            SetDataSources();
            // The real rows appear only now, after the layout work, and the default-quantity loop
            // below depends on them.
            grid.DataSource = this.partWorkorderItemRequestToEdit;
            // With title text T and vendor name V, the caption becomes "T - V".
            this.Text = Util._ControlText.GetLocalizedText("PART_VENDOR_REQUEST") + " - " + this.vendorNameToDisplay;
            Util.LoadFormCustomization("PartWorkorderItemRequestByVendor", this, MainToolbarsManager, false);
            Util.LocalizeHelperInsertMenu(MainToolbarsManager, this);
            Util.Localize(this);//translate the caption text and tooltips
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;


            //add in default quantity
            foreach (UltraGridRow r in grid.Rows)
            {
                // Each row starts with the full outstanding quantity as its order quantity. The
                // user can then lower or raise it before saving. The double cast assumes
                // QuantityNeeded is a non-null decimal; a DBNull or other boxed type throws
                // InvalidCastException here.
                r.Cells["QuantityOrdered"].Value = (decimal)r.Cells["QuantityNeeded"].Value;
            }

            // The form is shown only after every row has its QuantityOrdered filled in.
            this.Visible = true;
        }

        /// <summary>
        /// Layout and toolbar settings are saved on every close, whether cancel or save was chosen.
        /// </summary>
        private void Forms_ClosingCore(Object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Uses the same key that SetDataSources fetches. Because of this, Apply and
            // QuantityOrdered end up in the saved layout, which is why SetDataSources checks
            // whether they exist before adding them.
            Util.SaveGridLayout("PartWorkorderItemRequestByVendor", "", "", grid);
            Util.SaveFormCustomization("PartWorkorderItemRequestByVendor", this, MainToolbarsManager, false);
        }

        /// <summary>
        /// Any tool key other than "cancel" or "save" falls through the switch and does nothing.
        /// </summary>
        private void Manage_ItemClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "cancel":
                    //do cancel
                    this.DialogResult = DialogResult.Cancel;
                    // Close raises Closing, so the layout is saved on cancel as well.
                    this.Close();
                    break;
                case "save":
                    //save then continue
                    this.DialogResult = DialogResult.OK;
                    // Commits any cell still in edit mode. Without it, a quantity or tick the user
                    // is typing when they click save would not be read below.
                    grid.UpdateData();
                    foreach (UltraGridRow row in grid.Rows)
                    {
                        // Only ticked rows become purchase order lines; unticked rows are ignored.
                        // A row whose Apply cell holds no bool value counts as unticked.
                        bool apply = row.Cells["Apply"].Value is bool && (bool)row.Cells["Apply"].Value;
                        // The casts below unbox each cell to an exact type. A null or DBNull in
                        // any of these cells throws partway through the loop, and lines added for
                        // earlier rows stay on the order.
                        if (apply)
                        {
                            // Each ticked row adds a new line, so saving twice against the same
                            // purchase order adds duplicate lines.
                            PurchaseOrderItem newPartToOrder = purchaseOrderToEdit.OrderItems.Add(purchaseOrderToEdit);
                            newPartToOrder.PartID = (System.Guid)row.Cells["PartID"].Value;
                            newPartToOrder.PartWarehouseID = (System.Guid)row.Cells["WarehouseID"].Value;
                            // The cost comes from the row's average cost. The user cannot change
                            // it here because the AveCost column is hidden.
                            newPartToOrder.PurchaseOrderCost = (decimal)row.Cells["AveCost"].Value;
                            // This is the grid value, prefilled at load from QuantityNeeded and
                            // possibly edited by the user. Its sign and size are not checked here.
                            newPartToOrder.QuantityOrdered = (decimal)row.Cells["QuantityOrdered"].Value;
                            // Links the new order line back to the request row it came from.
                            newPartToOrder.WorkorderItemPartRequestID = (System.Guid)row.Cells["PartWorkorderItemPartRequestID"].Value;
                            newPartToOrder.WorkorderNumber = (int)row.Cells["WorkorderNumber"].Value;
                            newPartToOrder.PartRequestedByID = (System.Guid)row.Cells["PartRequestedByID"].Value;
                        }
                    }
                    // DialogResult is already OK, so the caller sees a successful result once the
                    // form closes.
                    this.Close();
                    break;
            }//switch
        }

        /// <summary>
        /// The list must be set before the form loads, because Forms_LoadCore binds it directly to
        /// the grid.
        /// </summary>
        public GARRATO.GarroNex.BLL.PartWorkorderItemRequestByVendorList PartWorkorderItemRequestToEdit
        {
            set
            {
                this.partWorkorderItemRequestToEdit = value;
            }
            get
            {
                return this.partWorkorderItemRequestToEdit;
            }
        }

        /// <summary>
        /// The caller's purchase order, whose OrderItems collection grows by one line per ticked
        /// row when save is clicked.
        /// </summary>
        public GARRATO.GarroNex.BLL.PurchaseOrder PurchaseOrderToEdit
        {
            set
            {
                this.purchaseOrderToEdit = value;
            }
            get
            {
                return this.purchaseOrderToEdit;
            }
        }

        /// <summary>
        /// Write-only, and read only when the caption is built during load.
        /// </summary>
        public string VendorNameToDisplay
        {
            set
            {
                this.vendorNameToDisplay = value;
            }
        }

        /// <summary>
        /// Nothing in this form sets changesMade, so this always returns false. Callers should
        /// check DialogResult instead.
        /// </summary>
        public bool ChangesMade
        {
            get
            {
                return this.changesMade;
            }
        }

        /// <summary>
        /// Runs while the grid is bound to the empty list, so the Bands[0] columns reflect the
        /// list's schema without any data rows.
        /// </summary>
        private void SetDataSources()
        {

            // The saved layout is fetched first so that the column settings below always override
            // whatever the saved layout held.
            Util.FetchGridLayout("PartWorkorderItemRequestByVendor", "", grid);

            //unhide any columns the user may have hidden so they don't change the state of objects they can't see; start from a clean slate
            foreach (UltraGridColumn column in grid.DisplayLayout.Bands[0].Columns)
            {
                column.Hidden = false;
            }
            //hide rather than delete because these could be useful in some situations (like for eg reports)
            grid.DisplayLayout.Bands[0].Columns["PartWorkorderItemPartRequestID"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["WarehouseID"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["PartID"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["QuantityNeeded"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["AveCost"].Hidden = true;

            grid.DisplayLayout.Bands[0].Columns["PartRequestedByID"].Hidden = true;



            Util.LocalizeGrid(grid);
            // Header clicks sort on one column at a time. Turning off the add-new row means only
            // rows from the bound list can appear.
            grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            grid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
            grid.DisplayLayout.Bands[0].Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;

            // A restored layout may already contain Apply, so it is only renamed. Adding it again
            // would fail because a column key already exists.
            if (grid.DisplayLayout.Bands[0].Columns.Exists("Apply"))
            {
                grid.DisplayLayout.Bands[0].Columns["Apply"].Header.Caption = Util._ControlText.GetLocalizedText("APPLY");
            }
            else
            {
                grid.DisplayLayout.Bands[0].Columns.Add("Apply", Util._ControlText.GetLocalizedText("APPLY"));
            }
            // The type and checkbox style are set on every load, whether the column was restored
            // or just added, so the bool cast in the save handler holds.
            grid.DisplayLayout.Bands[0].Columns["Apply"].DataType = typeof(bool);
            grid.DisplayLayout.Bands[0].Columns["Apply"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;

            if (grid.DisplayLayout.Bands[0].Columns.Exists("QuantityOrdered"))
            {
                grid.DisplayLayout.Bands[0].Columns["QuantityOrdered"].Header.Caption = Util._ControlText.GetLocalizedText("QTY_TO_ORDER");
            }
            else
            {
                grid.DisplayLayout.Bands[0].Columns.Add("QuantityOrdered", Util._ControlText.GetLocalizedText("QTY_TO_ORDER"));
            }
            // Fixing the type as decimal keeps the decimal unboxing in the save handler consistent
            // with what the cell holds.
            grid.DisplayLayout.Bands[0].Columns["QuantityOrdered"].DataType = typeof(decimal);
            grid.DisplayLayout.Bands[0].Columns["QuantityOrdered"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default;
            grid.DisplayLayout.Bands[0].Columns["QuantityOrdered"].CellAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
            // Shows quantities with thousands separators and three decimals, for example 1234.5 as
            // 1,234.500.
            grid.DisplayLayout.Bands[0].Columns["QuantityOrdered"].Format = "#,##0.000";

            // Only the caption of PartDescriptor is changed here, using the localized NAME text.
            grid.DisplayLayout.Bands[0].Columns["PartDescriptor"].Header.Caption = Util._ControlText.GetLocalizedText("NAME");
        }
    }
}
