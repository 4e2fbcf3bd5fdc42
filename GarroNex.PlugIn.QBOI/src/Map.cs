/*
 * Links GarroNex records to QuickBooks records through two side-by-side grids: GarroNex records of
 * the chosen object type on the left and cached QuickBooks rows on the right. FillGrids rebuilds
 * both tables from the Util caches and the integration's map collection whenever the object type,
 * the show filter or the maps change. Dropping rows on a data row of the other grid creates or
 * repoints IntegrationMap entries. Dropping them on the other grid's add row imports the records
 * into that system through Util helpers, and clicking a name opens a dialog that can remove links.
 * Every map change ends with Util.QBOIntegration.Save, whose result replaces the cached
 * integration; the toolbar also offers automatic linking by identical names and, for parts,
 * copying QuickBooks prices.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Data;
using System.Text;
using QBData=Intuit.Ipp.Data;
using Intuit.Ipp.QueryFilter;


using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;

using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Form that runs the whole linking session: it owns the two bound tables, the current object
    /// type and filter, and rebuilds the grids after every action that changes what is shown or
    /// which maps exist.
    /// </summary>
    public class Map : System.Windows.Forms.Form
    {
        /// <summary>
        /// Panel docked to fill the form below the toolbar; it hosts both grids, and
        /// Map_SizeChanged splits its display rectangle between them.
        /// </summary>
        private System.Windows.Forms.Panel dockableWindow1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea1;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea2;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea3;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea4;
        /// <summary>
        /// Right-hand grid, bound to dtQB; it both starts drags of QuickBooks rows and receives
        /// drops of GarroNex rows.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid grdQB;
        /// <summary>
        /// Routes every toolbar and menu click to ultraToolbarsManager1_ToolClick by tool key, so
        /// the keys given in InitializeComponent must match the case labels there.
        /// </summary>
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        /// <summary>
        /// Left-hand grid, bound to dtAya; it starts drags of GarroNex rows and receives drops of
        /// QuickBooks rows.
        /// </summary>
        private UltraGrid grdAya;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Object type whose records fill both grids; FillGrids, the drop handlers, the imports and
        /// AutoMap all branch on it, and new maps are stamped with it. Starts as customers.
        /// </summary>
        private RootObjectTypes mObjectType = RootObjectTypes.Client;
        /// <summary>
        /// Filter applied by ShowThis to every row FillGrids adds; the members mirror the three
        /// state buttons of the ShowState option set.
        /// </summary>
        private enum ShowModes
        {
            ShowAll,
            ShowNotLinked,
            ShowLinked
        }
        /// <summary>
        /// Not initialised, so it takes the enum's first member, ShowAll, which agrees with the
        /// Show All state button being checked at start.
        /// </summary>
        private ShowModes mShowMode;
        /// <summary>
        /// Table behind grdAya with a Guid ID, Name and IsLinked; cleared and refilled by
        /// FillGrids.
        /// </summary>
        private System.Data.DataTable dtAya;   //Aya
        /// <summary>
        /// Table behind grdQB with a text ID, Name and IsLinked; cleared and refilled by FillGrids.
        /// </summary>
        private System.Data.DataTable dtQB;   //QuickBooks

        /// <summary>
        /// Vendor subtype listed when mObjectType is Vendor. Only the vendor menu cases switch to
        /// Vendor, and each of them sets this field at the same time, so it is chosen before
        /// FillGrids or an import reads it.
        /// </summary>
        private VendorTypes mVendorType;
        /// <summary>
        /// Rate subtype, Service or Travel, for Rate mode; set together with mObjectType by the
        /// btnLabor and btnMarkup cases.
        /// </summary>
        private RateTypes mRateType;
        /// <summary>
        /// True between a left-button press on a data row and the next mouse-up in either grid. One
        /// flag serves both grids; the MouseMove handlers start a drag only while it is set, so a
        /// press on headers or blank space followed by a move starts nothing.
        /// </summary>
        private bool mDragSelecting;//Drag selection
        /// <summary>
        /// Passed to ImportQBRate for each imported rate; FillGrids resets it to Guid.Empty
        /// whenever Rate mode is loaded.
        /// </summary>
        private System.Guid mRateID = System.Guid.Empty;


        /// <summary>
        /// Builds the two tables, binds them, then styles the grids. ConfigureGrid has to follow
        /// the DataSource assignments because it looks up the ID, IsLinked and Name columns, which
        /// exist only once a table is bound.
        /// </summary>
        public Map()
        {
            InitializeComponent();

            // The GarroNex side keys rows by Guid and the QuickBooks side by string.
            // GridRowMoveData and the drop handlers cast the ID cell to match, so the column types
            // must stay as they are.
            dtAya = new System.Data.DataTable("GarroNex");
            dtAya.Columns.Add("ID", typeof(System.Guid));
            dtAya.Columns.Add("Name", typeof(string));
            DataColumn dataColumn1 = dtAya.Columns.Add("IsLinked", typeof(bool));

            // A grid bound to a DataTable shows its DefaultView, so this sort keeps the left list
            // alphabetical even though FillGrids adds rows in cache order.
            dtAya.DefaultView.Sort = "Name ASC";

            // QuickBooks IDs are held as text, taken with ToString from the cache rows, because
            // maps store them as a string ForeignID.
            dtQB = new System.Data.DataTable("QBData");
            dtQB.Columns.Add("ID", typeof(string));
            DataColumn dataColumn2 = dtQB.Columns.Add("Name", typeof(string));
            DataColumn dataColumn3 = dtQB.Columns.Add("IsLinked", typeof(bool));

            dtQB.DefaultView.Sort = "Name ASC";

            grdAya.DataSource = dtAya;
            grdQB.DataSource = dtQB;

            this.ConfigureGrid(grdAya);
            this.ConfigureGrid(grdQB);

            // Puts a prompt into the fixed add row's Name cell. A drop on this row triggers an
            // import instead of a link; see the DragDrop handlers.
            grdAya.DisplayLayout.Rows.TemplateAddRow.Cells["Name"].Value = "Drop QuickBooks items here to add them to GarroNex";
            grdQB.DisplayLayout.Rows.TemplateAddRow.Cells["Name"].Value = "Drop GarroNex items here to add them to QuickBooks";
        }

        /// <summary>
        /// Applies the settings both grids share. Turning the caption on overrides the designer's
        /// CaptionVisible = False, so each grid shows its Text as a title. ID and IsLinked stay
        /// available to the handlers but are hidden.
        /// </summary>
        private void ConfigureGrid(UltraGrid grid)
        {
            grid.DisplayLayout.CaptionVisible = DefaultableBoolean.True;
            grid.DisplayLayout.CaptionAppearance.TextHAlign = HAlign.Left;
            grid.DisplayLayout.Bands[0].Columns["ID"].Hidden = true;
            grid.DisplayLayout.Bands[0].Columns["IsLinked"].Hidden = true;
            // A button-style Name cell makes a click raise ClickCellButton, which opens the link
            // detail dialog for that row.
            grid.DisplayLayout.Bands[0].Columns["Name"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            grid.DisplayLayout.Override.TemplateAddRowAppearance.BackColor = System.Drawing.SystemColors.Window;
            // The add row's Name cell is set to edit style so it shows the prompt text instead of
            // a button and raises no ClickCellButton.
            grid.DisplayLayout.Rows.TemplateAddRow.Cells["Name"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            grid.DisplayLayout.Rows.TemplateAddRow.Appearance.FontData.Bold = DefaultableBoolean.True;
            grid.DisplayLayout.Override.SpecialRowSeparatorHeight = 15;
            grid.DisplayLayout.Override.SpecialRowSeparatorAppearance.BackColor = System.Drawing.SystemColors.Control;
        }


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds the toolbar manager, so it is disposed with the form.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = new Infragistics.Win.UltraWinToolbars.OptionSet("ShowState");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Main");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ObjectType");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShowMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAutoMap");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ObjectType");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Map));
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCustomer");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("RateType");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPart");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("VendorType");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCustomer");
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnPart");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("ShowMenu");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowAll", "ShowState");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowLinked", "ShowState");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowNotLinked", "ShowState");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowLinked", "ShowState");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowNotLinked", "ShowState");
            Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ShowAll", "ShowState");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("VendorType");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Manufacturers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Subcontractors");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Third party repair");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Shippers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Wholesalers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Manufacturers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Subcontractors");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Third party repair");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Shippers");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Wholesalers");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("RateType");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnLabor");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMarkup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnLabor");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMarkup");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("HelpMenu");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnInfo");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnApply");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnInfo");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnApply");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAutoMap");
            this.dockableWindow1 = new System.Windows.Forms.Panel();
            this.grdAya = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.grdQB = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ultraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockableWindow1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdAya)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grdQB)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // dockableWindow1
            // 
            this.dockableWindow1.Controls.Add(this.grdAya);
            this.dockableWindow1.Controls.Add(this.grdQB);
            this.dockableWindow1.Cursor = System.Windows.Forms.Cursors.Default;
            this.dockableWindow1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dockableWindow1.Location = new System.Drawing.Point(0, 26);
            this.dockableWindow1.Name = "dockableWindow1";
            this.dockableWindow1.Size = new System.Drawing.Size(632, 427);
            this.dockableWindow1.TabIndex = 0;
            // 
            // grdAya
            // 
            this.grdAya.AllowDrop = true;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.grdAya.DisplayLayout.Appearance = appearance1;
            this.grdAya.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            appearance2.FontData.BoldAsString = "True";
            appearance2.FontData.SizeInPoints = 12F;
            appearance2.ForeColor = System.Drawing.Color.Red;
            this.grdAya.DisplayLayout.CaptionAppearance = appearance2;
            this.grdAya.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.SystemColors.Window;
            this.grdAya.DisplayLayout.GroupByBox.Appearance = appearance3;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grdAya.DisplayLayout.GroupByBox.BandLabelAppearance = appearance4;
            this.grdAya.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance5.BackColor2 = System.Drawing.SystemColors.Control;
            appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance5.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grdAya.DisplayLayout.GroupByBox.PromptAppearance = appearance5;
            this.grdAya.DisplayLayout.MaxColScrollRegions = 1;
            this.grdAya.DisplayLayout.MaxRowScrollRegions = 1;
            appearance6.BackColor = System.Drawing.SystemColors.Window;
            appearance6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.grdAya.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            appearance7.BackColor = System.Drawing.SystemColors.Highlight;
            appearance7.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.grdAya.DisplayLayout.Override.ActiveRowAppearance = appearance7;
            this.grdAya.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
            this.grdAya.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.grdAya.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.grdAya.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.grdAya.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance8.BackColor = System.Drawing.SystemColors.Window;
            this.grdAya.DisplayLayout.Override.CardAreaAppearance = appearance8;
            appearance9.BorderColor = System.Drawing.Color.Silver;
            appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.grdAya.DisplayLayout.Override.CellAppearance = appearance9;
            this.grdAya.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.grdAya.DisplayLayout.Override.CellPadding = 0;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance10.BorderColor = System.Drawing.SystemColors.Window;
            this.grdAya.DisplayLayout.Override.GroupByRowAppearance = appearance10;
            appearance11.TextHAlignAsString = "Left";
            this.grdAya.DisplayLayout.Override.HeaderAppearance = appearance11;
            this.grdAya.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.grdAya.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance12.BackColor = System.Drawing.Color.Yellow;
            appearance12.BackColor2 = System.Drawing.Color.Red;
            appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance12.FontData.BoldAsString = "True";
            appearance12.ForeColor = System.Drawing.Color.Black;
            this.grdAya.DisplayLayout.Override.HotTrackRowAppearance = appearance12;
            appearance13.BackColor = System.Drawing.SystemColors.Window;
            appearance13.BorderColor = System.Drawing.Color.Silver;
            this.grdAya.DisplayLayout.Override.RowAppearance = appearance13;
            this.grdAya.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.grdAya.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.grdAya.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.grdAya.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag;
            appearance14.BackColor = System.Drawing.Color.White;
            this.grdAya.DisplayLayout.Override.TemplateAddRowAppearance = appearance14;
            this.grdAya.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.grdAya.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.grdAya.Location = new System.Drawing.Point(5, 3);
            this.grdAya.Name = "grdAya";
            this.grdAya.Size = new System.Drawing.Size(177, 231);
            this.grdAya.TabIndex = 0;
            this.grdAya.Text = "GarroNex";
            this.grdAya.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grdAya_InitializeRow);
            this.grdAya.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdAya_ClickCellButton);
            this.grdAya.DragDrop += new System.Windows.Forms.DragEventHandler(this.grdAya_DragDrop);
            this.grdAya.DragEnter += new System.Windows.Forms.DragEventHandler(this.grdAya_DragEnter);
            this.grdAya.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grdAya_MouseDown);
            this.grdAya.MouseMove += new System.Windows.Forms.MouseEventHandler(this.grdAya_MouseMove);
            this.grdAya.MouseUp += new System.Windows.Forms.MouseEventHandler(this.grdAya_MouseUp);

            // 
            // grdQB
            // 
            this.grdQB.AllowDrop = true;
            appearance15.BackColor = System.Drawing.SystemColors.Window;
            appearance15.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.grdQB.DisplayLayout.Appearance = appearance15;
            this.grdQB.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.grdQB.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance16.FontData.BoldAsString = "True";
            appearance16.FontData.SizeInPoints = 12F;
            appearance16.ForeColor = System.Drawing.Color.DarkGreen;
            this.grdQB.DisplayLayout.CaptionAppearance = appearance16;
            this.grdQB.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance17.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance17.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance17.BorderColor = System.Drawing.SystemColors.Window;
            this.grdQB.DisplayLayout.GroupByBox.Appearance = appearance17;
            appearance18.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grdQB.DisplayLayout.GroupByBox.BandLabelAppearance = appearance18;
            this.grdQB.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grdQB.DisplayLayout.GroupByBox.Hidden = true;
            appearance19.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance19.BackColor2 = System.Drawing.SystemColors.Control;
            appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance19.ForeColor = System.Drawing.SystemColors.GrayText;
            this.grdQB.DisplayLayout.GroupByBox.PromptAppearance = appearance19;
            this.grdQB.DisplayLayout.MaxColScrollRegions = 1;
            this.grdQB.DisplayLayout.MaxRowScrollRegions = 1;
            appearance20.BackColor = System.Drawing.SystemColors.Window;
            appearance20.ForeColor = System.Drawing.SystemColors.ControlText;
            this.grdQB.DisplayLayout.Override.ActiveCellAppearance = appearance20;
            appearance21.BackColor = System.Drawing.SystemColors.Highlight;
            appearance21.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.grdQB.DisplayLayout.Override.ActiveRowAppearance = appearance21;
            this.grdQB.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
            this.grdQB.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.grdQB.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.grdQB.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.grdQB.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance22.BackColor = System.Drawing.SystemColors.Window;
            this.grdQB.DisplayLayout.Override.CardAreaAppearance = appearance22;
            appearance23.BorderColor = System.Drawing.Color.Silver;
            appearance23.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.grdQB.DisplayLayout.Override.CellAppearance = appearance23;
            this.grdQB.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.grdQB.DisplayLayout.Override.CellPadding = 0;
            appearance24.BackColor = System.Drawing.SystemColors.Control;
            appearance24.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance24.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance24.BorderColor = System.Drawing.SystemColors.Window;
            this.grdQB.DisplayLayout.Override.GroupByRowAppearance = appearance24;
            appearance25.TextHAlignAsString = "Left";
            this.grdQB.DisplayLayout.Override.HeaderAppearance = appearance25;
            this.grdQB.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.grdQB.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance26.BackColor = System.Drawing.Color.DarkGreen;
            appearance26.FontData.BoldAsString = "True";
            appearance26.ForeColor = System.Drawing.Color.White;
            this.grdQB.DisplayLayout.Override.HotTrackRowAppearance = appearance26;
            appearance27.BorderColor = System.Drawing.Color.Silver;
            this.grdQB.DisplayLayout.Override.RowAppearance = appearance27;
            this.grdQB.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.grdQB.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.grdQB.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.grdQB.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag;
            appearance28.BackColor = System.Drawing.SystemColors.ControlLight;
            this.grdQB.DisplayLayout.Override.TemplateAddRowAppearance = appearance28;
            this.grdQB.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.grdQB.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.grdQB.Location = new System.Drawing.Point(211, 3);
            this.grdQB.Name = "grdQB";
            this.grdQB.Size = new System.Drawing.Size(190, 235);
            this.grdQB.TabIndex = 0;
            this.grdQB.Text = "Quick Books...";
            this.grdQB.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grdQB_InitializeRow);
            this.grdQB.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdQB_ClickCellButton);
            this.grdQB.DragDrop += new System.Windows.Forms.DragEventHandler(this.grdQB_DragDrop);
            this.grdQB.DragEnter += new System.Windows.Forms.DragEventHandler(this.grdQB_DragEnter);
            this.grdQB.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grdQB_MouseDown);
            this.grdQB.MouseMove += new System.Windows.Forms.MouseEventHandler(this.grdQB_MouseMove);
            this.grdQB.MouseUp += new System.Windows.Forms.MouseEventHandler(this.grdQB_MouseUp);
            // 
            // ultraToolbarsDockArea1
            // 
            this.ultraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea1.Location = new System.Drawing.Point(0, 26);
            this.ultraToolbarsDockArea1.Name = "ultraToolbarsDockArea1";
            this.ultraToolbarsDockArea1.Size = new System.Drawing.Size(0, 427);
            this.ultraToolbarsDockArea1.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            optionSet1.AllowAllUp = false;
            this.ultraToolbarsManager1.OptionSets.Add(optionSet1);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool2,
            buttonTool1,
            buttonTool2});
            ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            ultraToolbar1.Text = "Main";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            popupMenuTool3.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.True;
            appearance29.BackColor = System.Drawing.Color.Red;
            appearance29.BackColor2 = System.Drawing.Color.Yellow;
            appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance29.FontData.BoldAsString = "True";
            appearance29.FontData.Name = "Verdana";
            appearance29.FontData.SizeInPoints = 16F;
            appearance29.ForeColor = System.Drawing.Color.Black;
            appearance29.ImageVAlign = Infragistics.Win.VAlign.Top;
            appearance29.TextHAlignAsString = "Center";
            popupMenuTool3.Settings.SideStripAppearance = appearance29;
            popupMenuTool3.Settings.SideStripText = "GarroNex";
            popupMenuTool3.Settings.SideStripWidth = 18;
            appearance30.Image = resources.GetObject("resource.Image");
            popupMenuTool3.SharedPropsInternal.AppearancesLarge.Appearance = appearance30;
            appearance31.Image = resources.GetObject("resource.Image1");
            popupMenuTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance31;
            popupMenuTool3.SharedPropsInternal.Caption = "Object";
            popupMenuTool3.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            popupMenuTool4,
            buttonTool4,
            popupMenuTool5});
            appearance32.Image = resources.GetObject("resource.Image2");
            buttonTool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance32;
            appearance33.Image = resources.GetObject("resource.Image3");
            buttonTool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance33;
            buttonTool5.SharedPropsInternal.Caption = "Customers";
            appearance34.Image = resources.GetObject("resource.Image4");
            buttonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance34;
            appearance35.Image = resources.GetObject("resource.Image5");
            buttonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance35;
            buttonTool6.SharedPropsInternal.Caption = "Parts";
            popupMenuTool6.SharedPropsInternal.Caption = "Show";
            stateButtonTool1.Checked = true;
            stateButtonTool1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            stateButtonTool2.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            stateButtonTool3.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1,
            stateButtonTool2,
            stateButtonTool3});
            stateButtonTool4.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            stateButtonTool4.OptionSetKey = "ShowState";
            stateButtonTool4.SharedPropsInternal.Caption = "Show Linked";
            stateButtonTool5.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            stateButtonTool5.OptionSetKey = "ShowState";
            stateButtonTool5.SharedPropsInternal.Caption = "Show Not Linked";
            stateButtonTool6.Checked = true;
            stateButtonTool6.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            stateButtonTool6.OptionSetKey = "ShowState";
            stateButtonTool6.SharedPropsInternal.Caption = "Show All";
            appearance36.Image = resources.GetObject("resource.Image6");
            popupMenuTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance36;
            appearance37.Image = resources.GetObject("resource.Image7");
            popupMenuTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance37;
            popupMenuTool7.SharedPropsInternal.Caption = "Vendors";
            popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10,
            buttonTool11});
            buttonTool12.SharedPropsInternal.Caption = "Manufacturers";
            buttonTool13.SharedPropsInternal.Caption = "Subcontractors";
            buttonTool14.SharedPropsInternal.Caption = "Third party repair";
            buttonTool15.SharedPropsInternal.Caption = "Shippers";
            buttonTool16.SharedPropsInternal.Caption = "Wholesalers";
            appearance38.Image = resources.GetObject("resource.Image8");
            popupMenuTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;
            appearance39.Image = resources.GetObject("resource.Image9");
            popupMenuTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance39;
            popupMenuTool8.SharedPropsInternal.Caption = "Rates";
            popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool17,
            buttonTool18});
            buttonTool19.SharedPropsInternal.Caption = "Service rates";
            buttonTool20.SharedPropsInternal.Caption = "Markup rates";
            buttonTool21.SharedPropsInternal.Caption = "Auto link";
            buttonTool21.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            popupMenuTool9.SharedPropsInternal.Caption = "Help";
            popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool22,
            buttonTool23,
            buttonTool24});
            buttonTool25.SharedPropsInternal.Caption = "Drag items from one list and drop them on an item in the other list to link them";
            buttonTool26.SharedPropsInternal.Caption = "Drop items on the add row of the other list to create them there";
            buttonTool27.SharedPropsInternal.Caption = "Click an item to view or remove its link";
            buttonTool28.SharedPropsInternal.Caption = "Update part prices";
            buttonTool28.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool3,
            buttonTool5,
            buttonTool6,
            popupMenuTool6,
            stateButtonTool4,
            stateButtonTool5,
            stateButtonTool6,
            popupMenuTool7,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            buttonTool16,
            popupMenuTool8,
            buttonTool19,
            buttonTool20,
            buttonTool21,
            popupMenuTool9,
            buttonTool25,
            buttonTool26,
            buttonTool27,
            buttonTool28});
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // ultraToolbarsDockArea2
            // 
            this.ultraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea2.Location = new System.Drawing.Point(632, 26);
            this.ultraToolbarsDockArea2.Name = "ultraToolbarsDockArea2";
            this.ultraToolbarsDockArea2.Size = new System.Drawing.Size(0, 427);
            this.ultraToolbarsDockArea2.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea3
            // 
            this.ultraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea3.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea3.Name = "ultraToolbarsDockArea3";
            this.ultraToolbarsDockArea3.Size = new System.Drawing.Size(632, 26);
            this.ultraToolbarsDockArea3.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea4
            // 
            this.ultraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea4.Location = new System.Drawing.Point(0, 453);
            this.ultraToolbarsDockArea4.Name = "ultraToolbarsDockArea4";
            this.ultraToolbarsDockArea4.Size = new System.Drawing.Size(632, 0);
            this.ultraToolbarsDockArea4.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // Map
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 453);
            this.Controls.Add(this.dockableWindow1);
            this.Controls.Add(this.ultraToolbarsDockArea1);
            this.Controls.Add(this.ultraToolbarsDockArea2);
            this.Controls.Add(this.ultraToolbarsDockArea4);
            this.Controls.Add(this.ultraToolbarsDockArea3);
            this.Name = "Map";
            this.Text = "QuickBooks & GarroNex data linking";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Map_Closing);
            this.Load += new System.EventHandler(this.Map_Load);
            this.SizeChanged += new System.EventHandler(this.Map_SizeChanged);
            this.dockableWindow1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdAya)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grdQB)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Form Events
        /// <summary>
        /// Splits the panel into two equal halves with a 30-pixel gap in the middle. For a display
        /// width of 632, nHalfWidth is 316; grdAya spans x 0 to 301 and grdQB starts at 331 with
        /// width 301. Integer division drops an odd pixel, so a width of 633 gives the same layout.
        /// </summary>
        void Map_SizeChanged(object sender, System.EventArgs e)            //Sizing
        {
            int nHalfWidth, nHeight;
            Rectangle r = dockableWindow1.DisplayRectangle;

            nHalfWidth = r.Width / 2;
            nHeight = dockableWindow1.DisplayRectangle.Height;

            grdAya.SuspendLayout();
            grdQB.SuspendLayout();

            grdAya.Bounds = new Rectangle(0, 0, nHalfWidth - 15, nHeight);
            grdQB.Bounds = new Rectangle(nHalfWidth + 15, 0, nHalfWidth - 15, nHeight);

            grdAya.ResumeLayout();
            grdQB.ResumeLayout();
        }

        /// <summary>
        /// Applies the plug-in colour and icon, lays out the grids, and loads the starting view:
        /// customers with all rows shown.
        /// </summary>
        void Map_Load(object sender, System.EventArgs e)            //Load
        {

            Util.SetControlBackQBOIColor(this);
            this.Icon = Properties.Resources.QBI16icon;

            // The size handler reads neither argument, so it accepts nulls when called directly to
            // lay out the grids before the first fill.
            Map_SizeChanged(null, null);
            FillGrids();
        }

        void Map_Closing(object sender, System.ComponentModel.CancelEventArgs e)          //Closing
        {

        }
        #endregion


        //Fills in the data grids for the currently selected object type and is the main/default
        //task "dispatcher" in logic
        //Should be called any time an event takes place that changes the tasking
        //Like object type selection, etc.
        private void FillGrids()
        {
            // Painting is suspended on both grids for the rebuild and EndUpdate repaints once at
            // the end; every path through the switch reaches those calls.
            grdQB.BeginUpdate();
            grdAya.BeginUpdate();

            //Fill the grid tables
            dtAya.Rows.Clear();
            // Both tables are emptied on every call, so a refill always starts from the current
            // caches and maps rather than patching existing rows.
            dtQB.Rows.Clear();
            // The QuickBooks add row is made visible again on each refill, so it is present in
            // every mode.
            grdQB.DisplayLayout.Rows.TemplateAddRow.Hidden = false;

            //Part price update is only offered for parts
            ultraToolbarsManager1.Tools["btnAutoMap"].SharedProps.Visible = false;


            // Display the captions and add the code to the table
            switch (mObjectType)
            {

                // Inactive GarroNex records are left out here, as in AutoMap and UpdatePartPrices.
                // On the GarroNex side, linked means any map exists for the ID. On the QuickBooks
                // side, a map must exist for that foreign ID and this object type.
                case RootObjectTypes.Client:    //customers

                    //Load
                    foreach (ClientPickList.ClientPickListInfo Aya in Util.AyaClientList)
                    {
                        if (Aya.Active)
                        {
                            bool IsLinked = Util.QBOIntegration.Maps.Contains(Aya.ID);

                            if (ShowThis(IsLinked))
                            {
                                DataRow AyaRow = dtAya.Rows.Add(new object[] { Aya.ID, Aya.Name, IsLinked });
                            }
                        }
                    }

                    //Fill the grid and that's it it's just one list
                    foreach (System.Data.DataRow QB in Util.QBClients.Rows)
                    {
                        // QuickBooks customers come from the cached QBClients table. The ID is
                        // turned into text so that it compares with the string ForeignID held in
                        // each map.
                        bool IsLinked = Util.QBOIntegration.Maps.Contains(QB["ID"].ToString(), RootObjectTypes.Client);

                        if (ShowThis(IsLinked))
                        {
                            DataRow QBRow = dtQB.Rows.Add(new object[] { QB["ID"].ToString(), QB["Name"].ToString(), IsLinked });
                        }
                    }


                    break;

                case RootObjectTypes.Vendor:        //Vendors

                    //Load
                    foreach (VendorPickList.VendorPickListInfo Aya in Util.AyaVendorList)
                    {
                        if (Aya.Active)
                        {
                            // Vendors are narrowed further to the subtype picked from the Vendors
                            // menu. QuickBooks vendors are not split by subtype, so the right grid
                            // lists every cached vendor.
                            if (Aya.VendorType == mVendorType)
                            {
                                bool IsLinked = Util.QBOIntegration.Maps.Contains(Aya.ID);

                                if (ShowThis(IsLinked))
                                {
                                    DataRow AyaRow = dtAya.Rows.Add(new object[] { Aya.ID, Aya.Name, IsLinked });
                                }
                            }
                        }
                    }

                    //Fill the grid and that's it it's just one list
                    foreach (System.Data.DataRow QB in Util.QBVendors.Rows)
                    {
                        bool IsLinked = Util.QBOIntegration.Maps.Contains(QB["ID"].ToString(), RootObjectTypes.Vendor);

                        if (ShowThis(IsLinked))
                        {
                            DataRow QBRow = dtQB.Rows.Add(new object[] { QB["ID"].ToString(), QB["Name"].ToString(), IsLinked });
                        }
                    }

                    break;

                case RootObjectTypes.Rate:    //Rates

                    // Reset on each Rate load, so every rate import started from this view passes
                    // Guid.Empty.
                    mRateID = System.Guid.Empty;
                    
                    //Load
                    foreach (RatePickList.RatePickListInfo Aya in Util.AyaRateList)
                    {
                        if (Aya.Active)
                        {
                            // Service and markup rates share one GarroNex list and are told apart
                            // only by RateType.
                            if (Aya.RateType == mRateType)
                            {
                                bool IsLinked = Util.QBOIntegration.Maps.Contains(Aya.ID);

                                if (ShowThis(IsLinked))
                                {
                                    DataRow AyaRow = dtAya.Rows.Add(new object[] { Aya.ID, Aya.Name, IsLinked });
                                }
                            }
                        }
                    }


                    //Fill the grid and that's it it's just one list
                    foreach (System.Data.DataRow QB in Util.QBItems.Rows)
                    {
                        // QBItems mixes item kinds. In Rate mode only Service items are offered on
                        // the right, whichever rate type is selected, and the cast requires
                        // ItemType to hold Util.qbitemtype values.
                        Util.qbitemtype q = (Util.qbitemtype)QB["ItemType"];
                        if (q == Util.qbitemtype.Service)
                        {


                            bool IsLinked = Util.QBOIntegration.Maps.Contains(QB["ID"].ToString(), RootObjectTypes.Rate);

                            if (ShowThis(IsLinked))
                            {
                                DataRow QBRow = dtQB.Rows.Add(new object[] { QB["ID"].ToString(), QB["Name"].ToString(), IsLinked });
                            }
                        }
                    }

                    break;
                case RootObjectTypes.Part:  //Parts

                    // The price update tool appears only in Part mode; it was hidden at the top of
                    // this method for every other type.
                    ultraToolbarsManager1.Tools["btnAutoMap"].SharedProps.Visible = true;

                    //Load
                    foreach (PartPickList.PartPickListInfo Aya in Util.AyaPartList)
                    {
                        if (Aya.Active)
                        {
                            bool IsLinked = Util.QBOIntegration.Maps.Contains(Aya.ID);

                            if (ShowThis(IsLinked))
                            {
                                // Parts are named with the configured display format, the same one
                                // AyaObjectNameFromID uses, so names in the grid match names in
                                // the link dialog.
                                DataRow AyaRow = dtAya.Rows.Add(new object[] { Aya.ID, Aya.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat), IsLinked });
                            }
                        }
                    }


                    //Fill the grid and that's it it's just one list
                    foreach (System.Data.DataRow QB in Util.QBItems.Rows)
                    {
                        // Parts pair with Inventory, NonInventory and Assembly items; Service
                        // items belong to Rate mode and other kinds are not listed.
                        if (((Util.qbitemtype)QB["ItemType"] == Util.qbitemtype.Inventory) || ((Util.qbitemtype)QB["ItemType"] == Util.qbitemtype.NonInventory) || ((Util.qbitemtype)QB["ItemType"] == Util.qbitemtype.Assembly))
                        {

                            bool IsLinked = Util.QBOIntegration.Maps.Contains(QB["ID"].ToString(), RootObjectTypes.Part);

                            if (ShowThis(IsLinked))
                            {
                                DataRow QBRow = dtQB.Rows.Add(new object[] { QB["ID"].ToString(), QB["Name"].ToString(), IsLinked });
                            }
                        }
                    }




                    break;
            }


            // A type outside the four cases leaves both tables empty, because the switch has no
            // default.
            grdQB.EndUpdate();
            grdAya.EndUpdate();

        }

        //If false don't show in list
        private bool ShowThis(bool IsLinked)
        { //flags
            // Example: with ShowNotLinked and IsLinked true, the result is false and the row is
            // left out; with ShowAll every row is kept. An unmatched mode also keeps the row.
            switch (mShowMode)
            {
                case ShowModes.ShowAll:
                    return true;
                case ShowModes.ShowLinked:
                    return IsLinked;
                case ShowModes.ShowNotLinked:
                    return !IsLinked;
                default:
                    return true;
            }

        }

        //Show a link image on linked aya rows
        private void grdAya_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // The template add row has no IsLinked value and reaches this handler too, so a null
            // or DBNull value ends it before the bool cast would throw.
            if (e.Row.Cells["IsLinked"].Value == null)
            {
                return;
            }
            // This as-cast test and the is-test in grdQB_InitializeRow detect DBNull in the same
            // way.
            if (e.Row.Cells["IsLinked"].Value as System.DBNull != null)
            {
                return;
            }

            // Linked rows get the link icon in the Name cell; unlinked rows are left without an
            // image.
            if ((bool)e.Row.Cells["IsLinked"].Value)
            {
                e.Row.Cells["Name"].Appearance.Image = Properties.Resources.Link24;
            }


        }

        /// <summary>
        /// Applies the same rule as grdAya_InitializeRow to the QuickBooks grid.
        /// </summary>
        void grdQB_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            if (e.Row.Cells["IsLinked"].Value == null)
            {
                return;
            }
            if (e.Row.Cells["IsLinked"].Value is System.DBNull)
            {
                return;
            }

            if ((bool)e.Row.Cells["IsLinked"].Value == true)
            {
                e.Row.Cells["Name"].Appearance.Image = Properties.Resources.Link24;
            }

        }


        //Menu handler
        void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // Keys are the tool keys given in InitializeComponent. Each view case ends without
            // reloading when the clicked choice is already current; otherwise it stores the new
            // mode or type, sets the window title and calls FillGrids.
            switch (e.Tool.Key)
            {
                case "ShowLinked":
                    if (mShowMode == ShowModes.ShowLinked)
                    {
                        break;
                    }
                    mShowMode = ShowModes.ShowLinked;
                    FillGrids();
                    break;

                case "ShowNotLinked":
                    if (mShowMode == ShowModes.ShowNotLinked)
                    {
                        break;
                    }
                    mShowMode = ShowModes.ShowNotLinked;
                    FillGrids();
                    break;

                case "ShowAll":
                    if (mShowMode == ShowModes.ShowAll)
                    {
                        break;
                    }
                    mShowMode = ShowModes.ShowAll;
                    FillGrids();
                    break;

                case "btnCustomer":
                    if (mObjectType == RootObjectTypes.Client)
                    {
                        break;
                    }
                    mObjectType = RootObjectTypes.Client;
                    this.Text = "Customer data linking";
                    FillGrids();
                    break;

                case "btnLabor":
                    // For rate and vendor choices, both the object type and the subtype must match
                    // to count as current. Switching from Service to Markup rates changes only
                    // mRateType but still reloads.
                    if (mObjectType == RootObjectTypes.Rate)
                    {
                        if (mRateType == RateTypes.Service)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Rate;
                    mRateType = RateTypes.Service;
                    this.Text = "Service & Labor rate linking";
                    FillGrids();
                    break;
                case "btnMarkup":
                    if (mObjectType == RootObjectTypes.Rate)
                    {
                        if (mRateType == RateTypes.Travel)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Rate;
                    mRateType = RateTypes.Travel;
                    this.Text = "Markup linking";
                    FillGrids();
                    break;

                case "btnPart":
                    if (mObjectType == RootObjectTypes.Part)
                    {
                        break;
                    }
                    mObjectType = RootObjectTypes.Part;
                    this.Text = "Part data linking";
                    FillGrids();
                    break;

                case "Manufacturers":
                    if (mObjectType == RootObjectTypes.Vendor)
                    {
                        if (mVendorType == VendorTypes.Manufacturer)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Vendor;
                    mVendorType = VendorTypes.Manufacturer;
                    this.Text = "Manufacturer data linking";
                    FillGrids();
                    break;

                case "Subcontractors":
                    if (mObjectType == RootObjectTypes.Vendor)
                    {
                        if (mVendorType == VendorTypes.SubContractor)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Vendor;
                    mVendorType = VendorTypes.SubContractor;
                    this.Text = "Subcontractor data linking";
                    FillGrids();
                    break;

                case "Third party repair":
                    if (mObjectType == RootObjectTypes.Vendor)
                    {
                        if (mVendorType == VendorTypes.ThirdPartyRepair)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Vendor;
                    mVendorType = VendorTypes.ThirdPartyRepair;
                    this.Text = "Third party repair data linking";
                    FillGrids();
                    break;

                case "Shippers":
                    if (mObjectType == RootObjectTypes.Vendor)
                    {
                        if (mVendorType == VendorTypes.Shipper)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Vendor;
                    mVendorType = VendorTypes.Shipper;
                    this.Text = "Shipper data linking";
                    FillGrids();
                    break;

                case "Wholesalers":
                    if (mObjectType == RootObjectTypes.Vendor)
                    {
                        if (mVendorType == VendorTypes.Wholesaler)
                        {
                            break;
                        }
                    }
                    mObjectType = RootObjectTypes.Vendor;
                    mVendorType = VendorTypes.Wholesaler;
                    this.Text = "Wholesaler data linking";
                    FillGrids();
                    break;

                case "btnMap":
                    // AutoMap refreshes the grids itself when it succeeds. This second FillGrids
                    // also runs after AutoMap has caught an error, so the grids then show the maps
                    // that were saved before it.
                    AutoMap();
                    FillGrids();
                    break;
                case "btnAutoMap":
                    // The tool keyed btnAutoMap carries the caption 'Update part prices' and runs
                    // the price copy, not AutoMap; FillGrids makes it visible only in Part mode.
                    UpdatePartPrices();
                    break;
            }

        }

        /// <summary>
        /// Arms a drag only for a left press that lands on a data row. The context type is compared
        /// exactly with UltraGridRow, so presses on headers, captions or blank space leave
        /// mDragSelecting false.
        /// </summary>
        void grdAya_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            //If the button that triggered this wasn't the left, just return. 
            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            // Identify the point on which the mouse button was clicked and save it as a Point object.
            Point Position = new Point(e.X, e.Y);

            // Obtain the UIElement from the point and store it in a ui variable.
            // For a row selector, a RowSelectorUIElement should be obtained.
            Infragistics.Win.UIElement ui = grdAya.DisplayLayout.UIElement.ElementFromPoint(Position);

            // Check if a ui element does exist. 
            if (ui != null)
            {
                Type UIVar = ui.GetContext().GetType();

                if (UIVar == typeof(UltraGridRow))
                {
                    mDragSelecting = true;
                }
            }


            //The actual events below are going to ask the user for sure about their selection            
        }

        /// <summary>
        /// Any mouse-up disarms the flag that both grids share.
        /// </summary>
        void grdAya_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            mDragSelecting = false;
        }

        /// <summary>
        /// Starts a drag when the left button is held after an armed press and at least one row is
        /// selected; only the first selected row is checked against the add row. DoDragDrop returns
        /// only once the drop has finished, and the payload holds the selection as it was at this
        /// moment.
        /// </summary>
        void grdAya_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            //If the button that triggered this wasn't the left, just return. 
            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            //If drag selection in our events isn't engaged, then return
            if (!mDragSelecting)
            {
                return;
            }

            //If there's no row currently selected return.
            if (grdAya.Selected.Rows.Count < 1)
            {
                return;
            }

            //Can't select the template add row                                            
            if (grdAya.Selected.Rows[0].IsAddRow)
            {
                return;
            }

            // false marks GarroNex data, so the payload holds AyaNameID items with Guid IDs.
            GridRowMoveData GridData = new GridRowMoveData(grdAya, false);

            DragDropEffects effects = grdAya.DoDragDrop(GridData, DragDropEffects.Link);
        }

        /// <summary>
        /// Accepts any GridRowMoveData payload, including one started in this grid; the drop
        /// handler turns those away. Link is the only effect the drag sources offer.
        /// </summary>
        void grdAya_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)//drag enter
        {
            if (e.Data.GetDataPresent(typeof(GridRowMoveData)))
                e.Effect = DragDropEffects.Link;
            else
                e.Effect = DragDropEffects.None;
        }



        /// <summary>
        /// Handles QuickBooks rows dropped on the GarroNex grid. On the add row it imports the
        /// dragged items into GarroNex; on a data row it links exactly one QuickBooks item to that
        /// GarroNex row, replacing any link the row had.
        /// </summary>
        void grdAya_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)//drop
        {
            //Stop if we can't handle the drag effect
            if (e.Effect == DragDropEffects.Link)
            {

                //Retrieve the drag data.
                GridRowMoveData GridData = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));

                //Prevent dragging from one control to itself
                if (grdAya.Equals(GridData.Source))
                    return;

                // A drop on headers or blank space gives null, and nothing happens.
                Infragistics.Win.UltraWinGrid.UltraGridRow TargetRow = GetTargetRow(grdAya, e);

                if (TargetRow != null)
                {

                    //Can't link to template add row
                    if (TargetRow.IsTemplateAddRow)
                    {
                        //Warn that this proceedure will (should) import the data from QB and create links in GarroNex to it
                        if (DialogResult.No == MessageBox.Show("Create new data in GarroNex for the selections at right?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                        {
                            return;
                        }

                        //User said ok, start the import
                        DoDragImport(GridData);

                        //Reload the GarroNex list that was imported into
                        switch (mObjectType)
                        {
                            // The import adds records to GarroNex, but FillGrids reads the cached
                            // Util lists. The list for the current type is repopulated here so the
                            // new records appear and can show as linked.
                            case RootObjectTypes.Client:
                                Util.PopulateAyaClientList();
                                break;
                            case RootObjectTypes.Vendor:
                                Util.PopulateAyaVendorList();
                                break;
                            case RootObjectTypes.Rate:
                                Util.PopulateAyaRateList();
                                break;
                            case RootObjectTypes.Part:
                                Util.PopulateAyaPartList();
                                break;
                        }

                        //and update the form
                        FillGrids();
                        return;
                    }



                    //Should be only one row in this list, but jic
                    if (GridData.Rows.Count > 1)
                    {
                        // A selection of several rows can be dragged, but linking takes exactly
                        // one QuickBooks item, so the drop is refused with a message.
                        MessageBox.Show("You must select only one item on the QB side to link to a selected GarroNex item on the GarroNex data side.", "Linking error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }

                    // Items from grdQB are QBNameID values because that grid builds its payload
                    // with IsQBData set to true.
                    QBNameID QB = (QBNameID)GridData.Rows[0];

                    //Warn that they are overwriting an existing mapping
                    if (DialogResult.No == MessageBox.Show("Do you want to link the [" + QB.Name + "] QuickBooks item to the\n[" + TargetRow.Cells["Name"].Value.ToString() + "] GarroNex data item?", "Linking confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                    {
                        return;
                    }

                    //User wishes to proceed...


                    //Add a mapping
                    System.Guid AyaID = (System.Guid)TargetRow.Cells["ID"].Value;
                    IntegrationMap Map = null;
                    // Maps are keyed by the GarroNex ID. An existing map is repointed to the new
                    // foreign ID instead of a second one being added.
                    if (Util.QBOIntegration.Maps.Contains(AyaID))
                    {
                        //updating existing mapping
                        Map = Util.QBOIntegration.Maps[AyaID];
                        Map.ForeignID = QB.ID;
                        Map.Name = QB.Name;
                        // An existing map keeps its RootObjectType; only the QuickBooks ID, the
                        // stored name and the sync time change.
                        Map.LastSync = DateTime.Now;
                    }
                    else
                    {
                        //Create a new one
                        Map = Util.QBOIntegration.Maps.Add(Util.QBOIntegration);
                        // A new map is created through the collection's Add and then filled with
                        // the GarroNex ID, the current object type, and the QuickBooks ID and
                        // name.
                        Map.RootObjectID = AyaID;
                        Map.RootObjectType = mObjectType;
                        Map.ForeignID = QB.ID;
                        Map.Name = QB.Name;
                        Map.LastSync = DateTime.Now;
                    }

                    // The value returned by Save replaces the cached integration, so later
                    // Contains calls and lookups use the saved state. Every map change in this
                    // form ends with the same assignment.
                    Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();
                    //Refresh all
                    FillGrids();

                }
            }
        }


        /// <summary>
        /// Opens the link detail for one GarroNex row. The dialog can only remove a link; a link
        /// switched on there is ignored below, because creating links is done by drag and drop.
        /// </summary>
        void grdAya_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)            //GarroNex data
        {
            //A check was clicked in the list
            AyaMapDetails Details = new AyaMapDetails();
            // e.Cell is the Name cell, the only button-style column, so its text is the
            // description shown in the dialog.
            Details.ObjectDescription = e.Cell.Value.ToString();
            // IsLinked is read from the hidden column filled by FillGrids. The add row never gets
            // here, because its Name cell is edit-styled.
            Details.IsLinked = (bool)e.Cell.Row.Cells["IsLinked"].Value;

            bool WasLinked = Details.IsLinked;
            IntegrationMap TargetMapItem = null;
            // A linked row's map is fetched by GarroNex ID to show the QuickBooks name stored on
            // it; the reference is kept so the same map can be removed after the dialog.
            if (WasLinked)
            {
                //The row is linked, bring up the unlink dialog
                TargetMapItem = Util.QBOIntegration.Maps[(System.Guid)e.Cell.Row.Cells["ID"].Value];
                Details.LinkedToDescription = TargetMapItem.Name;
            }
            else
            {
                //The row is not currently linked
                Details.LinkedToDescription = "Unlinked";
            }

            // Cancel writes nothing, OK with the link state unchanged writes nothing, and only OK
            // with a formerly linked row now unlinked removes and saves.
            DialogResult R = Details.ShowDialog();

            //If the user cancels, stop
            if (R != DialogResult.OK)
            {
                return;
            }


            //User wishes to proceed

            //Only act if the user unlinked a linked item
            if (!Details.IsLinked && WasLinked)
            {
                //A change, perform the removal
                Util.QBOIntegration.Maps.Remove(TargetMapItem);

                //Persist the removal
                Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();

                //Refresh all
                FillGrids();
            }

        }

        #region Data Grid row movement and drag and drop

        /// <summary>
        /// Drag payload item for GarroNex rows. ID is the GarroNex Guid.
        /// </summary>
        public struct AyaNameID
        {
            /// <summary>
            /// Name is the grid text, used for the wait window step and the confirmation dialogs.
            /// </summary>
            public string Name;
            public System.Guid ID;



        }

        /// <summary>
        /// Drag payload item for QuickBooks rows; ID keeps the QuickBooks text ID that maps store
        /// as ForeignID.
        /// </summary>
        public struct QBNameID
        {
            public string Name;
            public string ID;

        }

        /// <summary>
        /// Drag and drop payload holding the selected rows of a grid
        /// </summary>
        public class GridRowMoveData
        {
            /// <summary>
            /// Grid the drag started in; each drop handler compares it with itself to reject drops
            /// on the same grid.
            /// </summary>
            private UltraGrid mSource;
            /// <summary>
            /// Boxed AyaNameID or QBNameID values, never mixed, as chosen by mIsQBData.
            /// </summary>
            private System.Collections.ArrayList mRows;
            private bool mIsQBData;

            /// <summary>
            /// Throws ArgumentNullException for a null grid; otherwise it copies the selection at
            /// once, so later changes to the grid's selection do not alter the payload.
            /// </summary>
            public GridRowMoveData(UltraGrid source, bool IsQBData)
            {
                if (source == null)
                    throw new ArgumentNullException("source");

                mIsQBData = IsQBData;
                mSource = source;
                mRows = GetSelectedRows();
            }

            public UltraGrid Source
            {
                get { return mSource; }
            }

            public System.Collections.ArrayList Rows
            {
                get { return mRows; }
            }

            /// <summary>
            /// Builds one item per selected row, in selection order. For a QuickBooks row the ID
            /// cell is turned into text; for a GarroNex row it is unboxed as a Guid.
            /// </summary>
            private System.Collections.ArrayList GetSelectedRows()
            {
                System.Collections.ArrayList SelectedRows = new System.Collections.ArrayList(Source.Selected.Rows.Count);
                for (int i = 0; i < Source.Selected.Rows.Count; i++)
                {
                    if (mIsQBData)
                    {
                        QBNameID Item = new QBNameID();
                        Item.ID = Source.Selected.Rows[i].Cells["ID"].Value.ToString();
                        Item.Name = Source.Selected.Rows[i].Cells["Name"].Value.ToString();
                        SelectedRows.Add(Item);
                    }
                    else
                    {
                        AyaNameID Item = new AyaNameID();
                        Item.ID = (System.Guid)Source.Selected.Rows[i].Cells["ID"].Value;
                        Item.Name = Source.Selected.Rows[i].Cells["Name"].Value.ToString();
                        SelectedRows.Add(Item);
                    }
                }
                return SelectedRows;
            }
        }

        //Start mouse event handler
        void grdQB_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            //If the button that triggered this wasn't the left, just return. 
            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            // Identify the point on which the mouse button was clicked and save it as a Point object.
            Point Position = new Point(e.X, e.Y);

            // Obtain the UIElement from the point and store it in a ui variable.
            // For a row selector, a RowSelectorUIElement should be obtained.
            Infragistics.Win.UIElement ui = grdQB.DisplayLayout.UIElement.ElementFromPoint(Position);

            // Check if a ui element does exist. 
            if (ui != null)
            {
                // Try to access UIElement's context as a row
                Type UIVar = ui.GetContext().GetType();

                // Uses the same exact-type test as grdAya_MouseDown, and both grids arm the same
                // flag.
                if (UIVar == typeof(UltraGridRow))
                {
                    mDragSelecting = true;
                }
            }
        }


        void grdQB_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            mDragSelecting = false;
        }




        /// <summary>
        /// Mirrors grdAya_MouseMove, but passes true so the payload holds QBNameID items. An empty
        /// selection, or an add row as the first selected row, cancels the drag.
        /// </summary>
        void grdQB_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)            //Grid
        {
            if (e.Button == MouseButtons.Left)
            {
                //If drag selection in our events isn't engaged, then return
                if (!mDragSelecting)
                {
                    return;
                }

                if (grdQB.Selected.Rows.Count <= 0)
                {
                    return;
                }

                if (grdQB.Selected.Rows[0].IsAddRow)
                {
                    return;
                }

                GridRowMoveData GridData = new GridRowMoveData(grdQB, true);
                grdQB.DoDragDrop(GridData, DragDropEffects.Link);
            }
        }

        /// <summary>
        /// Uses the same acceptance rule as grdAya_DragEnter.
        /// </summary>
        void grdQB_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)//drag enter
        {
            if (e.Data.GetDataPresent(typeof(GridRowMoveData)))
                e.Effect = DragDropEffects.Link;
            else
                e.Effect = DragDropEffects.None;
        }


        /// <summary>
        /// Handles GarroNex rows dropped on the QuickBooks grid. The add row sends the dragged
        /// records to QuickBooks; a data row links all of them to that QuickBooks item after one
        /// confirmation listing their names.
        /// </summary>
        void grdQB_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)//drop
        {
            //Stop if we can't handle the drag effect
            if (e.Effect == DragDropEffects.Link)
            {
                //Retrieve the drag/drop data.
                GridRowMoveData GridData = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));

                if (grdQB.Equals(GridData.Source))
                    return;

                // Several GarroNex rows may be dropped on one QuickBooks row; each gets its own map
                // to the same foreign ID.
                Infragistics.Win.UltraWinGrid.UltraGridRow TargetRow = GetTargetRow(grdQB, e);

                if (TargetRow != null)
                {

                    //Can't link to template add row
                    if (TargetRow.IsTemplateAddRow)
                    {
                        //Warn that this proceedure will (should) import the data from GarroNex and create links in QB to it
                        if (DialogResult.No == MessageBox.Show("Create new data in QuickBooks for the selections at left?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                        {
                            return;
                        }

                        //User said ok, create it
                        DoDragCreate(GridData);

                        //and update the form
                        FillGrids();
                        return;
                    }

                    //Not template add row so it's a map request

                    //pop up list of potential maps proposed                  
                    LinkAyaObjectToQBConfirm LF = new LinkAyaObjectToQBConfirm();
                    // The confirm dialog lists the dragged GarroNex names in a single Name column.
                    // Nothing is written unless it returns OK.
                    LF.ToLabel = "QuickBooks " + TargetRow.Cells["Name"].Value.ToString();

                    //Create a one column datatable
                    DataTable LTable = new DataTable();
                    LTable.Columns.Add("Name", typeof(string));

                    //Fill it with the list of proposed matches from Aya
                    foreach (AyaNameID Aya in GridData.Rows)
                    {
                        DataRow Row = LTable.Rows.Add(new object[] { Aya.Name });
                    }

                    //Configure the dialog
                    LF.DTRows = LTable;

                    //Show the dialog
                    if (LF.ShowDialog() != DialogResult.OK)
                    {
                        return;
                    }

                    //Do it
                    foreach (AyaNameID Aya in GridData.Rows)
                    {
                        // The QuickBooks ID and name are read from the target row on each pass;
                        // they are the same for every dragged item.
                        System.String QBFID = TargetRow.Cells["ID"].Value.ToString();
                        System.String QBFName = TargetRow.Cells["Name"].Value.ToString();

                        IntegrationMap Map = null;
                        // Each dragged item is handled on its own. One with no map gets a new one,
                        // and one already mapped to this QuickBooks ID is skipped. One mapped
                        // elsewhere is repointed only if the user agrees to its own prompt, so
                        // declining keeps that item's old link while the others continue.
                        if (Util.QBOIntegration.Maps.Contains(Aya.ID))
                        {
                            //updating existing mapping
                            Map = Util.QBOIntegration.Maps[Aya.ID];

                            //Already linked to this item, nothing to do
                            if (Map.ForeignID == QBFID)
                                continue;

                            //Re/Warn that they are overwriting an existing mapping
                            string msg = "The GarroNex item [" + Aya.Name + "] is currently linked to the QuickBooks item [" + Map.Name + "]\nDo you want to link it to the QuickBooks item [" + QBFName + "] instead?";
                            // Any answer other than No counts as agreement.
                            if (DialogResult.No != MessageBox.Show(msg, "Linking confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                            {
                                //Just a record update
                                Map.ForeignID = QBFID;
                                Map.Name = TargetRow.Cells["Name"].Value.ToString();//Allow update of this field
                                Map.LastSync = DateTime.Now;
                            }
                        }
                        else
                        {
                            //Create a new one
                            Map = Util.QBOIntegration.Maps.Add(Util.QBOIntegration);
                            Map.RootObjectID = Aya.ID;
                            Map.RootObjectType = mObjectType;
                            Map.ForeignID = QBFID;
                            Map.Name = QBFName;
                            Map.LastSync = DateTime.Now;
                        }


                    }

                    //Save the mappings
                    Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();

                    //Refresh all
                    FillGrids();
                }
            }
        }


        /// <summary>
        /// Lists every GarroNex record of the current object type that is mapped to this QuickBooks
        /// ID. Many records can share one foreign ID. Rows the user clears in the dialog are
        /// unlinked.
        /// </summary>
        void grdQB_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)            //QB data
        {
            //A check was clicked in the list
            QBMapDetails Details = new QBMapDetails();
            // F is the QuickBooks ID of the clicked row, compared as text with each map's
            // ForeignID.
            string F = e.Cell.Row.Cells["ID"].Value.ToString();

            //set the "to" label and context
            Details.ToLabel = "QuickBooks " + e.Cell.Row.Cells["Name"].Value.ToString();

            //Create/init the maps data table to send to the dialog
            System.Data.DataTable MapsTable = new DataTable();

            // The table sent to the dialog has the same shape as dtAya. After OK it is read back,
            // and rows returning with IsLinked false are unlinked.
            DataColumn dataColumn1 = MapsTable.Columns.Add("ID", typeof(System.Guid));
            DataColumn dataColumn2 = MapsTable.Columns.Add("Name", typeof(string));
            DataColumn dataColumn3 = MapsTable.Columns.Add("IsLinked", typeof(bool));

            //Fill the maps table with current data
            foreach (IntegrationMap MapItem in Util.QBOIntegration.Maps)
            {
                // Maps of other object types that hold the same foreign ID are left out, so only
                // the links for the current view are listed.
                if (MapItem.RootObjectType == mObjectType)
                {
                    if (MapItem.ForeignID == F)
                    {
                        //It's a match
                        DataRow MapRow = MapsTable.Rows.Add(new object[] { MapItem.RootObjectID, AyaObjectNameFromID(MapItem.RootObjectID), true });
                    }
                }
            }

            Details.DTRows = MapsTable;

            DialogResult R = Details.ShowDialog();

            //If the user cancels, stop
            if (R != DialogResult.OK)
            {
                return;
            }

            // Records whether anything was removed, so OK with no change skips the save and the
            // refresh.
            bool SomeRemoved = false;

            //Look for removed mappings
            foreach (DataRow Row in MapsTable.Rows)
            {
                // The map of each unchecked row is found by its GarroNex ID and removed from the
                // collection; all removals are saved together below.
                if (!(bool)Row["IsLinked"])
                {
                    //We are unlinking the item
                    Util.QBOIntegration.Maps.Remove(Util.QBOIntegration.Maps[(System.Guid)Row["ID"]]);
                    SomeRemoved = true;

                }
            }

            if (SomeRemoved)
            {


                //Persist the changes
                Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();

                //Refresh all
                FillGrids();


            }
        }


        /// <summary>
        /// Helper to return the target row in a drag drop operation for a grid control or null if none
        /// </summary>
        /// <param name="targetGrid"></param>
        /// <param name="e"></param>
        /// <returns></returns>
        private Infragistics.Win.UltraWinGrid.UltraGridRow GetTargetRow(Infragistics.Win.UltraWinGrid.UltraGrid targetGrid, DragEventArgs e)
        {
            // determine the target
            Infragistics.Win.UltraWinGrid.UltraGridRow targetRow = null;

            // DragEventArgs carry screen coordinates, so the point is converted to the grid's
            // client space before the layout is hit-tested.
            Infragistics.Win.UIElement srcUI = targetGrid.DisplayLayout.UIElement.ElementFromPoint(targetGrid.PointToClient(new System.Drawing.Point(e.X, e.Y)));
            if (srcUI != null)
            {
                // Try to access UIElement's context as a row
                targetRow = (Infragistics.Win.UltraWinGrid.UltraGridRow)srcUI.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridRow));
            }
            // Null when the point hits no element or the element has no row context, for example a
            // column header.
            return targetRow;
        }

        //Perform the actual drag import from QB -> GarroNex
        private void DoDragImport(GridRowMoveData GridData)
        {
            //Refresh the display and wait for the grid ops to complete
            this.Refresh();
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            //Setup list of all potential import problems
            System.Collections.ArrayList Problems = new System.Collections.ArrayList();

            // The Waiting window shows the operation, and its Step shows the name of each item as
            // it is processed. The finally block closes it on every exit, including the early
            // return from the part dialog and a caught error.
            Waiting Wait = new Waiting();
            Wait.Visible=true;
            Wait.Ops = "Importing to GarroNex...";
            try
            {

                // Each branch passes the QuickBooks ID of every dragged item to the matching Util
                // import. Problems collects the strings those imports add, and they are shown
                // together after the loop.
                switch (mObjectType)
                {
                    case RootObjectTypes.Client:
                        foreach (QBNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportQBCustomer(N.ID, Problems);
                        }
                        break;
                    case RootObjectTypes.Vendor:
                        foreach (QBNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportQBVendor(N.ID, mVendorType, Problems);
                        }
                        break;
                    case RootObjectTypes.Part:

                        //Subform for part import - need parameters selected for that
                        SetAYImportPartVendor PartVendorForm = new SetAYImportPartVendor();

                        //Process user choices
                        if (System.Windows.Forms.DialogResult.OK != PartVendorForm.ShowDialog())
                        {
                            PartVendorForm.Dispose();
                            // Cancelling the part options dialog returns before any part is
                            // imported; the finally block still closes the wait window.
                            return;
                        }
                        PartVendorForm.Dispose();

                        foreach (QBNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportQBPart(N.ID, Problems);
                        }
                        break;
                    case RootObjectTypes.Rate:
                        foreach (QBNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            // Rate imports also receive the selected rate type and mRateID.
                            Util.ImportQBRate(N.ID, mRateType, mRateID, Problems);


                        }
                        break;
                    default:
                        // Only the four object types above are handled; any other value raises
                        // here and is reported through the catch below.
                        throw new NotSupportedException("GarroNex object type not supported in linking from QuickBooks: " + mObjectType.ToString());
                }


                // Problems are listed one per line in a dialog whose text can be copied, and the
                // wait window is hidden first.
                if (Problems.Count > 0)
                {
                    Wait.Visible = false;
                    System.Text.StringBuilder Msg = new StringBuilder();
                    Msg.Append("The following issue(s) were encountered while performing the import:\n\n");

                    foreach (string S in Problems)
                    {
                        Msg.Append(S).Append("\n");
                    }

                    CopyableMessageBox Dlg = new CopyableMessageBox(Msg.ToString());
                    Dlg.ShowDialog();
                }

            }
            catch (Exception E)
            {
                // An exception ends the loop, and its text from Util.CrackException is shown. The
                // caller then still reloads its list and the grids.
                Wait.Visible = false;
                CopyableMessageBox Dlg = new CopyableMessageBox("An issue arose in the import process, closing the link utility.\nError:\n" + Util.CrackException(E));
                Dlg.ShowDialog();
            }
            finally
            {
                Wait.Close();

            }

        }

        //Perform the actual drag import from GarroNex -> QB
        private void DoDragCreate(GridRowMoveData GridData)
        {

            // Follows the same pattern as DoDragImport in the other direction: options dialogs per
            // type first, then one Util export per dragged GarroNex ID, with problems gathered and
            // shown at the end.
            this.Refresh();
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            //Setup list of all potential import problems
            System.Collections.ArrayList Problems = new System.Collections.ArrayList();

            //Setup the waiting box
            Waiting Wait = new Waiting();
            Wait.Visible=true;
            Wait.Ops = "Importing to QuickBooks...";

            try
            {

                switch (mObjectType)
                {
                    case RootObjectTypes.Client:

                        // Customers ask for a tax code only when Util.QUSA is true; cancelling
                        // that dialog stops before any customer is created.
                        if (Util.QUSA)
                        {
                            SetQBImportCustomerTaxCode TaxForm = new SetQBImportCustomerTaxCode();
                            //Process user choices
                            if (System.Windows.Forms.DialogResult.OK != TaxForm.ShowDialog())
                            {
                                TaxForm.Dispose();
                                return;
                            }
                            TaxForm.Dispose();
                        }
                        foreach (AyaNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportAyaClient(N.ID, Problems);
                        }
                        break;
                    case RootObjectTypes.Vendor:
                        foreach (AyaNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportAyaVendor(N.ID, Problems);
                        }
                        break;
                    case RootObjectTypes.Rate:
                        //Service or markup rates being exported to QB

                        //Prompt now for the service and account info
                        //Only prompt for this once per operation
                        SetQBImportServiceRateAccounts RateForm = new SetQBImportServiceRateAccounts();
                        //Process user choices
                        if (System.Windows.Forms.DialogResult.OK != RateForm.ShowDialog())
                        {
                            RateForm.Dispose();
                            return;
                        }
                        RateForm.Dispose();

                        // The rate list is fetched once and passed to every ImportAyaRate call
                        // rather than loaded again for each item.
                        RatePickList RateData = RatePickList.GetList(false);

                        foreach (AyaNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportAyaRate(N.ID, RateData, Problems);
                        }
                        break;
                    case RootObjectTypes.Part:
                        //Part - showing and asking for inventory needs to take place
                        SetQBImportInventoryAccounts PartForm = new SetQBImportInventoryAccounts();
                        //Process user choices

                        if (System.Windows.Forms.DialogResult.OK != PartForm.ShowDialog())
                        {
                            PartForm.Dispose();
                            return;
                        }
                        // The inventory choice is read before the dialog is disposed and then
                        // applied to every dragged part.
                        bool InvImport = PartForm.ImportPartAsInventory;
                        PartForm.Dispose();

                        foreach (AyaNameID N in GridData.Rows)
                        {
                            Wait.Step = N.Name;
                            Util.ImportAyaPart(N.ID, Problems, InvImport);
                        }
                        break;
                    default:
                        throw new NotSupportedException("GarroNex object type not supported in linking to QuickBooks: " + mObjectType.ToString());
                }


                if (Problems.Count > 0)
                {
                    Wait.Visible=false;
                    System.Text.StringBuilder Msg = new StringBuilder();

                    Msg.Append("The following issue(s) were encountered while performing the import:\n\n");

                    foreach (string S in Problems)
                    {
                        Msg.Append(S).Append("\n");
                    }

                    CopyableMessageBox Dlg = new CopyableMessageBox(Msg.ToString());
                    Dlg.ShowDialog();
                    Dlg.Dispose();
                }
            }
            catch (Exception E)
            {
                // The error is shown in a copyable dialog, which is disposed after it closes; the
                // finally block then closes the wait window.
                CopyableMessageBox Dlg = new CopyableMessageBox("An issue arose in the import process, closing the link utility.\nError:\n" + Util.CrackException(E));
                Dlg.ShowDialog();
                Dlg.Dispose();
            }
            finally
            {
                Wait.Close();
            }
        }
        #endregion

        #region Helpers
        //Returns the display name of an GarroNex object of the current object type
        //if the object type is unrecognized * will * throw an exception

        private string AyaObjectNameFromID(Guid AyaID)
        {
            // Looks the ID up in the cached list for the current object type. That cache also
            // holds inactive records, so their names are found here even though FillGrids does not
            // list them; an ID absent from the cache gives '[Unknown]'.
            switch (mObjectType)
            {
                case RootObjectTypes.Client:
                    if (Util.AyaClientList.Contains(AyaID))
                        return Util.AyaClientList[AyaID].Name;
                    else
                        return "[Unknown]";
                case RootObjectTypes.Vendor:
                    if (Util.AyaVendorList.Contains(AyaID))
                        return Util.AyaVendorList[AyaID].Name;
                    else
                        return "[Unknown]";
                case RootObjectTypes.Rate:
                    if (Util.AyaRateList.Contains(AyaID))
                    {
                        RatePickList.RatePickListInfo Rate = Util.AyaRateList[AyaID];
                        return Rate.Name;
                    }
                    else
                        return "[Unknown]";
                case RootObjectTypes.Part:
                    if (Util.AyaPartList.Contains(AyaID))
                    {
                        PartPickList.PartPickListInfo Part = Util.AyaPartList[AyaID];
                        return Part.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat);  //Part # [Manuf Part # {Manufacturer}] Name
                    }
                    else
                        return "[Unknown]";
                default:
                    // Reached only for an object type outside the four cases.
                    throw new NotSupportedException("GarroNex object type not supported in AyaObjectNameFromID: " + mObjectType.ToString());
            }
        }
        #endregion


        #region AutoMap
        //AyaData will be on the left
        //QuickBooks data will be on the right
        private void AutoMap()
        {

            // The wait window is created before the try block so the finally block can close it
            // after both success and error.
            Waiting Wait = new Waiting();
            Wait.Visible = true;
            Wait.Ops = "Searching for identical data...";


            try
            {

                // For each active, unmapped GarroNex record of the current type and subtype, every
                // cached QuickBooks row whose Name equals the record's name gets a map through
                // AddMap. The comparison is exact and case-sensitive: 'North Yard' matches 'North
                // Yard' but not 'NORTH YARD' or 'North Yard.'.
                switch (mObjectType)
                {
                    case RootObjectTypes.Client:
                        foreach (ClientPickList.ClientPickListInfo Aya in Util.AyaClientList)
                        {
                            if (Aya.Active)
                            {
                                if (!Util.QBOIntegration.Maps.Contains(Aya.ID))
                                {
                                    //Not already mapped
                                    //Does it appear in our QBClient database cache
                                    foreach (DataRow QB in Util.QBClients.Rows)
                                    {
                                        // The inner loop continues after a match, so every
                                        // QuickBooks row with that name is passed to AddMap.
                                        if (QB["Name"].ToString() == (Aya.Name))
                                        {
                                            Wait.Step = Aya.Name;

                                            //Create the map
                                            this.AddMap(Aya.ID, mObjectType, QB["ID"].ToString(), Aya.Name);

                                        }
                                    }
                                }
                            }
                        }

                        break;
                    case RootObjectTypes.Vendor:

                        foreach (VendorPickList.VendorPickListInfo Aya in Util.AyaVendorList)
                        {
                            if (Aya.Active)
                            {
                                if (Aya.VendorType == mVendorType)
                                {
                                    if (!Util.QBOIntegration.Maps.Contains(Aya.ID))
                                    {

                                        //Not already mapped
                                        //Does it appear in our QB vendor cache
                                        foreach (DataRow QB in Util.QBVendors.Rows)
                                        {
                                            if (QB["Name"].ToString() == (Aya.Name))
                                            {
                                                Wait.Step = Aya.Name;
                                                //Create the map
                                                this.AddMap(Aya.ID, mObjectType, QB["ID"].ToString(), Aya.Name);
                                            }
                                        }
                                    }
                                }
                            }
                        }


                        break;

                    case RootObjectTypes.Rate:
                        //Rates (Service & Markup)

                        foreach (RatePickList.RatePickListInfo Aya in Util.AyaRateList)
                        {
                            if (Aya.Active)
                            {
                                if (Aya.RateType == mRateType)
                                {
                                    if (!Util.QBOIntegration.Maps.Contains(Aya.ID))
                                    {
                                        //Not already mapped
                                        //Does it appear in our QB item cache
                                        foreach (DataRow QB in Util.QBItems.Rows)
                                        {
                                            // Rate names are compared with every cached item row,
                                            // with no ItemType test.
                                            if (QB["Name"].ToString() == (Aya.Name))
                                            {
                                                Wait.Step = Aya.Name;
                                                //Create the map
                                                this.AddMap(Aya.ID, mObjectType, QB["ID"].ToString(), Aya.Name);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        break;

                    case RootObjectTypes.Part:
                        //Parts

                        foreach (PartPickList.PartPickListInfo Aya in Util.AyaPartList)
                        {
                            if (Aya.Active)
                            {
                                if (!Util.QBOIntegration.Maps.Contains(Aya.ID))
                                {
                                    //Not already mapped, does it appear in our QB cache
                                    foreach (DataRow QB in Util.QBItems.Rows)
                                    {
                                        // A part also matches when the QuickBooks name equals its
                                        // part number. The map stores the part's Name, not its
                                        // display name.
                                        if ((QB["Name"].ToString() == (Aya.Name)) || (QB["Name"].ToString() == (Aya.PartNumber)))
                                        {
                                            Wait.Step = Aya.Name;
                                            //Create the map
                                            this.AddMap(Aya.ID, mObjectType, QB["ID"].ToString(), Aya.Name);
                                        }
                                    }
                                }
                            }
                        }
                            break;
                }

                //Close any open wait dialog
                Wait.Visible = false;

                //Repaint grids with new data now that they are fixed
                FillGrids();


            }
            catch (Exception E)
            {
                // An error stops the search. Maps created before it are already stored, because
                // AddMap saves after each one.
                Wait.Visible=false;
                CopyableMessageBox Dlg = new CopyableMessageBox("An issue arose in the import process, closing the link utility.\nError:\n" + Util.CrackException(E));
                Dlg.ShowDialog();
            }
            finally
            {
                Wait.Close();
            }

        }

        //Helper for above
        private void AddMap(System.Guid AyaID, RootObjectTypes ObjectType, string ForeignID, string Name)
        {
            // Adds one map and saves the integration at once, so each automatic link is stored on
            // its own and the cached integration is replaced after every call.
            IntegrationMap Map = Util.QBOIntegration.Maps.Add(Util.QBOIntegration);
            Map.RootObjectID = AyaID;
            Map.RootObjectType = ObjectType;
            Map.ForeignID = ForeignID;
            Map.Name = Name;
            Map.LastSync = DateTime.Now;

            //Persist the mappings
            Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();

        }
        #endregion

        #region Part Prices

        /// <summary>
        /// Copies Retail and Cost from the cached QuickBooks item to each active, linked GarroNex
        /// part whose values differ. Only changed parts are loaded and saved.
        /// </summary>
        private void UpdatePartPrices()
        {
            // Only an explicit Yes goes on.
            if (DialogResult.Yes != MessageBox.Show("This operation will adjust pricing as it appears in QuickBooks for GarroNex items that are linked\nDo you want to do this?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                return;

            Waiting Wait = new Waiting();
            Wait.Visible = true;
            Wait.Ops = "Analyzing parts & auto adjusting pricing...";

            // Counts the parts actually saved; the finally block reports it and decides whether
            // the form closes.
            int ChangedCount = 0;
            try
            {
                foreach (PartPickList.PartPickListInfo Aya in Util.AyaPartList)
                {
                    if (Aya.Active)
                    {
                        if (Util.QBOIntegration.Maps.Contains(Aya.ID))
                        {
                            // DataTable.Find searches by the table's primary key, so QBItems must
                            // have one. The map's ForeignID is matched against that key, and the
                            // result is null when the item is not cached.
                            DataRow QB = Util.QBItems.Rows.Find(Util.QBOIntegration.Maps[Aya.ID].ForeignID);

                            //Linked item no longer present in QuickBooks
                            if (QB == null)
                                continue;

                            // Both columns are unboxed as decimal, so they must hold decimal
                            // values.
                            decimal QBRetail = (decimal)QB["Retail"];
                            decimal QBCost = (decimal)QB["Cost"];

                            // Example: cached Retail 12.50 and Cost 8.00 against GarroNex Retail
                            // 10.00 and Cost 8.00 differ on Retail. The full part is loaded, both
                            // values are overwritten with the QuickBooks ones, it is saved, and
                            // ChangedCount becomes 1. Parts whose values are equal are never
                            // loaded.
                            if ((Aya.Retail != QBRetail) || (Aya.Cost != QBCost))
                            {
                                //Do it
                                Wait.Step = Aya.Name;
                                Part Mod = Part.GetItem(Aya.ID);

                                //Price
                                Mod.Retail = QBRetail;
                                Mod.Cost = QBCost;
                                Mod.Save();
                                ChangedCount++;
                            }

                        }
                    }

                }


                Wait.Visible = false;
            }
            catch (Exception E)
            {
                Wait.Visible = false;
                CopyableMessageBox Dlg = new CopyableMessageBox("An issue arose while trying to analyze and change rates, error:\n" + Util.CrackException(E));
                Dlg.ShowDialog();
            }
            finally
            {
                Wait.Close();

                // The summary runs from finally, so it also appears after an error and then counts
                // only the parts saved before it. Any change closes the form with DialogResult
                // Abort.
                if (ChangedCount == 0)
                    System.Windows.Forms.MessageBox.Show("GarroNex and QuickBooks are in sync in regard to parts pricing");
                else
                {
                    System.Windows.Forms.MessageBox.Show(ChangedCount.ToString() + " GarroNex parts information updated by QuickBooks");
                    //Return a signal that a change has occurred.
                    this.DialogResult = DialogResult.Abort;
                    this.Close();
                }
            }
        }

        #endregion
    }
}
