/*
 * MainForm lists clients that have chargeable work orders in a two-level grid and invoices the
 * rows the user selects. LoadData fetches the billable list and runs Util's link scan on each
 * order. It fills a client table and an order table, joined by ClientsWOsRelation on an
 * auto-incremented selectKey, and LoadUI then shows either the grid or a message explaining why it
 * is empty. The scan's mismatch and price-override lists are fields handed to the log dialog. The
 * menu handler reloads the list after Settings, Map, a changed log, and each invoicing run.
 * LoadGridLayout must run before the first LoadData because it binds the grid to the data set.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.PTI
{
	/// <summary>
	/// Main window listing clients and their chargeable work orders.
	/// </summary>
	public class MainForm : System.Windows.Forms.Form
	{
		#region Form Designer Code

		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinStatusBar.UltraStatusPanel statusBarPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
			Infragistics.Win.UltraWinStatusBar.UltraStatusPanel statusBarPanel2 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
			Infragistics.Win.UltraWinToolbars.UltraToolbar mItems_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("mItems_Toolbar");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("dataset");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuHelp");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnExit");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnExit");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuFile = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnSettings");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnTemplate");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnSettings = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnSettings");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuHelp = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuHelp");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnBugReport");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnVisitUs");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAbout");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnHelp = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnBugReport = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnBugReport");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnVisitUs = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnVisitUs");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnAbout = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnAbout");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnMap = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool mnuContext = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("dataset");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCreateInvoices");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnShowLog");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnShowLog = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnShowLog");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnCreateInvoices = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnCreateInvoices");
			Infragistics.Win.UltraWinToolbars.ButtonTool btnTemplate = new Infragistics.Win.UltraWinToolbars.ButtonTool("btnTemplate");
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
			this.statusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
			this.tbsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.rowsDS = new System.Data.DataSet();
			this.clientsTable = new System.Data.DataTable();
			this.selectColumn = new System.Data.DataColumn();
			this.selectIDColumn = new System.Data.DataColumn();
			this.selectedColumn = new System.Data.DataColumn();
			this.IDColumn = new System.Data.DataColumn();
			this.workOrdersTable = new System.Data.DataTable();
			this.selectIDColumnWO = new System.Data.DataColumn();
			this.WOIDColumn = new System.Data.DataColumn();
			this.statusColumn = new System.Data.DataColumn();
			this.numberColumn = new System.Data.DataColumn();
			this.serviceDateColumn = new System.Data.DataColumn();
			this.projectColumn = new System.Data.DataColumn();
			this.statusARGBColumn = new System.Data.DataColumn();
			this.woSelectedColumn = new System.Data.DataColumn();
			this.messageLabel = new Infragistics.Win.Misc.UltraLabel();
			this.UltraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.UltraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.UltraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.UltraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.panel = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.statusBar)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbsManager)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
			this.panel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rowsDS)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.clientsTable)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.workOrdersTable)).BeginInit();
			this.SuspendLayout();
			// 
			// statusBar
			// 
			this.statusBar.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.statusBar.BorderStylePanel = Infragistics.Win.UIElementBorderStyle.Inset;
			this.statusBar.Location = new System.Drawing.Point(0, 535);
			this.statusBar.Name = "statusBar";
			statusBarPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic;
			statusBarPanel2.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic;
			this.statusBar.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
																										  statusBarPanel1,
																										  statusBarPanel2});
			this.statusBar.Size = new System.Drawing.Size(605, 19);
			this.statusBar.TabIndex = 6;
			// 
			// tbsManager
			// 
			this.tbsManager.DesignerFlags = 1;
			this.tbsManager.DockWithinContainer = this;
			this.tbsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.tbsManager.ShowFullMenusDelay = 500;
			mItems_Toolbar.DockedColumn = 0;
			mItems_Toolbar.DockedRow = 0;
			mItems_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																										  popupMenuTool1,
																										  popupMenuTool2,
																										  popupMenuTool3,
																										  buttonTool1});
			mItems_Toolbar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			mItems_Toolbar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.True;
			mItems_Toolbar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.True;
			mItems_Toolbar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.True;
			mItems_Toolbar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.True;
			mItems_Toolbar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.True;
			mItems_Toolbar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			mItems_Toolbar.Text = "mItems_Toolbar";
			this.tbsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																									  mItems_Toolbar});
			btnExit.SharedProps.Caption = "E&xit";
			btnExit.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			mnuFile.SharedProps.Caption = "&File";
			mnuFile.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			mnuFile.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																						buttonTool2,
																						buttonTool3,
																						buttonTool4});
			btnSettings.SharedProps.Caption = "Se&ttings";
			mnuHelp.SharedProps.Caption = "&Help";
			mnuHelp.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			mnuHelp.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																						buttonTool5,
																						buttonTool6,
																						buttonTool7,
																						buttonTool8});
			btnHelp.SharedProps.Caption = "User&Help";
			btnHelp.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F1;
			btnBugReport.SharedProps.Caption = "&Bug report";
			btnVisitUs.SharedProps.Caption = "&Visit the support web site";
			btnAbout.SharedProps.Caption = "&About";
			btnMap.SharedProps.Caption = "&Map";
			mnuContext.SharedProps.Caption = "dataset";
			mnuContext.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																						   buttonTool9,
																						   buttonTool10});
			btnShowLog.SharedProps.Caption = "Sh&ow log";
			btnCreateInvoices.SharedProps.Caption = "&Create Invoice(s)";
			btnTemplate.SharedProps.Caption = "Invoice &template";
			this.tbsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																								btnExit,
																								mnuFile,
																								btnSettings,
																								mnuHelp,
																								btnHelp,
																								btnBugReport,
																								btnVisitUs,
																								btnAbout,
																								btnMap,
																								mnuContext,
																								btnShowLog,
																								btnCreateInvoices,
																								btnTemplate});
			this.tbsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.tbsManager_ToolClick);
			this.tbsManager.SetContextMenuUltra(this.grid, "dataset");
			// 
			// grid
			// 
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.grid.DisplayLayout.Appearance = appearance1;
			this.grid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.BorderColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.grid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.GroupByBox.Hidden = true;
			appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance4.BackColor2 = System.Drawing.SystemColors.Control;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.grid.DisplayLayout.MaxColScrollRegions = 1;
			this.grid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
			this.grid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = System.Drawing.SystemColors.Highlight;
			appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.grid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.grid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance7.BackColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Silver;
			appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.grid.DisplayLayout.Override.CellAppearance = appearance8;
			this.grid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.grid.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = System.Drawing.SystemColors.Control;
			appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance9.BorderColor = System.Drawing.SystemColors.Window;
			this.grid.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			appearance10.TextHAlignAsString = "Left";
			this.grid.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.grid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = System.Drawing.SystemColors.Window;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			this.grid.DisplayLayout.Override.RowAppearance = appearance11;
			this.grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.grid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
			appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
			this.grid.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.grid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.grid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grid.Location = new System.Drawing.Point(0, 0);
			this.grid.Name = "grid";
			this.grid.Size = new System.Drawing.Size(605, 509);
			this.grid.TabIndex = 0;
			this.grid.Text = "Ultra Grid";
			this.grid.Visible = false;
			this.grid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grid_InitializeRow);
			this.grid.MouseUp += new System.Windows.Forms.MouseEventHandler(this.grid_MouseUp);
			// 
			// rowsDS
			// 
			this.rowsDS.DataSetName = "dataset";
			this.rowsDS.Locale = new System.Globalization.CultureInfo("en-US");
			this.rowsDS.Relations.AddRange(new System.Data.DataRelation[] {
																			  new System.Data.DataRelation("ClientsWOsRelation", "dataset", "WorkOrders", new string[] {
																																										   "selectKey"}, new string[] {
																																																		 "selectIDWO"}, false)});
			this.rowsDS.Tables.AddRange(new System.Data.DataTable[] {
																		this.clientsTable,
																		this.workOrdersTable});
			//
			// clientsTable
			//
			this.clientsTable.Columns.AddRange(new System.Data.DataColumn[] {
																				// Table columns
																				this.selectColumn,
																				this.selectIDColumn,
																				this.selectedColumn,
																				this.IDColumn});
			// Table constriants
			this.clientsTable.Constraints.AddRange(new System.Data.Constraint[] {
																					new System.Data.UniqueConstraint("Constraint1", new string[] {
																																					 "selectKey"}, true)});
			this.clientsTable.PrimaryKey = new System.Data.DataColumn[] {
																			this.selectIDColumn};
			this.clientsTable.TableName = "dataset";
			//
			// selectColumn
			//
			this.selectColumn.ColumnName = "select";
			//
			// selectIDColumn
			//
			this.selectIDColumn.AllowDBNull = false;
			this.selectIDColumn.AutoIncrement = true;
			this.selectIDColumn.Caption = "selectKey";
			this.selectIDColumn.ColumnName = "selectKey";
			this.selectIDColumn.DataType = typeof(int);
			this.selectIDColumn.ReadOnly = true;
			//
			// selectedColumn
			//
			this.selectedColumn.Caption = "selected";
			this.selectedColumn.ColumnName = "selected";
			this.selectedColumn.DataType = typeof(bool);
			this.selectedColumn.DefaultValue = false;
			//
			// IDColumn
			//
			this.IDColumn.Caption = "selectID";
			this.IDColumn.ColumnName = "selectID";
			this.IDColumn.DataType = typeof(System.Guid);
			//
			// workOrdersTable
			//
			this.workOrdersTable.Columns.AddRange(new System.Data.DataColumn[] {
																					// Table columns
																					this.selectIDColumnWO,
																					this.WOIDColumn,
																					this.statusColumn,
																					this.numberColumn,
																					this.serviceDateColumn,
																					this.projectColumn,
																					this.statusARGBColumn,
																					this.woSelectedColumn});
			// Table constriants
			this.workOrdersTable.Constraints.AddRange(new System.Data.Constraint[] {
																					   new System.Data.UniqueConstraint("Constraint1", new string[] {
																																						"WOID"}, true),
																					   new System.Data.ForeignKeyConstraint("ClientsWOsRelation", "dataset", new string[] {
																																											   "selectKey"}, new string[] {
																																																		   "selectIDWO"}, System.Data.AcceptRejectRule.None, System.Data.Rule.None, System.Data.Rule.None)});
			this.workOrdersTable.PrimaryKey = new System.Data.DataColumn[] {
																			   this.WOIDColumn};
			this.workOrdersTable.TableName = "WorkOrders";
			//
			// selectIDColumnWO
			//
			this.selectIDColumnWO.Caption = "selectIDWO";
			this.selectIDColumnWO.ColumnName = "selectIDWO";
			this.selectIDColumnWO.DataType = typeof(int);
			//
			// WOIDColumn
			//
			this.WOIDColumn.AllowDBNull = false;
			this.WOIDColumn.Caption = "WOID";
			this.WOIDColumn.ColumnName = "WOID";
			this.WOIDColumn.DataType = typeof(System.Guid);
			//
			// statusColumn
			//
			this.statusColumn.Caption = "Status";
			this.statusColumn.ColumnName = "Status";
			//
			// numberColumn
			//
			this.numberColumn.Caption = "Number";
			this.numberColumn.ColumnName = "Number";
			this.numberColumn.DataType = typeof(int);
			//
			// serviceDateColumn
			//
			this.serviceDateColumn.Caption = "Date";
			this.serviceDateColumn.ColumnName = "Date";
			this.serviceDateColumn.DataType = typeof(object);
			//
			// projectColumn
			//
			this.projectColumn.Caption = "Project";
			this.projectColumn.ColumnName = "Project";
			//
			// statusARGBColumn
			//
			this.statusARGBColumn.Caption = "ARGB";
			this.statusARGBColumn.ColumnName = "ARGB";
			this.statusARGBColumn.DataType = typeof(int);
			//
			// woSelectedColumn
			//
			this.woSelectedColumn.ColumnName = "selected";
			this.woSelectedColumn.DataType = typeof(bool);
			this.woSelectedColumn.DefaultValue = false;
			// 
			// messageLabel
			// 
			appearance13.BackColor = System.Drawing.SystemColors.Window;
			appearance13.FontData.BoldAsString = "True";
			appearance13.FontData.SizeInPoints = 11F;
			appearance13.ForeColor = System.Drawing.SystemColors.WindowText;
			this.messageLabel.Appearance = appearance13;
			this.messageLabel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.messageLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.messageLabel.Location = new System.Drawing.Point(0, 0);
			this.messageLabel.Name = "messageLabel";
			this.messageLabel.Size = new System.Drawing.Size(605, 509);
			this.messageLabel.TabIndex = 1;
			// 
			// UltraToolbarsDockArea1
			// 
			this.UltraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.UltraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
			this.UltraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.UltraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UltraToolbarsDockArea1.Location = new System.Drawing.Point(0, 26);
			this.UltraToolbarsDockArea1.Name = "UltraToolbarsDockArea1";
			this.UltraToolbarsDockArea1.Size = new System.Drawing.Size(0, 509);
			this.UltraToolbarsDockArea1.ToolbarsManager = this.tbsManager;
			// 
			// UltraToolbarsDockArea2
			// 
			this.UltraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.UltraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
			this.UltraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.UltraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UltraToolbarsDockArea2.Location = new System.Drawing.Point(605, 26);
			this.UltraToolbarsDockArea2.Name = "UltraToolbarsDockArea2";
			this.UltraToolbarsDockArea2.Size = new System.Drawing.Size(0, 509);
			this.UltraToolbarsDockArea2.ToolbarsManager = this.tbsManager;
			// 
			// UltraToolbarsDockArea3
			// 
			this.UltraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.UltraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
			this.UltraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.UltraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UltraToolbarsDockArea3.Location = new System.Drawing.Point(0, 0);
			this.UltraToolbarsDockArea3.Name = "UltraToolbarsDockArea3";
			this.UltraToolbarsDockArea3.Size = new System.Drawing.Size(605, 26);
			this.UltraToolbarsDockArea3.ToolbarsManager = this.tbsManager;
			// 
			// UltraToolbarsDockArea4
			// 
			this.UltraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.UltraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
			this.UltraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.UltraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UltraToolbarsDockArea4.Location = new System.Drawing.Point(0, 535);
			this.UltraToolbarsDockArea4.Name = "UltraToolbarsDockArea4";
			this.UltraToolbarsDockArea4.Size = new System.Drawing.Size(605, 0);
			this.UltraToolbarsDockArea4.ToolbarsManager = this.tbsManager;
			// 
			// panel
			// 
			this.panel.Controls.Add(this.grid);
			this.panel.Controls.Add(this.messageLabel);
			this.panel.Cursor = System.Windows.Forms.Cursors.Default;
			this.panel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel.Location = new System.Drawing.Point(0, 26);
			this.panel.Name = "panel";
			this.panel.Size = new System.Drawing.Size(605, 509);
			this.panel.TabIndex = 1;
			// 
			// MainForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(605, 554);
			this.Controls.Add(this.panel);
			this.Controls.Add(this.UltraToolbarsDockArea1);
			this.Controls.Add(this.UltraToolbarsDockArea2);
			this.Controls.Add(this.UltraToolbarsDockArea4);
			this.Controls.Add(this.statusBar);
			this.Controls.Add(this.UltraToolbarsDockArea3);
			this.Name = "MainForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Peachtree Accounting Interface";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.MainForm_Closing);
			this.Load += new System.EventHandler(this.MainForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.statusBar)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbsManager)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
			this.panel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.rowsDS)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.clientsTable)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.workOrdersTable)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private Infragistics.Win.UltraWinStatusBar.UltraStatusBar statusBar;
		private System.Windows.Forms.Panel panel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea3;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea UltraToolbarsDockArea4;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbsManager;
		private Infragistics.Win.UltraWinGrid.UltraGrid grid;
		private System.Data.DataSet rowsDS;
		private System.Data.DataTable clientsTable;
		private System.Data.DataColumn selectColumn;
		private System.Data.DataColumn selectIDColumn;
		private System.Data.DataColumn selectedColumn;
		private System.Data.DataColumn IDColumn;
		private System.Data.DataTable workOrdersTable;
		private System.Data.DataColumn selectIDColumnWO;
		private System.Data.DataColumn WOIDColumn;
		private System.Data.DataColumn statusColumn;
		private System.Data.DataColumn numberColumn;
		private System.Data.DataColumn serviceDateColumn;
		private System.Data.DataColumn projectColumn;
		private Infragistics.Win.Misc.UltraLabel messageLabel;
		private System.Data.DataColumn statusARGBColumn;
		private System.Data.DataColumn woSelectedColumn;

		/// <summary>
		/// Holds the billable list fetched by the most recent LoadData; each reload replaces it.
		/// </summary>
		private WorkorderServiceBillableList _list;
		/// <summary>
		/// Filled by Util.ScanLinksOK during LoadData and shown by the log dialog. A non-zero count
		/// is what enables the Show log tool.
		/// </summary>
		private ArrayList _BookingMismatches = new ArrayList();
		/// <summary>
		/// Also filled by the scan and passed to the log dialog. LoadData does not clear this list.
		/// </summary>
		private ArrayList _PartPriceOverrides = new ArrayList();


		public MainForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.Icon = Resource.PTI16icon;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose (disposing);
		}

        #region Main
        /// <summary>
        /// Runs the form on its own.
        /// </summary>
        [STAThread]
        static void Main()
        {
			Application.Run(new MainForm());
        }
        #endregion

		#region Events

		/// <summary>
		/// With no maps defined, the Map dialog opens before the first load so there is something
		/// to invoice against.
		/// </summary>
		private void MainForm_Load(object sender, EventArgs e)
		{
			// Set application icon
			this.Icon = Resource.PTI16icon;

			// Set form title
			this.Text = "PTI (" + Util.PTCompany;

			LoadGridLayout();

            // When no map exists yet, the user is sent to the Map dialog before any orders are
            // loaded.
            int count = Util.PTI.Maps.Count;
			if (count == 0)            
			{
				MessageBox.Show("Please add your first map in the settings screen", "Item required", MessageBoxButtons.OK, MessageBoxIcon.Information);
				
				Map d = new Map();
				// The dialog result is not checked, so LoadData runs next whether or not a map was
				// added.
				DialogResult dr1 = d.ShowDialog();
			}
            
			// Load Data
			LoadData();
            
			this.Visible = true;

		}

		/// <summary>
		/// Saves the grid layout beside the assembly on every close; LoadGridLayout reads the same
		/// file at start.
		/// </summary>
		private void MainForm_Closing(object sender, CancelEventArgs e)
		{
			//  Save grid layout settings
			string folderName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			// The layout is written on every close to the assembly's folder, the same path
			// LoadGridLayout reads at start.
			grid.DisplayLayout.Save(folderName + @"\GridLayout.xml");


			// Cleanup temporary files
			//--------------------------------------------------------
			if (Util.ErrorFree == false)
			{
				// When Util.ErrorFree is false, the files are left in place and the user is only
				// told where they are.
				DialogResult dr = MessageBox.Show("The temporary files used to create the invoices could not be removed at this time; they will be deleted the next time you start this program. These files are located in " + Util.TempFilePath + ".", "Cleanup Failure", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
			else
			{
				// Deletes only the files in Util.TempFilePath whose names start with "wip"; other
				// files there are kept.
				string[] aFiles = Directory.GetFiles(Util.TempFilePath, "wip*.*");
				foreach (string strFile in aFiles)  File.Delete(strFile);
			}

		}

		/// <summary>
		/// Dispatches menu and toolbar clicks by tool key. The keys must match those registered in
		/// InitializeComponent.
		/// </summary>
		private void tbsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
		    // The case labels must match the tool keys created in InitializeComponent. An
		    // unmatched key does nothing.
		    switch (e.Tool.Key) 
			{
 
                case "btnExit":
                    Close();
                    break;
                case "btnSettings":
                    // Settings may change the excluded status, so the list is reloaded afterwards.
                    Util.ValidateSettings(true);
                    LoadData();
                    break;
                case "btnCreateInvoices":
                    ProcessOrders();
                    break;
                case "btnShowLog":
                    // The log dialog gets both scan lists. It reports through ChangesMade whether
                    // the grid needs a reload.
                    FixInvoiceProblems ff = new FixInvoiceProblems();
                    ff.MisMatches = this._BookingMismatches;
					ff.PartPriceOverrides = this._PartPriceOverrides;
                    DialogResult dr1 = ff.ShowDialog();

					// Reload if changes were made in the dialog
					if (ff.ChangesMade)
					{
						LoadData();
					}

					// A form shown with ShowDialog is not disposed when it closes, so each dialog
					// here is disposed explicitly.
					ff.Dispose();
                    break;
                case "btnMap":
                    Map map = new Map();
                    DialogResult dr2 = map.ShowDialog();
                    map.Dispose();
                    // Maps affect which orders can be invoiced, so the list is reloaded after the
                    // dialog closes.
                    LoadData();
                    break;
                case "btnTemplate":
					// The builder edits Util.PDat itself. That is why the IsDirty flag is read
					// from Util.PDat after the dialog returns.
					InvoiceTemplateBuilder invoiceTemplateBuilder = new InvoiceTemplateBuilder(Util.PDat);
					DialogResult result = invoiceTemplateBuilder.ShowDialog();
					// The integration record is saved only when the template was changed. Its
					// stored object is replaced with the template data and the dirty flag is
					// reset.
					if (Util.PDat.IsDirty)
					{
                        Util.PTI.AIObject = Util.PDat.XMLData;
				        // Save returns the stored object, and that result replaces Util.PTI. Later
				        // code therefore works with the saved copy.
				        Util.PTI = (Integration)Util.PTI.Save();
				        Util.PDat.IsDirty = false;
					}

					invoiceTemplateBuilder.Dispose();
                    break;
				case "btnAbout":
				{
					Assembly asm = Assembly.GetExecutingAssembly();
					string message = "PTI version " + AyaBizUtils.DisplayVersion(asm.GetName().Version)+ ". ";
					FileVersionInfo fvi = FileVersionInfo.GetVersionInfo(asm.Location);
					// The build number is added only when it is above zero. A build of 0 gives
					// just the version text.
					if (fvi.FileBuildPart > 0) message = message + "  Build " +fvi.FileBuildPart.ToString() + ".  ";
					message = message + "Copyright the plug-in publisher.";                       
				  MessageBox.Show(message,"btnAbout");
                   break;
				}
				case "btnHelp":
					Util.OpenWebURL("http://support.example/Integration_Helps/PeachTreeInterface");
					break;
				case "btnVisitUs":
					Util.OpenWebURL("http://support.example/");
					break;  

				case "btnBugReport":
					Util.OpenWebURL("https://bugs.example/Product/17/TrackItems");
					break;

			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// The grid shows only when it has rows. Otherwise a message explains why the list is empty
		/// and names the excluded status when one is set.
		/// </summary>
		private void LoadUI()
		{
			
			// The log can only be shown when there are mismatches to show
			tbsManager.Tools["btnShowLog"].SharedProps.Enabled = _BookingMismatches.Count > 0;

			// The grid shows only when the load produced at least one client row; the message
			// label is hidden in that case.
			if (grid.Rows.Count > 0)
			{
				grid.Visible = true;
				messageLabel.Visible = false;
				return;
			}
			
			StringBuilder text = new StringBuilder();

			text.Append("There are no clients with chargeable orders that are not\n");
			text.Append("already linked to invoices.");
			text.Append("\n\n");
			text.Append("Orders will be listed here once they hold items that\n");
			text.Append("can be charged to a client.");

			// Guid.Empty means no status is excluded, so the status name is looked up only when
			// one is set.
			if (Util.PDat.PreWOStatus != Guid.Empty)
			{
				text.Append("\n\nExcluded work order status: ");
				text.Append(NameFetcher.GetItem("WorkorderStatus", "Name", Util.PDat.PreWOStatus));
				text.Append(". ");
				text.Append("Orders with that status are not listed.");
			}
			
			
			messageLabel.Text = text.ToString();
			grid.Visible = false;
			messageLabel.Visible = true;
		}

		/// <summary>
		/// Rebuilds both tables from the billable list. It clears the mismatch list first so the
		/// log only shows problems from this scan. The waiting window is closed in finally even
		/// when the fetch or scan throws.
		/// </summary>
		private void LoadData()
		{
			Waiting wd = new Waiting();
			wd.Show();
			wd.Ops = "Preparing your information ...";

			try
			{
				// Clear the ArrayList.
				_BookingMismatches.Clear();


				// Painting is paused while both tables are rebuilt; EndUpdate further down resumes
				// it.
				grid.BeginUpdate();            
				// Clearing the data set empties both tables at once, so no order row is left
				// without its client.
				rowsDS.Clear();
				_list = WorkorderServiceBillableList.GetList(Util.PDat.PreWOStatus, true);
				DataTable t = rowsDS.Tables["dataset"];
				DataTable t1 = rowsDS.Tables["WorkOrders"];
			
				foreach (WorkorderServiceBillableList.WorkorderServiceBillableListInfo info in _list)
				{
					// The scan result drives both flags. It marks the client row when any of its
					// orders fails, and it marks the order row true only when that order passes.
					bool LinkScanOK = Util.ScanLinksOK(info.ID, _BookingMismatches, _PartPriceOverrides);
					// FindClient is a linear search, so the lookup for each order grows with the
					// number of client rows already added.
					DataRow r = FindClient(info.ClientID);

					wd.Step = "Chargeable order # " + info.ServiceNumber;
					// Keeps one client row per client ID. Later orders for the same client attach
					// to the row found by FindClient.
					if (r == null)
					{			
						r = t.NewRow();
						r[selectColumn] = info.Client;
						r[IDColumn] = info.ClientID;
						t.Rows.Add(r);
					}

					if (LinkScanOK == false)
					{
						// Set once and never cleared, so one failing order flags the whole client
						// even if its other orders pass.
						r[selectedColumn] = true;
					}				

					DataRow rr = t1.NewRow();
					// Links the order to its client through the AutoIncrement "selectKey". This is
					// the key the ClientsWOsRelation uses to nest order rows under their client in
					// the grid.
					rr[selectIDColumnWO] = (int)r[selectIDColumn];
					rr[WOIDColumn] = info.ID;
					rr[statusColumn] = info.Status;
					rr[numberColumn] = info.ServiceNumber;
					rr[serviceDateColumn] = info.ServiceDate;
					rr[projectColumn] = info.Project;
					rr[statusARGBColumn] = info.StatusARGB;
					// Example: a client has order A that passes the scan and order B that fails.
					// The client row gets selected true and an exclamation icon. A gets selected
					// true and an accept icon, while B gets false and an exclamation icon.
					rr[woSelectedColumn] = LinkScanOK;

					t1.Rows.Add(rr);
				}

				// Starts with every client collapsed, then opens only clients holding an order
				// whose scan failed ("selected" false).
				grid.DisplayLayout.Rows.CollapseAll(false);
				// Expand clients that hold an order with problems.
				foreach (UltraGridRow ugr in grid.Rows)
				{
					// Each client row exists only because an order was added for it, so
					// ChildBands[0], the WorkOrders band, holds at least one row.
					foreach (UltraGridRow ugr1 in ugr.ChildBands[0].Rows)
					{
						// The cast relies on the order's "selected" cell always being set, which
						// the loop does from the scan result.
						if ((bool)ugr1.Cells["selected"].Value == false)
						{
							ugr.Expanded = true;
						}
					}
				}

				grid.EndUpdate();
			}
			finally
			{
				// The waiting window closes even when the fetch or scan throws. LoadUI is then
				// skipped, because the exception continues past this block.
				wd.Close();
			}
			// Update UI
			LoadUI();

		}

		/// <summary>
		/// Linear search of the client table by client ID. It returns null when the client has no
		/// row yet.
		/// </summary>
		private DataRow FindClient(Guid guid)
		{
			// The Guid cast is sound because every client row gets its ID when it is created in
			// LoadData.
			foreach (DataRow r in rowsDS.Tables["dataset"].Rows)
				if ((Guid)r[IDColumn] == guid) return r;
            
			return null;
		}

		/// <summary>
		/// The data source is bound before the saved layout is loaded so the bands exist to receive
		/// it. Key and flag columns are hidden after loading, so a saved layout cannot show them
		/// again.
		/// </summary>
		private void LoadGridLayout()
		{
			// Binding first creates bands 0 and 1 from the relation, so the saved layout and the
			// column settings below have bands to apply to.
			grid.DataSource = rowsDS;
			string folderName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			if (File.Exists(folderName + @"\GridLayout.xml")) 
				grid.DisplayLayout.Load(folderName + @"\GridLayout.xml");
            
			// The column names must match those defined in InitializeComponent. Band 0 is the
			// client table and band 1 the order table.
			grid.DisplayLayout.Bands[0].Columns["selectKey"].Hidden = true;
			grid.DisplayLayout.Bands[0].Columns["selectID"].Hidden = true;
			grid.DisplayLayout.Bands[0].Columns["selected"].Hidden = true;
			grid.DisplayLayout.Bands[0].Columns["select"].Header.Caption = "Client";
			grid.DisplayLayout.Bands[1].Columns["selectIDWO"].Hidden = true;
			grid.DisplayLayout.Bands[1].Columns["WOID"].Hidden = true;
			grid.DisplayLayout.Bands[1].Columns["ARGB"].Hidden = true;
			grid.DisplayLayout.Bands[1].Columns["selected"].Hidden = true;
		}

		/// <summary>
		/// Client rows (band 0) and order rows (band 1) both read their own "selected" column to
		/// choose the icon. Only order rows carry a status colour.
		/// </summary>
		private void grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			// Client rows are band 0, so only they take this branch; order rows go to the else
			// branch.
			if (e.Row.Band.Index == 0)
			{
				// On a client row, "selected" true means one of its orders failed the scan, the
				// opposite of its meaning on an order row.
				if ((bool)e.Row.Cells["selected"].Value == true)
					e.Row.Cells["select"].Appearance.Image = Util.AyaImage("exclamation");
				else
					e.Row.Cells["select"].Appearance.Image = Util.AyaImage("accept");
			}
			else
			{
				//if this is a child row, color it to indicate status.
				int argb = (int)e.Row.Cells["ARGB"].Value;

				// An ARGB value of 0 leaves the Status cell in the default colours. Otherwise the
				// text colour is the inverse of the background so it stays readable.
				if (argb != 0)
				{
					// Util.InvertColor derives the text colour from the status background.
					e.Row.Cells["Status"].Appearance.BackColor = Color.FromArgb(argb);
					e.Row.Cells["Status"].Appearance.ForeColor = Util.InvertColor(Color.FromArgb(argb));
				}

				if ((bool)e.Row.Cells["selected"].Value == true)
					e.Row.Cells["Number"].Appearance.Image = Util.AyaImage("accept");
				else
					e.Row.Cells["Number"].Appearance.Image = Util.AyaImage("exclamation");
			}
		}

		/// <summary>
		/// On right click, the row under the pointer becomes the only selection before the context
		/// menu acts. A row that is already selected is left alone, so a multi-row selection
		/// survives for Create Invoice(s).
		/// </summary>
		private void grid_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Select the row under the mouse on right click.
			// --------------------------------------------------
            
			if (e.Button == MouseButtons.Right)
			{
				UIElement elem = grid.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
				if (elem != null)
				{
					// The check matches the exact type, so only elements whose context is an
					// UltraGridRow itself change the selection.
					Type type = elem.GetContext().GetType();
                    
					if (type == typeof(UltraGridRow))
					{
						UltraGridRow row = (UltraGridRow) elem.SelectableItem;

						// If row is already selected, return.
						// This fixes multiple row selection issue.
						if (row != null)
						{
							if (row.Selected) return;
						}

						// Clears the other selections so the menu acts on this row only.
						grid.Selected.Rows.Clear();
						// Activating the row as well as selecting it makes it the grid's current
						// row for the context menu.
						row.Activate();
						row.Selected = true;
					}
				}
			}
		}

		#endregion

		/// <summary>
		/// Invoices the selected grid rows. A client row invoices all of its orders whose
		/// "selected" flag is true in one call. A single order row is invoiced alone. The list is
		/// reloaded afterwards so invoiced orders drop out.
		/// </summary>
		private void ProcessOrders()
		{
			// Holds the work order IDs for one Util.Invoice call. It is refilled for each selected
			// grid row.
			ArrayList aClients = new ArrayList();
			this.Refresh();
			Cursor.Current = Cursors.WaitCursor;
            
			//-------------
			// Collect the selected orders and invoice them
			ArrayList details = new ArrayList();
            
			Waiting d = new Waiting();
			d.Show();
			d.Ops = "Creating your invoice(s) ...";			
            

			// The selection can mix client rows and order rows, and both kinds are handled in this
			// loop.
			foreach (UltraGridRow r in grid.Selected.Rows)
			{
				// The list is reused for each row, so it must be emptied first or earlier orders
				// would be sent again.
				aClients.Clear();
                
				// An order row whose client row is also selected is skipped, because the client
				// branch already invoices it. Example: a selected client with 3 passing orders,
				// one of them also selected, gives one call with 3 IDs rather than two calls.
				if (r.Band.Index == 1)
				{
					// One order only
					if (r.ParentRow.Selected) continue;
					// Only orders whose link scan passed ("selected" true) are invoiced; others
					// stay in the list for the log.
					if (!(bool) r.Cells["selected"].Value) continue;
                    
					aClients.Add((Guid) r.Cells["WOID"].Value);
					d.Step = "Invoicing 1 order";
					// Each call adds its result lines to details, which collects lines across all
					// calls for the summary shown at the end.
					Util.Invoice(aClients, details);
					continue;
				}
				
				// Else Client row; do all orders on the Client
				if (r.Band.Index != 0) continue;
				if (!r.Selected) continue;
				foreach (UltraGridRow r1 in r.ChildBands[0].Rows) 
				{
					if ((bool) r1.Cells["selected"].Value == true) 										
					{
						aClients.Add((Guid) r1.Cells["WOID"].Value);
					}
				}

				// A client with no passing orders produces no invoice call.
				if (aClients.Count == 0) continue;
				d.Step = "Invoicing " + aClients.Count.ToString() + (aClients.Count > 1 ? " orders" : " order");
				Util.Invoice(aClients, details);
			}

			d.Close();
			// The summary dialog appears only when at least one invoice call added a detail line.
			if (details.Count != 0)
			{
				StringBuilder strDetails = new StringBuilder();
				strDetails.Append("Invoices created for the following items:");
				foreach (string strDetail in details)
				{
					strDetails.Append(strDetail);
					strDetails.Append("\n");
				}
				CopyableMessageBox ddlg = new CopyableMessageBox(strDetails.ToString());
				DialogResult ddr = ddlg.ShowDialog();
			}

			// The list is reloaded even when nothing was invoiced, which also reruns the link
			// scan.
			LoadData();
		}
	}




}
