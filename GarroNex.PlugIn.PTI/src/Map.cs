/*
 * Lets the user link, import and export records between the Aya lists and the PT tables held by
 * Util, using two side-by-side Infragistics grids. Refresh_Grids fills ayatable and qbtable from
 * those lists using three selectors: the object type, the vendor or rate subtype, and the linked
 * filter. Toolbar clicks change the selectors and then reload the grids. Dragging selected rows
 * from one grid copies them into a GridRowMoveData. Dropping that on a data row of the other grid
 * creates or updates IntegrationMap entries in Util.PTI, while dropping it on the blank add row
 * imports or exports. Every map change ends with Util.PTI.Save(), whose result replaces Util.PTI,
 * followed by a grid reload.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using System.Text;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.PTI
{
	
	//The Map form.
	public class Map : System.Windows.Forms.Form
	{
		//Required by WinForms Designer
		private System.Windows.Forms.Panel Panel;
		/// <summary>
		/// The four dock areas hold the toolbar on each edge of the form; in the designer layout
		/// only the top one has any height, 26 pixels.
		/// </summary>
		private UltraToolbarsDockArea _Map_Toolbars_Dock_Area_Left;
		private UltraToolbarsDockArea _Map_Toolbars_Dock_Area_Right;
		private UltraToolbarsDockArea _Map_Toolbars_Dock_Area_Top;
		private UltraToolbarsDockArea _Map_Toolbars_Dock_Area_Bottom;
		/// <summary>
		/// Right-hand grid bound to qbtable; its rows carry string ids from the PT tables, and
		/// drags from it produce PTNameID entries.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid qb;
		private UltraToolbarsManager toolbarsManager;
		/// <summary>
		/// Left-hand grid bound to ayatable; its rows carry Guid ids of Aya objects, and drags from
		/// it produce AyaNameID entries.
		/// </summary>
		private UltraGrid aya;
		private System.ComponentModel.IContainer components;//Required by WinForms Designer
		/// <summary>
		/// Backing table for aya with the columns id (Guid), name and linked; each Refresh_Grids
		/// call clears and refills it.
		/// </summary>
		private DataTable ayatable;
		/// <summary>
		/// Backing table for qb with the columns id (string), a display name made of the id and the
		/// name, and linked.
		/// </summary>
		private DataTable qbtable;
		/// <summary>
		/// Vendor subtype filter, read only when mAyaType is Vendor; it keeps its enum default
		/// until a vendor tool is clicked.
		/// </summary>
		private VendorTypes mVendorTypes;
		/// <summary>
		/// Linked filter used by ApplyCriteria; it starts at All (value 0), which matches the
		/// filter_all tool that the designer checks.
		/// </summary>
		private CombineButtonsCriteria mCombineButtonsCriteria;
		/// <summary>
		/// Rate subtype for the rate views; the rates_regular and rates_travel tools set it
		/// together with mAyaType.
		/// </summary>
		private RateTypes mRateTypes;
		/// <summary>
		/// Shared by both grids: MouseDown sets it over a row, MouseUp clears it, and MouseMove
		/// starts a drag only while it is true.
		/// </summary>
		private bool mdragging;
		/// <summary>
		/// Object type now shown. It decides which lists Refresh_Grids loads, which Util import or
		/// export call runs, and the RootObjectType written into new maps. It starts at Client.
		/// </summary>
		private RootObjectTypes mAyaType = RootObjectTypes.Client;
		/// <summary>
		/// Passed unchanged to Util.ImportPTRate; Refresh_Grids resets it to Guid.Empty each time
		/// the rate view loads.
		/// </summary>
		private System.Guid motherid = System.Guid.Empty;
		
		public Map()
		{	//Init form
			// InitializeComponent must run first so that aya and qb exist before the tables are
			// bound to them.
			InitializeComponent();

			//Set up grids
			//Create the right columnset for each grid 
			#region grid setup
			//Aya grid 
			ayatable = new System.Data.DataTable("dt");
			ayatable.Columns.Add("id", typeof(System.Guid));
			ayatable.Columns.Add("name", typeof(System.String));
			DataColumn aylinkcolumn = ayatable.Columns.Add("linked", typeof(System.Boolean));
			// The DefaultView sort keeps the grid ordered by name, whatever order Refresh_Grids
			// adds rows in.
			ayatable.DefaultView.Sort = "name ASC";


			//QB grid 
			qbtable = new System.Data.DataTable("dt");  //string type for QB entries
			// The foreign id column is a string, unlike the Guid ids on the Aya side;
			// GridRowMoveData and the drop handlers depend on this when they read the id cell.
			DataColumn qbidcolumn = qbtable.Columns.Add("id", typeof(System.String));
			DataColumn qbnamecolumn = qbtable.Columns.Add("name", typeof(System.String));
			qbtable.Columns.Add("linked", typeof(System.Boolean));
			qbtable.DefaultView.Sort = "name ASC";

			//Assign them as binding sources
			aya.DataSource = ayatable;
			// Binding must come before SetupUltraGridStyle, which looks up the id, linked and name
			// columns in band 0; those columns appear only once a source that has them is bound.
			qb.DataSource = qbtable;

			//Set up the grids
			SetupUltraGridStyle(aya);
			SetupUltraGridStyle(qb);
			#endregion

			//Set up the addrow texts
			aya.DisplayLayout.Rows.TemplateAddRow.Cells["name"].Value = "Drop Peachtree items here to import them";
			// The template add row is the drop target for import and export, so its name cell
			// shows the prompt text.
			qb.DisplayLayout.Rows.TemplateAddRow.Cells["name"].Value = "Drop GarroNex items here to export them";

			Icon = GarroNex.PlugIn.PTI.Properties.Resources.PTI16icon;
		}
		
		private  void SetupUltraGridStyle(UltraGrid ultraGrid)
		{
			// Overrides the designer's CaptionVisible False, so both grids show a caption.
			ultraGrid.DisplayLayout.CaptionVisible = DefaultableBoolean.True;
			ultraGrid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
			// id and linked stay in the table for lookups and for the link icon, but they are
			// hidden, which leaves only name visible.
			ultraGrid.DisplayLayout.Bands[0].Columns["id"].Hidden = true;
			ultraGrid.DisplayLayout.Bands[0].Columns["linked"].Hidden = true;
			// A button-style name cell makes a click raise ClickCellButton, which opens the map
			// details dialog.
			ultraGrid.DisplayLayout.Bands[0].Columns["name"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
			ultraGrid.DisplayLayout.Override.TemplateAddRowAppearance.BackColor = SystemColors.Window;

			// The add row's name cell goes back to an edit style, so it shows the prompt text and
			// does not act as a button.
			ultraGrid.DisplayLayout.Rows.TemplateAddRow.Cells["name"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
			ultraGrid.DisplayLayout.Rows.TemplateAddRow.Appearance.FontData.Bold = DefaultableBoolean.True;
			// A 15-pixel separator sets the fixed add row apart from the data rows above it.
			ultraGrid.DisplayLayout.Override.SpecialRowSeparatorHeight = 15;
			ultraGrid.DisplayLayout.Override.SpecialRowSeparatorAppearance.BackColor = SystemColors.Control;
		}

		//Dispose of managed resources
		protected override void Dispose( bool disposing )
		{
			// The designer components are released only on explicit disposal; the base call runs
			// in both cases.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

	   
		#region Windows Forms Designer generated code
		//Required method for Designer support - do not modify
		//the contents of this method with the code editor.
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = new Infragistics.Win.UltraWinToolbars.OptionSet("Filter");
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Toolbar");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("objects");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("view");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("auto_link");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("objects");
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Map));
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("clients");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("rates");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("parts");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("vendors");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("clients");
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("parts");
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("view");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_all", "Filter");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_linked", "Filter");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_unlinked", "Filter");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_linked", "Filter");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_unlinked", "Filter");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("filter_all", "Filter");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("vendors");
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Manufacturers");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Subcontractors");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Third party repair");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Shippers");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Wholesalers");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Manufacturers");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Subcontractors");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Third party repair");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Shippers");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Wholesalers");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("rates");
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("rates_regular");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("rates_travel");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("rates_regular");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("rates_travel");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("auto_link");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("help");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_link");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_import");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_export");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_link");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_import");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("help_export");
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
			Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.Panel = new System.Windows.Forms.Panel();
			this.aya = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.qb = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this._Map_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._Map_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._Map_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._Map_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.Panel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.aya)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.qb)).BeginInit();
			this.SuspendLayout();
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			optionSet1.AllowAllUp = false;
			this.toolbarsManager.OptionSets.Add(optionSet1);
			this.toolbarsManager.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            popupMenuTool2,
            buttonTool1});
			ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Text = "Toolbar";
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
			popupMenuTool3.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.True;
			appearance1.BackColor = System.Drawing.Color.Red;
			appearance1.BackColor2 = System.Drawing.Color.Yellow;
			appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance1.FontData.BoldAsString = "False";
			appearance1.FontData.Name = "Arial";
			appearance1.FontData.SizeInPoints = 16F;
			appearance1.ForeColor = System.Drawing.Color.Black;
			appearance1.ImageVAlign = Infragistics.Win.VAlign.Top;
			appearance1.TextHAlignAsString = "Left";
			popupMenuTool3.Settings.SideStripAppearance = appearance1;
			popupMenuTool3.Settings.SideStripText = "Help";
			popupMenuTool3.Settings.SideStripWidth = 18;
			appearance2.Image = resources.GetObject("appearance2.Image");
			popupMenuTool3.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
			appearance3.Image = resources.GetObject("appearance3.Image");
			popupMenuTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
			popupMenuTool3.SharedPropsInternal.Caption = "Objects";
			popupMenuTool3.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool2,
            popupMenuTool4,
            buttonTool3,
            popupMenuTool5});
			appearance4.Image = resources.GetObject("appearance4.Image");
			buttonTool4.SharedPropsInternal.AppearancesLarge.Appearance = appearance4;
			appearance5.Image = resources.GetObject("appearance5.Image");
			buttonTool4.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
			buttonTool4.SharedPropsInternal.Caption = "Clients";
			appearance6.Image = resources.GetObject("appearance6.Image");
			buttonTool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
			appearance7.Image = resources.GetObject("appearance7.Image");
			buttonTool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
			buttonTool5.SharedPropsInternal.Caption = "Parts";
			popupMenuTool6.SharedPropsInternal.Caption = "Show";
			stateButtonTool1.Checked = true;
			stateButtonTool1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool2.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool3.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            stateButtonTool1,
            stateButtonTool2,
            stateButtonTool3});
			stateButtonTool4.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool4.OptionSetKey = "Filter";
			stateButtonTool4.SharedPropsInternal.Caption = "Linked only";
			stateButtonTool5.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool5.OptionSetKey = "Filter";
			stateButtonTool5.SharedPropsInternal.Caption = "Not linked only";
			stateButtonTool6.Checked = true;
			stateButtonTool6.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool6.OptionSetKey = "Filter";
			stateButtonTool6.SharedPropsInternal.Caption = "All";
			appearance8.Image = resources.GetObject("appearance8.Image");
			popupMenuTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
			appearance9.Image = resources.GetObject("appearance9.Image");
			popupMenuTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
			popupMenuTool7.SharedPropsInternal.Caption = "Vendors";
			popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            buttonTool10});
			buttonTool11.SharedPropsInternal.Caption = "Manufacturers";
			buttonTool12.SharedPropsInternal.Caption = "Subcontractors";
			buttonTool13.SharedPropsInternal.Caption = "Third party repair";
			buttonTool14.SharedPropsInternal.Caption = "Shippers";
			buttonTool15.SharedPropsInternal.Caption = "Wholesalers";
			appearance10.Image = resources.GetObject("appearance10.Image");
			popupMenuTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
			appearance11.Image = resources.GetObject("appearance11.Image");
			popupMenuTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
			popupMenuTool8.SharedPropsInternal.Caption = "Rates";
			popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool16,
            buttonTool17});
			buttonTool18.SharedPropsInternal.Caption = "Regular rates";
			buttonTool19.SharedPropsInternal.Caption = "Travel rates";
			buttonTool20.SharedPropsInternal.Caption = "Auto link";
			buttonTool20.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool9.SharedPropsInternal.Caption = "Help";
			popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool21,
            buttonTool22,
            buttonTool23});
			buttonTool24.SharedPropsInternal.Caption = "Drag an item onto an item in the other list to link them";
			buttonTool25.SharedPropsInternal.Caption = "Drag Peachtree items onto the blank GarroNex row to import them";
			buttonTool26.SharedPropsInternal.Caption = "Drag GarroNex items onto the blank Peachtree row to export them";
			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool6,
            stateButtonTool4,
            stateButtonTool5,
            stateButtonTool6,
            popupMenuTool7,
            buttonTool11,
            buttonTool12,
            buttonTool13,
            buttonTool14,
            buttonTool15,
            popupMenuTool8,
            buttonTool18,
            buttonTool19,
            buttonTool20,
            popupMenuTool9,
            buttonTool24,
            buttonTool25,
            buttonTool26});
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			// 
			// Panel
			// 
			this.Panel.Controls.Add(this.aya);
			this.Panel.Controls.Add(this.qb);
			this.Panel.Cursor = System.Windows.Forms.Cursors.Default;
			this.Panel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Panel.Location = new System.Drawing.Point(0, 26);
			this.Panel.Name = "Panel";
			this.Panel.Size = new System.Drawing.Size(632, 427);
			this.Panel.TabIndex = 0;
			// 
			// aya
			// 
			this.aya.AllowDrop = true;
			appearance12.BackColor = System.Drawing.SystemColors.Window;
			appearance12.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.aya.DisplayLayout.Appearance = appearance12;
			this.aya.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			appearance13.BackColor = System.Drawing.Color.Yellow;
			appearance13.BackColor2 = System.Drawing.Color.Red;
			appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance13.FontData.BoldAsString = "False";
			appearance13.FontData.SizeInPoints = 12F;
			appearance13.ForeColor = System.Drawing.Color.Black;
			this.aya.DisplayLayout.CaptionAppearance = appearance13;
			this.aya.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance14.BorderColor = System.Drawing.SystemColors.Window;
			this.aya.DisplayLayout.GroupByBox.Appearance = appearance14;
			appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
			this.aya.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
			this.aya.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance16.BackColor2 = System.Drawing.SystemColors.Control;
			appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
			this.aya.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
			this.aya.DisplayLayout.MaxColScrollRegions = 1;
			this.aya.DisplayLayout.MaxRowScrollRegions = 1;
			appearance17.BackColor = System.Drawing.SystemColors.Window;
			appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
			this.aya.DisplayLayout.Override.ActiveCellAppearance = appearance17;
			appearance18.BackColor = System.Drawing.SystemColors.Highlight;
			appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.aya.DisplayLayout.Override.ActiveRowAppearance = appearance18;
			this.aya.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
			this.aya.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.aya.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.aya.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.aya.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance19.BackColor = System.Drawing.SystemColors.Window;
			this.aya.DisplayLayout.Override.CardAreaAppearance = appearance19;
			appearance20.BorderColor = System.Drawing.Color.Silver;
			appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.aya.DisplayLayout.Override.CellAppearance = appearance20;
			this.aya.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			this.aya.DisplayLayout.Override.CellPadding = 0;
			appearance21.BackColor = System.Drawing.SystemColors.Control;
			appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance21.BorderColor = System.Drawing.SystemColors.Window;
			this.aya.DisplayLayout.Override.GroupByRowAppearance = appearance21;
			appearance22.TextHAlignAsString = "Left";
			this.aya.DisplayLayout.Override.HeaderAppearance = appearance22;
			this.aya.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.aya.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance23.BackColor = System.Drawing.Color.Yellow;
			appearance23.BackColor2 = System.Drawing.Color.Red;
			appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance23.FontData.BoldAsString = "False";
			appearance23.ForeColor = System.Drawing.Color.Black;
			this.aya.DisplayLayout.Override.HotTrackRowAppearance = appearance23;
			appearance24.BackColor = System.Drawing.SystemColors.Window;
			appearance24.BorderColor = System.Drawing.Color.Silver;
			this.aya.DisplayLayout.Override.RowAppearance = appearance24;
			this.aya.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.aya.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.aya.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.aya.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag;
			appearance25.BackColor = System.Drawing.Color.White;
			this.aya.DisplayLayout.Override.TemplateAddRowAppearance = appearance25;
			this.aya.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.aya.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.aya.Location = new System.Drawing.Point(5, 3);
			this.aya.Name = "aya";
			this.aya.Size = new System.Drawing.Size(177, 231);
			this.aya.TabIndex = 0;
			this.aya.Text = "dt";
			this.aya.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.aya_InitializeRow);
			this.aya.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.aya_ClickCellButton);
			this.aya.DragDrop += new System.Windows.Forms.DragEventHandler(this.aya_DragDrop);
			this.aya.DragEnter += new System.Windows.Forms.DragEventHandler(this.aya_DragEnter);
			this.aya.MouseDown += new System.Windows.Forms.MouseEventHandler(this.aya_MouseDown);
			this.aya.MouseMove += new System.Windows.Forms.MouseEventHandler(this.aya_MouseMove);
			this.aya.MouseUp += new System.Windows.Forms.MouseEventHandler(this.aya_MouseUp);
			// 
			// qb
			// 
			this.qb.AllowDrop = true;
			appearance26.BackColor = System.Drawing.SystemColors.Window;
			appearance26.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.qb.DisplayLayout.Appearance = appearance26;
			this.qb.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.qb.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance27.BackColor = System.Drawing.Color.Gold;
			appearance27.FontData.BoldAsString = "False";
			appearance27.FontData.SizeInPoints = 12F;
			appearance27.ForeColor = System.Drawing.Color.Black;
			this.qb.DisplayLayout.CaptionAppearance = appearance27;
			this.qb.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance28.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance28.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance28.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance28.BorderColor = System.Drawing.SystemColors.Window;
			this.qb.DisplayLayout.GroupByBox.Appearance = appearance28;
			appearance29.ForeColor = System.Drawing.SystemColors.GrayText;
			this.qb.DisplayLayout.GroupByBox.BandLabelAppearance = appearance29;
			this.qb.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.qb.DisplayLayout.GroupByBox.Hidden = true;
			appearance30.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance30.BackColor2 = System.Drawing.SystemColors.Control;
			appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance30.ForeColor = System.Drawing.SystemColors.GrayText;
			this.qb.DisplayLayout.GroupByBox.PromptAppearance = appearance30;
			this.qb.DisplayLayout.MaxColScrollRegions = 1;
			this.qb.DisplayLayout.MaxRowScrollRegions = 1;
			appearance31.BackColor = System.Drawing.SystemColors.Window;
			appearance31.ForeColor = System.Drawing.SystemColors.ControlText;
			this.qb.DisplayLayout.Override.ActiveCellAppearance = appearance31;
			appearance32.BackColor = System.Drawing.SystemColors.Highlight;
			appearance32.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.qb.DisplayLayout.Override.ActiveRowAppearance = appearance32;
			this.qb.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
			this.qb.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.qb.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.qb.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.qb.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance33.BackColor = System.Drawing.SystemColors.Window;
			this.qb.DisplayLayout.Override.CardAreaAppearance = appearance33;
			appearance34.BorderColor = System.Drawing.Color.Silver;
			appearance34.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.qb.DisplayLayout.Override.CellAppearance = appearance34;
			this.qb.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			this.qb.DisplayLayout.Override.CellPadding = 0;
			appearance35.BackColor = System.Drawing.SystemColors.Control;
			appearance35.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance35.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance35.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance35.BorderColor = System.Drawing.SystemColors.Window;
			this.qb.DisplayLayout.Override.GroupByRowAppearance = appearance35;
			appearance36.TextHAlignAsString = "Left";
			this.qb.DisplayLayout.Override.HeaderAppearance = appearance36;
			this.qb.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.qb.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance37.BackColor = System.Drawing.Color.Gold;
			appearance37.FontData.BoldAsString = "False";
			appearance37.ForeColor = System.Drawing.Color.White;
			this.qb.DisplayLayout.Override.HotTrackRowAppearance = appearance37;
			appearance38.BorderColor = System.Drawing.Color.Silver;
			this.qb.DisplayLayout.Override.RowAppearance = appearance38;
			this.qb.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.qb.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.qb.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.qb.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag;
			appearance39.BackColor = System.Drawing.SystemColors.ControlLight;
			this.qb.DisplayLayout.Override.TemplateAddRowAppearance = appearance39;
			this.qb.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.qb.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.qb.Location = new System.Drawing.Point(211, 3);
			this.qb.Name = "qb";
			this.qb.Size = new System.Drawing.Size(190, 235);
			this.qb.TabIndex = 0;
			this.qb.Text = "dt";
			this.qb.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.qb_InitializeRow);
			this.qb.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.qb_ClickCellButton);
			this.qb.DragDrop += new System.Windows.Forms.DragEventHandler(this.qb_DragDrop);
			this.qb.DragEnter += new System.Windows.Forms.DragEventHandler(this.qb_DragEnter);
			this.qb.MouseDown += new System.Windows.Forms.MouseEventHandler(this.qb_MouseDown);
			this.qb.MouseMove += new System.Windows.Forms.MouseEventHandler(this.qb_MouseMove);
			this.qb.MouseUp += new System.Windows.Forms.MouseEventHandler(this.qb_MouseUp);
			// 
			// _Map_Toolbars_Dock_Area_Left
			// 
			this._Map_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Map_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._Map_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._Map_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Map_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 26);
			this._Map_Toolbars_Dock_Area_Left.Name = "_Map_Toolbars_Dock_Area_Left";
			this._Map_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 427);
			this._Map_Toolbars_Dock_Area_Left.ToolbarsManager = this.toolbarsManager;
			// 
			// _Map_Toolbars_Dock_Area_Right
			// 
			this._Map_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Map_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._Map_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._Map_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Map_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632, 26);
			this._Map_Toolbars_Dock_Area_Right.Name = "_Map_Toolbars_Dock_Area_Right";
			this._Map_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 427);
			this._Map_Toolbars_Dock_Area_Right.ToolbarsManager = this.toolbarsManager;
			// 
			// _Map_Toolbars_Dock_Area_Top
			// 
			this._Map_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Map_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._Map_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._Map_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Map_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._Map_Toolbars_Dock_Area_Top.Name = "_Map_Toolbars_Dock_Area_Top";
			this._Map_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632, 26);
			this._Map_Toolbars_Dock_Area_Top.ToolbarsManager = this.toolbarsManager;
			// 
			// _Map_Toolbars_Dock_Area_Bottom
			// 
			this._Map_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._Map_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._Map_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._Map_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._Map_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 453);
			this._Map_Toolbars_Dock_Area_Bottom.Name = "_Map_Toolbars_Dock_Area_Bottom";
			this._Map_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632, 0);
			this._Map_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.toolbarsManager;
			// 
			// Map
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(632, 453);
			this.Controls.Add(this.Panel);
			this.Controls.Add(this._Map_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._Map_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._Map_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._Map_Toolbars_Dock_Area_Top);
			this.Name = "Map";
			this.Text = "Map";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Map_Closing);
			this.Load += new System.EventHandler(this.Map_Load);
			this.SizeChanged += new System.EventHandler(this.Map_Layout);
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.Panel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.aya)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.qb)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

        //Split the panel between the two grids
        private void Map_Layout(object sender, System.EventArgs e)
        {
            int HalfWidth;
            int Height;
            
            // Worked example: with a panel 632 pixels wide, HalfWidth is 316. aya then spans x 0
            // to 301, and qb starts at 331 with the same width of 301, which leaves a 30-pixel gap
            // in the middle.
            Rectangle courseContainerRect = this.Panel.DisplayRectangle;
            HalfWidth = (courseContainerRect.Width / 2);
            Height = this.Panel.DisplayRectangle.Height;

            //SuspendLayout
            this.aya.SuspendLayout();
            this.qb.SuspendLayout();

            this.aya.Bounds = new Rectangle(0, 0, HalfWidth - 15, Height);
            this.qb.Bounds = new Rectangle(HalfWidth + 15, 0, HalfWidth - 15, Height);

            //ResumeLayout
            this.aya.ResumeLayout();
            this.qb.ResumeLayout();
        }
      
        //TRIGGERS
        private void Map_Load(object sender, System.EventArgs e)
        {
            // Map_Layout ignores its arguments, so passing null is enough to size the grids before
            // the first load.
            this.Map_Layout(null, null);
            // The first fill uses the starting selectors: clients, with every item shown.
            this.Refresh_Grids();
        }

        private void Map_Closing(object sender, CancelEventArgs e)
        {
        }



        //Set up grids - happens when reconnecting and refreshing
		//Load the database field lists into the grids from the database
        private void Refresh_Grids() 
        {
            // BeginUpdate stops painting while both tables are rebuilt; EndUpdate at the end pairs
            // with it, and no branch in between returns early.
            qb.BeginUpdate();
			aya.BeginUpdate();

            //clear current table data
            ayatable.Rows.Clear();
            // Both tables are emptied first, so each call rebuilds the view from the Util lists
            // and the current maps; nothing from the previous view is kept.
            qbtable.Rows.Clear();

			//set default grid addrow text
			qb.DisplayLayout.Rows.TemplateAddRow.Hidden = false;
           
            //Supply grids with data
            switch (mAyaType)
            {
                // Client view: active Aya clients on the left and every row of Util.PTClients on
                // the right, each filtered by its own linked state.
                case RootObjectTypes.Client:
                    //Load Aya Clients
                    foreach (ClientPickList.ClientPickListInfo dr in Util.AyaClientList)
                    {
                        if (dr.Active)
                        {
                            // On the Aya side a map is looked up by object id alone.
                            bool linked = Util.PTI.Maps.Contains(dr.ID);
                            if (ApplyCriteria(linked))
                                ayatable.Rows.Add(new object[] { dr.ID, dr.Name, linked });
                        }
					}
					//Load QB Customers
					foreach (DataRow dr in Util.PTClients.Rows)
					{
                        // The foreign-side lookup also passes the object type being shown.
                        bool linked = Util.PTI.Maps.Contains(dr["id"].ToString(), RootObjectTypes.Client);
                        // The display name is id, a dash, then name; for example, id C100 with
                        // name Smith shows as "C100 - Smith". The link handlers store this same
                        // text as the map's Name.
                        if (ApplyCriteria(linked))
                            qbtable.Rows.Add(new object[] { dr["id"].ToString(), dr["id"].ToString() + " - " + dr["name"].ToString(), linked });
					}
                    break;

                case RootObjectTypes.Vendor:
                    //Load Aya Vendors
                    foreach (VendorPickList.VendorPickListInfo dr in Util.AyaVendorList)
                    {
                        // Vendor views show only active vendors of the chosen subtype on the Aya
                        // side; the foreign side lists every PT vendor.
                        if (dr.Active && dr.VendorType == mVendorTypes)
                        {
                            bool linked = Util.PTI.Maps.Contains(dr.ID);
                            if (ApplyCriteria(linked))
                                ayatable.Rows.Add(new object[] { dr.ID, dr.Name, linked });
                        }
					}
					//Load QB Vendors
					foreach (DataRow dr in Util.PTVendors.Rows)
					{
                        bool linked = Util.PTI.Maps.Contains(dr["id"].ToString(), RootObjectTypes.Vendor);
                        if (ApplyCriteria(linked))
                            qbtable.Rows.Add(new object[] { dr["id"].ToString(), dr["id"].ToString() + " - " + dr["name"].ToString(), linked });
                    }
                    break;

                // Rate view: the foreign grid's add row is hidden, so rates have no export drop
                // target.
                case RootObjectTypes.Rate:
                    motherid = System.Guid.Empty;
                    //Setting the following after the grid has been setup via setting up the band to no rows will
                    //throw an exception
                    qb.DisplayLayout.Rows.TemplateAddRow.Hidden = true;

                    //Load Aya Rates
                    foreach (RatePickList.RatePickListInfo dr in Util.AyaRateList)
                    {
                        if (dr.Active && dr.RateType == mRateTypes)
                        {
                            bool linked = Util.PTI.Maps.Contains(dr.ID);
                            if (ApplyCriteria(linked))
                                ayatable.Rows.Add(new object[] { dr.ID, dr.Name, linked });
                        }
                    }
					//Load QB Items
					foreach (DataRow dr in Util.PTItems.Rows)
					{
						// The itemtype column is cast straight to Util.ptitemtype; rates list only
						// Service and OtherCharge items.
						Util.ptitemtype itemType = (Util.ptitemtype)dr["itemtype"];
						if (itemType == Util.ptitemtype.Service ||
							itemType == Util.ptitemtype.OtherCharge)
						{
							bool linked = Util.PTI.Maps.Contains(dr["id"].ToString(), RootObjectTypes.Rate);
                            if (ApplyCriteria(linked))
                                qbtable.Rows.Add(new object[] { dr["id"].ToString(), dr["id"].ToString() + " - " + dr["fullname"].ToString(), linked });
						}
					}
                    break;

                // The part view also hides the foreign add row, so export drops are possible only
                // in the client and vendor views.
                case RootObjectTypes.Part:
                    //Setting the following after the grid has been setup via setting up the band to no rows will
                    //throw an exception
                    qb.DisplayLayout.Rows.TemplateAddRow.Hidden = true;

                    //Load Aya parts
                    foreach (PartPickList.PartPickListInfo dr in Util.AyaPartList)
                    {
                        if (dr.Active)
                        {
                            bool linked = Util.PTI.Maps.Contains(dr.ID);
                            // Parts use the display format from the global settings as their grid
                            // name.
                            if (ApplyCriteria(linked))
                                ayatable.Rows.Add(new object[] { dr.ID, dr.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat), linked });
                        }
					}

					//Load QB Items
					foreach (DataRow dr in Util.PTItems.Rows)
					{
						Util.ptitemtype itemType = (Util.ptitemtype)dr["itemtype"];
						// Parts list Inventory, NonInventory, OtherCharge and Assembly items, so
						// OtherCharge items appear in both the rate and the part views.
						if (itemType == Util.ptitemtype.Inventory ||
							itemType == Util.ptitemtype.NonInventory ||
							itemType == Util.ptitemtype.OtherCharge ||
							itemType == Util.ptitemtype.Assembly)
						{
							bool linked = Util.PTI.Maps.Contains(dr["id"].ToString(), RootObjectTypes.Part);
							if (ApplyCriteria(linked))
								qbtable.Rows.Add(new object[] { dr["id"].ToString(), dr["id"].ToString() + " - " + dr["fullname"].ToString(), linked });
						}
					}
                    break;
            }

			qb.EndUpdate();
			aya.EndUpdate();
		}

        /// <summary>
        /// Filters one row by its linked state. With Mapped, a linked row (true) is kept and an
        /// unlinked row is dropped; NoMap does the opposite; All, and any value not listed, keeps
        /// every row.
        /// </summary>
        private bool ApplyCriteria(bool itemState)
        {
            switch (mCombineButtonsCriteria)
            {
				case CombineButtonsCriteria.All:
                    return true;
                case CombineButtonsCriteria.Mapped:
                    return itemState;
                case CombineButtonsCriteria.NoMap:
                    return !itemState;
                default:
                    return true;
            }
        }


        //Show the link image on linked rows
        private void aya_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // Only linked rows get the icon; Refresh_Grids rebuilds the rows each time, so no
            // image is cleared here.
            if ((bool)e.Row.Cells["linked"].Value)
                e.Row.Cells["name"].Appearance.Image = GarroNex.PlugIn.PTI.Properties.Resources.Link24;
        }

        //Show the link image on linked rows
		private void qb_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			// Same rule as the Aya grid: the icon goes only on rows whose linked cell is true.
			if ((bool)e.Row.Cells["linked"].Value)
				e.Row.Cells["name"].Appearance.Image = GarroNex.PlugIn.PTI.Properties.Resources.Link24;
        }
        

        
        //Handle toolbar button clicks
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Tool keys match the ButtonTool and StateButtonTool keys created in
            // InitializeComponent. Popup menus and the help entries also reach this handler but
            // match no case.
            string key = e.Tool.Key;
            if (key == null)
                return;

            switch (key)
            {
                case "filter_linked":
                    // Each case returns early when its state is already active, so clicking a
                    // checked option again does not reload both grids.
                    if (mCombineButtonsCriteria == CombineButtonsCriteria.Mapped) return;
                    //Show Mapped only
                    mCombineButtonsCriteria = CombineButtonsCriteria.Mapped;
                    Refresh_Grids();
                    break;

                case "filter_unlinked":
                    if (mCombineButtonsCriteria == CombineButtonsCriteria.NoMap) return;
                    //Show unmapped
                    mCombineButtonsCriteria = CombineButtonsCriteria.NoMap;
                    Refresh_Grids();
                    break;

                case "filter_all":
                    if (mCombineButtonsCriteria == CombineButtonsCriteria.All) return;
                    //Show ALL
                    mCombineButtonsCriteria = CombineButtonsCriteria.All;
                    Refresh_Grids();
                    break;

                case "clients":
                    // Text sets the form caption to name the pairing now shown.
                    if (mAyaType == RootObjectTypes.Client) return;
                    mAyaType = RootObjectTypes.Client;
                    Text = "Aya Clients To Peachtree Customers";
                    Refresh_Grids();
                    break;

                case "rates_regular":
                    // A rate view is identified by both type and subtype, so switching from
                    // regular to travel reloads even though mAyaType stays Rate.
                    if (mAyaType == RootObjectTypes.Rate && mRateTypes == RateTypes.Service) return;
                    mAyaType = RootObjectTypes.Rate;
                    mRateTypes = RateTypes.Service;
                    Text = "Aya Regular Rates To Peachtree Items";
                    Refresh_Grids();
                    break;

                case "rates_travel":
                    if (mAyaType == RootObjectTypes.Rate && mRateTypes == RateTypes.Travel) return;
                    mAyaType = RootObjectTypes.Rate;
                    mRateTypes = RateTypes.Travel;
                    Text = "Aya Travel Rates To Peachtree Items";
                    Refresh_Grids();
                    break;

                case "parts":
                    if (mAyaType == RootObjectTypes.Part) return;
                    mAyaType = RootObjectTypes.Part;
                    Text = "Aya Parts To QuickBooks Items";
                    Refresh_Grids();
                    // This check runs after the reload; it only warns and does not block the parts
                    // view.
                    if (!Util.PTI.Maps.ContainsType(RootObjectTypes.Vendor))
                        MessageBox.Show("No vendors are linked yet. Link vendors before importing parts.", "Parts");
                    break;

                case "Manufacturers":
                    // Vendor views work like rate views: type and subtype together decide whether
                    // a reload is needed.
                    if (mAyaType == RootObjectTypes.Vendor && mVendorTypes == VendorTypes.Manufacturer) return;
                    mAyaType = RootObjectTypes.Vendor;
                    mVendorTypes = VendorTypes.Manufacturer;
                    Text = "Aya Manufacturers To Peachtree Vendors";
                    Refresh_Grids();
                    break;

                case "Subcontractors":
                    if (mAyaType == RootObjectTypes.Vendor && mVendorTypes == VendorTypes.SubContractor) return;
                    mAyaType = RootObjectTypes.Vendor;
                    mVendorTypes = VendorTypes.SubContractor;
                    Text = "Aya Subcontractors To Peachtree Vendors";
                    Refresh_Grids();
                    break;

                case "Third party repair":
                    if (mAyaType == RootObjectTypes.Vendor && mVendorTypes == VendorTypes.ThirdPartyRepair) return;
                    mAyaType = RootObjectTypes.Vendor;
                    mVendorTypes = VendorTypes.ThirdPartyRepair;
                    Text = "Aya Third Party Repair Vendors To Peachtree Vendors";
                    Refresh_Grids();
                    break;

                case "Shippers":
                    if (mAyaType == RootObjectTypes.Vendor && mVendorTypes == VendorTypes.Shipper) return;
                    mAyaType = RootObjectTypes.Vendor;
                    mVendorTypes = VendorTypes.Shipper;
                    Text = "Aya Shippers To Peachtree Vendors";
                    Refresh_Grids();
                    break;

                case "Wholesalers":
                    if (mAyaType == RootObjectTypes.Vendor && mVendorTypes == VendorTypes.Wholesaler) return;
                    mAyaType = RootObjectTypes.Vendor;
                    mVendorTypes = VendorTypes.Wholesaler;
                    Text = "Aya Wholesalers To Peachtree Vendors";
                    Refresh_Grids();
                    break;

                case "auto_link":
                    // PopulateMapGridData saves each link and reloads on success; this second
                    // reload runs in every case, including after it has reported an error.
                    PopulateMapGridData();
                    Refresh_Grids();
                    break;
            }
        }

        #region Aya grid stuff
        /// <summary>
        /// A drag is armed only by a left press whose hit element has an UltraGridRow context;
        /// presses on headers, scrollbars or blank space leave mdragging unchanged.
        /// </summary>
        private void aya_MouseDown(object sender, MouseEventArgs e)
        {
            //allow single left click drag
            if (e.Button != MouseButtons.Left) return;

            Point p = new Point(e.X, e.Y);
            Infragistics.Win.UIElement hit = this.aya.DisplayLayout.UIElement.ElementFromPoint(p);

            if (hit != null)
            {
                // This compares with GetType equality, not an is-check, so only the exact
                // UltraGridRow type counts.
                Type t = hit.GetContext().GetType();
                if (t == typeof(Infragistics.Win.UltraWinGrid.UltraGridRow))
                    mdragging = true;
            }
        }

        /// <summary>
        /// Ends any armed drag, so a later press outside a row cannot start one.
        /// </summary>
        private void aya_MouseUp(object sender, MouseEventArgs e)
        {
            mdragging = false;
        }

        private void aya_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && mdragging)
            {
                // Nothing is dragged when no row is selected or when the selection begins with the
                // add row; only the first selected row is checked.
                if (aya.Selected.Rows.Count < 1) return;
                if (aya.Selected.Rows[0].IsAddRow) return;

                //generate all the necessary bits at once
                GridRowMoveData r = new GridRowMoveData(this.aya, false);
                // The rows are copied just before this call. DoDragDrop returns only when the drop
                // completes or is cancelled, and its result is not used.
                DragDropEffects dde1 = this.aya.DoDragDrop(r, DragDropEffects.Link);
            }
        }

        //accept drags, but only link (we don't plan to do moves)
        private void aya_DragEnter(object sender, DragEventArgs e)
        {
            // Only GridRowMoveData payloads are accepted, and only with the Link effect; the drop
            // handler checks for that effect before doing anything.
            if (e.Data.GetDataPresent(typeof(GridRowMoveData)))
            {
                e.Effect = DragDropEffects.Link;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }

		}

        //Drop of Peachtree rows onto the Aya grid: import on the add row, link on a row
        private void aya_DragDrop(object sender, DragEventArgs e)
        {
            if (e.Effect == DragDropEffects.Link)
            {
                // Rows from this same grid are turned away just below, so past that check the
                // payload came from qb and holds PTNameID entries.
                GridRowMoveData rowData = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));
                //Only accept rows dragged from the other grid
                if (this.aya.Equals(rowData.Source))
                {
                    return;
                }

                // Determine the row on to which the drop is desired.
                UltraGridRow targetRow = UGRow(this.aya, e);
                // UGRow returns null when the drop lands outside any row, and the drop is then
                // ignored.
                if (targetRow == null)
                    return;

                // A drop on the add row means import: every dragged foreign row is imported, then
                // the Aya list for the current type is reloaded so the new records appear.
                if (targetRow.IsTemplateAddRow)
                {
                    System.Windows.Forms.DialogResult res;
                    res = System.Windows.Forms.MessageBox.Show("Import the selected Peachtree items into GarroNex?", 
                                                                "Import", 
                                                                System.Windows.Forms.MessageBoxButtons.YesNo, 
                                                                System.Windows.Forms.MessageBoxIcon.Question);
                    if (res == System.Windows.Forms.DialogResult.No)
                        return;

                    // Import runs for mAyaType; for vendors and rates, the subtype chosen in the
                    // toolbar is passed to the Util import call.
                    ImportPTItems(rowData);

                    //refresh full data list as new items were added
                    switch (mAyaType)
                    {
                        // Refresh_Grids reads the Util lists, so the list for the current type is
                        // repopulated before it runs.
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

                    Refresh_Grids();
                    return;
                }

                // A link onto a data row takes exactly one foreign row; a selection of several
                // rows is refused with a message.
                if (rowData.Rows.Count > 1)
                {
                    MessageBox.Show("Only one item at a time can be linked this way.", "Link", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }

                PTNameID pt = (PTNameID)rowData.Rows[0];
                if (MessageBox.Show("Link Peachtree item '" + pt.Name + "' to GarroNex item '" + targetRow.Cells["name"].Value.ToString() + "'?",
                    "Confirm link", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return;

                // The target's id cell holds a Guid because aya rows come from ayatable.
                System.Guid ayaID = (System.Guid)targetRow.Cells["id"].Value;
                GARRATO.GarroNex.BLL.IntegrationMap map = null;
                // An existing map for this Aya object is pointed at the new foreign item;
                // otherwise a new map is added with the current object type. In both cases Name
                // stores the foreign display text and LastSync the current local time.
                if (Util.PTI.Maps.Contains(ayaID))
                {
                    map = Util.PTI.Maps[ayaID];
                    map.ForeignID = pt.ID;
                    map.Name = pt.Name;
                    map.LastSync = System.DateTime.Now;
                }
                else
                {
                    map = Util.PTI.Maps.Add(Util.PTI);
                    map.RootObjectID = ayaID;
                    map.RootObjectType = mAyaType;
                    map.ForeignID = pt.ID;
                    map.Name = pt.Name;
                    map.LastSync = System.DateTime.Now;
                }

                //save the map
                Util.PTI = (GARRATO.GarroNex.BLL.Integration)Util.PTI.Save();

                //And update grids
                Refresh_Grids();
            }
        }

        //For the name button, brings up a description of the link details
        //and still allows unlinking
        private void aya_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
			// Shows the link state of one Aya row; the only change this dialog can cause is
			// removing that row's map.
			AyaMapDetails f = new AyaMapDetails();
			f.ObjectDescription = e.Cell.Value.ToString();
			f.IsLinked = (bool)e.Cell.Row.Cells["linked"].Value;
			bool wasLinked = f.IsLinked;
			GARRATO.GarroNex.BLL.IntegrationMap map = null;

			if (wasLinked)
			{
				// The map is fetched only for linked rows. The unlink step below runs only when
				// wasLinked is true, so map is always set there.
				map = Util.PTI.Maps[(System.Guid)e.Cell.Row.Cells["id"].Value];
				f.LinkedToDescription = map.Name;
			}
			else
				f.LinkedToDescription = "Not linked";

			// Any result other than OK leaves the maps as they are.
			if (DialogResult.OK != f.ShowDialog())
				return;

			//Unlink only if the user unchecked an existing link
			if (f.IsLinked || !wasLinked)
				return;

			// The map is removed and then saved; the saved Integration replaces Util.PTI before
			// the grids reload.
			Util.PTI.Maps.Remove(map);
			Util.PTI = (GARRATO.GarroNex.BLL.Integration)Util.PTI.Save();
			Refresh_Grids();
        }
        #endregion

        #region QB grid stuff
        /// <summary>
        /// Same arming rule as the Aya grid: a left press on an exact UltraGridRow context sets the
        /// shared flag.
        /// </summary>
        private void qb_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left) return;

            Point p = new Point(e.X, e.Y);
            Infragistics.Win.UIElement hit = this.qb.DisplayLayout.UIElement.ElementFromPoint(p);
            if (hit != null)
            {
                Type t = hit.GetContext().GetType();
                if (t == typeof(Infragistics.Win.UltraWinGrid.UltraGridRow))
                    mdragging = true;
            }
        }

        //end when user ends
        private void qb_MouseUp(object sender, MouseEventArgs e)
        {
            mdragging = false;
        }

        /// <summary>
        /// Drags start only when the shared flag is set and the first selected row is not the add
        /// row.
        /// </summary>
        private void qb_MouseMove(object sender, MouseEventArgs e)
        {
            //allow single left click drag
            if (e.Button == MouseButtons.Left && mdragging)
            {
                if (qb.Selected.Rows.Count < 1) return;
                if (qb.Selected.Rows[0].IsAddRow) return;

                //generating all bits at once
                GridRowMoveData r = new GridRowMoveData(this.qb, true);
                // Built with IsQBData true, the payload copies rows as PTNameID with string ids.
                this.qb.DoDragDrop(r, DragDropEffects.Link);
            }
        }

        //accept drags, but only link (we don't plan to do moves)
        private void qb_DragEnter(object sender, DragEventArgs e)
        {
            // Accepts only GridRowMoveData with the Link effect, which the drop handler then
            // checks.
            if (e.Data.GetDataPresent(typeof(GridRowMoveData)))
            {
                e.Effect = DragDropEffects.Link;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }

		}

        //Drop of Aya rows onto the QB grid: export on the add row, link on a row
        private void qb_DragDrop(object sender, DragEventArgs e)
        {
            if (e.Effect == DragDropEffects.Link)
            {
                // Past the same-grid check, the payload came from aya and holds AyaNameID entries,
                // possibly several.
                GridRowMoveData rowData = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));
                //Only accept rows dragged from the other grid
                if (this.qb.Equals(rowData.Source))
                {
                    return;
                }

                // Determine the row on to which the drop is desired.
                UltraGridRow targetRow = UGRow(this.qb, e);
                if (targetRow == null)
                    return;

                // A drop on the add row means export; this row is visible only in the client and
                // vendor views.
                if (targetRow.IsTemplateAddRow)
                {
                    System.Windows.Forms.DialogResult res;
                    res = System.Windows.Forms.MessageBox.Show("Export the selected GarroNex items to Peachtree?", 
                                                                "Export", System.Windows.Forms.MessageBoxButtons.YesNo, 
                                                                System.Windows.Forms.MessageBoxIcon.Question);
                    if (res == System.Windows.Forms.DialogResult.No)
                        return;
                    
                    ExportAyaItems(rowData);
                    Refresh_Grids();
                    return;
                }

				// Unlike the Aya grid, one drop here can link several Aya items to one foreign
				// item; the confirmation dialog lists their names.
				LinkAyaObjectToQBConfirm f = new LinkAyaObjectToQBConfirm();
				f.ToLabel = "Link to Peachtree item: " + targetRow.Cells["name"].Value.ToString();
				System.Data.DataTable dt = new System.Data.DataTable();
				dt.Columns.Add("name", typeof(string));
				foreach (Object ao in rowData.Rows)
				{
					dt.Rows.Add(new object[] { ((AyaNameID)ao).Name });
				}

				f.DTRows = dt;
				if (DialogResult.OK != f.ShowDialog())
					return;

				//Perform the action
                foreach (Object ao in rowData.Rows)
                {
                    // The target id and name are the same on every pass through the loop.
                    string qbid = targetRow.Cells["id"].Value.ToString();
                    string myName = targetRow.Cells["name"].Value.ToString();

                    GARRATO.GarroNex.BLL.IntegrationMap map = null;

                    // Each dragged item falls into one of three cases. If it is already linked to
                    // this target, it is skipped silently. If it is linked elsewhere, it is
                    // relinked only on a Yes. If it is unlinked, a new map is added.
                    if (Util.PTI.Maps.Contains(((AyaNameID)ao).ID))
                    {
                        map = Util.PTI.Maps[((AyaNameID)ao).ID];
                        //Already linked to this item so let it ride
                        if (map.ForeignID == qbid)
                            continue;

                        // The test is != No, so only an explicit No keeps the old link.
                        if (MessageBox.Show("'" + ((AyaNameID)ao).Name + "' is already linked to '" + map.Name + "'. Change the link to '" + myName + "'?",
                            "Confirm link change", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.No)
                        {
                            map.ForeignID = qbid;
                            map.Name = targetRow.Cells["name"].Value.ToString();
                            map.LastSync = System.DateTime.Now;
                        }
                    }
                    else
                    {
                        map = Util.PTI.Maps.Add(Util.PTI);
                        map.RootObjectID = ((AyaNameID)ao).ID;
                        map.RootObjectType = mAyaType;
                        map.ForeignID = qbid;
                        map.Name = myName;
                        map.LastSync = System.DateTime.Now;
                    }
                }

                //save the map
                Util.PTI = (GARRATO.GarroNex.BLL.Integration)Util.PTI.Save();

                //And update grids
                Refresh_Grids();
            }
        }

        //For the name button, lists the Aya items linked to this item
        //and allows unlinking them
        private void qb_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
			// Lists every Aya object of the current type whose map points at this foreign id, all
			// checked at first; rows left unchecked after OK are unlinked.
			QBMapDetails f = new QBMapDetails();
			string id = e.Cell.Row.Cells["id"].Value.ToString();
			f.ToLabel = "Peachtree item: " + e.Cell.Row.Cells["name"].Value.ToString();
			System.Data.DataTable dt = new System.Data.DataTable();
			DataColumn cida = dt.Columns.Add("id", typeof(System.Guid));
			DataColumn cn = dt.Columns.Add("name", typeof(string));
			DataColumn cl = dt.Columns.Add("linked", typeof(bool));
			
			foreach (GARRATO.GarroNex.BLL.IntegrationMap m in Util.PTI.Maps)
			{
				// Maps of other object types are skipped even when they share the foreign id.
				if (m.RootObjectType != mAyaType)
					continue;

				if (m.ForeignID != id)		//we don't care about it if it's not linked to this id
					continue;

				// GetLinkedObjectName looks up the Aya name by mAyaType and returns a placeholder
				// when the object is no longer in its list.
				dt.Rows.Add(new object[] { m.RootObjectID, this.GetLinkedObjectName(m.RootObjectID), true});
			}

        	f.DTRows = dt;
            if (DialogResult.OK != f.ShowDialog())
				return;

			//Leave everything as it already is, just unlink anything unchecked
			bool deactivated = false;
            // The dialog was given this same table, and this loop reads its linked column once the
            // dialog closes.
            foreach (System.Data.DataRow dr in dt.Rows)
            {
				if ((bool)dr["linked"]==false)
				{
					Util.PTI.Maps.Remove(Util.PTI.Maps[((System.Guid)dr["id"])]);
					deactivated = true;
				}
			}
            
			// When no row was unchecked, nothing is saved and the grids are not reloaded.
			if (!deactivated)
				return;

            //save maps
            Util.PTI = (GARRATO.GarroNex.BLL.Integration)Util.PTI.Save();

            Refresh_Grids();
        }
        #endregion

        #region Common drag support methods
        /// <summary>
        /// DragEventArgs carries screen coordinates, so they are converted to the grid's client
        /// space before the hit test. GetContext with the row type returns the row that the hit
        /// element belongs to, so a drop on a cell still yields its row.
        /// </summary>
        private UltraGridRow UGRow(UltraGrid gr, System.Windows.Forms.DragEventArgs e)
        {
            UltraGridRow row = null;
            Infragistics.Win.UIElement hit = gr.DisplayLayout.UIElement.ElementFromPoint(gr.PointToClient(new Point(e.X, e.Y)));

            if (hit != null)
            {
                row = (UltraGridRow)hit.GetContext(typeof(UltraGridRow));
            }

            return row;
        }
        #endregion

        #region Importing items
        //Import the dropped Peachtree items into GarroNex
        private void ImportPTItems(GridRowMoveData rowData)
        {
            // Refresh repaints the form before the waiting window appears, because the work runs
            // on this thread.
            this.Refresh();
            Cursor.Current = Cursors.WaitCursor;
            // The Util import calls append one error string per failed item here rather than
            // stopping the loop; all are shown together afterwards.
            ArrayList alErrors = new ArrayList();
            Waiting f = new Waiting();
            f.Show();
            f.Ops = "Importing from Peachtree...";
            // The outer try/finally closes the waiting window even if showing an error dialog
            // throws.
            try
            {
                try
                {
                    switch (mAyaType)
                    {
                        case RootObjectTypes.Client:
                            foreach (PTNameID item in rowData.Rows)
                            {
                                // f.Step shows the name of the item being processed.
                                f.Step = item.Name;
                                Util.ImportPTCustomer(item.ID, alErrors);
                            }
                            break;

                        case RootObjectTypes.Vendor:
                            foreach (PTNameID item in rowData.Rows)
                            {
                                f.Step = item.Name;
                                Util.ImportPTVendor(item.ID, mVendorTypes, alErrors);
                            }
                            break;

                        case RootObjectTypes.Rate:
                            foreach (PTNameID item in rowData.Rows)
                            {
                                f.Step = item.Name;
                                Util.ImportPTRate(item.ID, mRateTypes, motherid, alErrors);
                            }
                            break;

                        case RootObjectTypes.Part:
                            foreach (PTNameID item in rowData.Rows)
                            {
                                f.Step = item.Name;
                                Util.ImportPTPart(item.ID, alErrors);
                            }
                            break;

                        default:
                            // Any other type throws, and the inner catch turns that into a
                            // message.
                            throw new System.NotSupportedException("Map.ImportPTItems: unsupported object type " + mAyaType.ToString());
                    }

                    if (alErrors.Count != 0)
                    {
                        // The waiting window is hidden before the modal message box is shown.
                        f.Visible = false;
                        StringBuilder sb = new StringBuilder();
                        sb.Append("The following errors occurred:\r\n");
                        foreach (object o in alErrors)
                        {
                            sb.Append((string)o);
                            sb.Append("\r\n");
                        }
                        CopyableMessageBox m = new CopyableMessageBox(sb.ToString());
                        m.ShowDialog();
                    }
                }
                catch (System.Exception ex)
                {
                    f.Visible = false;
                    CopyableMessageBox m = new CopyableMessageBox("An error occurred: " + ex.Message);
                    m.ShowDialog();
                }
            }
            finally
            {
                f.Close();
            }
        }

        //Export the dropped GarroNex items to Peachtree
        private void ExportAyaItems(GridRowMoveData rowData)
        {
            // Follows the same pattern as ImportPTItems: repaint, wait cursor, a waiting window,
            // errors gathered into alErrors.
            this.Refresh();
            Cursor.Current = Cursors.WaitCursor;
            ArrayList alErrors = new ArrayList();
            Waiting f = new Waiting();
            f.Show();
            f.Ops = "Exporting to Peachtree...";
            try
            {
                try
                {
                    // Client and vendor exports go through Util.ImportAyaClient and
                    // Util.ImportAyaVendor with the Aya id, and each call appends its errors to
                    // alErrors.
                    switch (mAyaType)
                    {
                        case RootObjectTypes.Client:
                            foreach (AyaNameID item in rowData.Rows)
                            {
                                f.Step = item.Name;
                                Util.ImportAyaClient(item.ID, alErrors);
                            }
                            break;

                        case RootObjectTypes.Vendor:
                            foreach (AyaNameID item in rowData.Rows)
                            {
                                f.Step = item.Name;
                                Util.ImportAyaVendor(item.ID, alErrors);
                            }
                            break;

                        case RootObjectTypes.Rate:
                            MessageBox.Show("Rates can not be exported to Peachtree.");
                            break;

                        default:
                            throw new System.NotSupportedException("Map.ExportAyaItems: unsupported object type " + mAyaType.ToString());
                    }

                    if (alErrors.Count != 0)
                    {
                        f.Visible = false;
                        StringBuilder sb = new StringBuilder();
                        sb.Append("The following errors occurred:\r\n");
                        foreach (object o in alErrors)
                        {
                            sb.Append((string)o);
                            sb.Append("\r\n");
                        }
                        CopyableMessageBox m = new CopyableMessageBox(sb.ToString());
                        m.ShowDialog();
                        m.Dispose();
                    }
                }
                catch (System.Exception ex)
                {
                    CopyableMessageBox m = new CopyableMessageBox("Export error: " + ex.Message);
                    m.ShowDialog();
                    m.Dispose();
                }
            }
            finally
            {
                f.Close();
            }
        }

        //Link unlinked Aya items to Peachtree items with matching names
		private void PopulateMapGridData()
		{
			// Auto link: for each active, unlinked Aya item of the current type and subtype, the
			// first foreign row with a matching name gets a new map, which AddImport saves at
			// once.
			Waiting f = new Waiting();
			f.Show();
			f.Ops = "Linking items with matching names...";
			try
			{
				try
				{
					switch (mAyaType)
					{
						case RootObjectTypes.Client:
							foreach (ClientPickList.ClientPickListInfo dr in Util.AyaClientList)
							{
								if (!dr.Active)
									continue;

								// Items that already have a map are never relinked here.
								bool linked = Util.PTI.Maps.Contains(dr.ID);
								if (linked)
									continue;

								//Try to find an existing match
								foreach (System.Data.DataRow qbrow in Util.PTClients.Rows)
								{
									// Only the first Peachtree row with the same name is linked,
									// and the map is saved at once.
									if (qbrow["name"].ToString() == dr.Name)
									{
										f.Step = dr.Name;
										AddImport(dr.ID, mAyaType, qbrow["id"].ToString(), dr.Name);
										break;
									}
								}
							}
							break;

						case RootObjectTypes.Vendor:
							foreach (VendorPickList.VendorPickListInfo dr in Util.AyaVendorList)
							{
								if (!dr.Active || dr.VendorType != mVendorTypes)
									continue;

								bool linked = Util.PTI.Maps.Contains(dr.ID);
								if (linked)
									continue;

								//Try to find an existing match
								foreach (System.Data.DataRow qbrow in Util.PTVendors.Rows)
								{
									// Names match on exact, case-sensitive string equality.
									if (!(qbrow["name"].ToString() == dr.Name))
										continue;
									f.Step = dr.Name;
									this.AddImport(dr.ID, mAyaType, qbrow["id"].ToString(), dr.Name);
									break;
								}
							}
							break;

						case RootObjectTypes.Part:
							foreach (PartPickList.PartPickListInfo dr in Util.AyaPartList)
							{
								if (!dr.Active)
									continue;

								bool linked = Util.PTI.Maps.Contains(dr.ID);
								if (!linked)
								{
									foreach (System.Data.DataRow qbrow in Util.PTItems.Rows)
									{
										// A part matches when the foreign fullname equals the Aya
										// name or the foreign id equals the part number, and the
										// first row meeting either wins. For example, a part
										// numbered P-10 links to the foreign row with id P-10 even
										// if their names differ.
										if (qbrow["fullname"].ToString() == dr.Name || qbrow["id"].ToString() == dr.PartNumber)
										{
											f.Step = dr.Name;
											this.AddImport(dr.ID, mAyaType, qbrow["id"].ToString(), dr.Name);
											break;
										}
									}
								}
							}
							break;
					
						case RootObjectTypes.Rate:
							foreach (RatePickList.RatePickListInfo dr in Util.AyaRateList)
							{
								if (!dr.Active)
									continue;

								if (dr.RateType != mRateTypes)
									continue;

								bool linked = Util.PTI.Maps.Contains(dr.ID);
								if (linked)
									continue;

								//Try to find an existing match by name
								foreach (System.Data.DataRow qbrow in Util.PTItems.Rows)
								{
									// Rates compare against the name column across every row of
									// Util.PTItems, without the item type filter that
									// Refresh_Grids uses.
									if (qbrow["name"].ToString() == dr.Name)
									{
										f.Step = dr.Name;
										this.AddImport(dr.ID, mAyaType, qbrow["id"].ToString(), dr.Name);
										break;
									}
								}
							}
							break;
					}

					// On success the waiting window is hidden and the grids are reloaded here; the
					// finally block closes the window in every case.
					f.Visible = false;


					Refresh_Grids();
				}
				catch (System.Exception ex)
				{
					f.Visible = false;
					CopyableMessageBox m = new CopyableMessageBox("An error occurred: " + ex.Message);
					m.ShowDialog();
				}
			}
			finally
			{
				f.Close();
			}
		}

		/// <summary>
		/// Adds one map and saves it at once, so each auto link is stored on its own. The stored
		/// name is whatever the caller passes; PopulateMapGridData passes the Aya item's name.
		/// </summary>
		private void AddImport(System.Guid AyaObjectID, RootObjectTypes AyaObjectType, string PTObjectId, string PTObjectName)
		{
			GARRATO.GarroNex.BLL.IntegrationMap m;
			m = Util.PTI.Maps.Add(Util.PTI);
			m.RootObjectID = AyaObjectID;
			m.RootObjectType = AyaObjectType;
			m.ForeignID = PTObjectId;
			m.Name = PTObjectName;
			m.LastSync = System.DateTime.Now;
			Util.PTI = (GARRATO.GarroNex.BLL.Integration)Util.PTI.Save();
		}
		#endregion

        //fetch the name of a linked Aya object as it varies by type
        private string GetLinkedObjectName(System.Guid id)
        {
            // Used by the foreign details dialog. Each type checks that the id is in its Util list
            // before indexing, and returns a placeholder for ids no longer there.
            switch (mAyaType)
            {
				case RootObjectTypes.Client:
					if (Util.AyaClientList.Contains(id))
						return Util.AyaClientList[id].Name;
					return "Entry no longer exists in Aya database";

				case RootObjectTypes.Vendor:
					if (Util.AyaVendorList.Contains(id))
						return Util.AyaVendorList[id].Name;
					return "Entry no longer exists in Aya database";

                case RootObjectTypes.Part:
					if (Util.AyaPartList.Contains(id))
					{
						GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo p = Util.AyaPartList[id];
						return p.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat);
					}
					return "Entry no longer exists in Aya database";

                case RootObjectTypes.Rate:
					if (Util.AyaRateList.Contains(id))
					{
						GARRATO.GarroNex.BLL.RatePickList.RatePickListInfo r = Util.AyaRateList[id];
						return r.Name;
					}
					return "Entry no longer exists in Aya database";
            }
            // Reached only for a type that the switch does not cover.
            throw new System.NotSupportedException("Map.GetLinkedObjectName: unsupported object type " + mAyaType.ToString());
        }

        /// <summary>
        /// Holds one drag: the source grid plus id/name pairs of its selected rows as they were at
        /// construction, so the drop handlers work from copies rather than the live selection.
        /// </summary>
        public class GridRowMoveData
        {
            private UltraGrid msource;
            private ArrayList mrows;
            private bool mQBData;

            public GridRowMoveData(Infragistics.Win.UltraWinGrid.UltraGrid source, bool IsQBData)
            {
                // A null grid is rejected at once.
                if (source == null)
                {
                    throw new System.ArgumentNullException("UltraGridRowMover.Constructor: null source grid");
                }
                mQBData = IsQBData;
                msource = source;
                mrows = this.CopyRows();
            }

            #region Getters
            public UltraGrid Source
            {
                get { return msource; }
            }

            public ArrayList Rows
            {
                get { return mrows; }
            }
            #endregion

            //Copy the id and name of each selected row
            private ArrayList CopyRows()
            {
                // IsQBData decides the element type: PTNameID with the id cell as text, or
                // AyaNameID with the id cell cast to Guid, which works because ayatable's id
                // column is a Guid.
                ArrayList arrayList = new ArrayList(this.Source.Selected.Rows.Count);

                for (int i = 0; i < this.Source.Selected.Rows.Count; i++)
                {
                    if (mQBData)
                    {
                        PTNameID pt = new PTNameID();
                        pt.ID = Source.Selected.Rows[i].Cells["id"].Value.ToString();
                        pt.Name = Source.Selected.Rows[i].Cells["name"].Value.ToString();
                        arrayList.Add(pt);
                    }
                    else
                    {
                        AyaNameID aya = new AyaNameID();
                        aya.ID = (Guid)Source.Selected.Rows[i].Cells["id"].Value;
                        aya.Name = Source.Selected.Rows[i].Cells["name"].Value.ToString();
                        arrayList.Add(aya);
                    }
                }
                return arrayList;
            }
        }

        #region struct stuff
        //Aya grid data
        public struct AyaNameID
        {
            /// <summary>
            /// Id/name pair copied from an aya row.
            /// </summary>
            public string Name;
            public System.Guid ID;
        }

        /// <summary>
        /// All is 0, so the field starts as All.
        /// </summary>
        private enum CombineButtonsCriteria : int
        {
            All = 0,
            NoMap = 1,
            Mapped = 2,
        }
        
        //Peachtree grid data
        public struct PTNameID
        {
            /// <summary>
            /// Name is the grid's display text, id and name joined, while ID is the plain foreign
            /// id.
            /// </summary>
            public string Name;
            public string ID;
        }
        #endregion
    }
}
