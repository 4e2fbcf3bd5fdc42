/*
 * Main window that lists orders grouped by client in a two-band grid and creates invoices from the
 * selected rows. FillGrid rebuilds a DataSet holding a client table and an order table, joined
 * through an auto-increment client row id. For each order it asks Util.ScanLinksOK whether the
 * order is ready and gathers problems into misMatches. ShowGridOrMessage then shows either the
 * grid or an explanatory text, and grid_InitializeRow tags each row with an image chosen by its
 * ready flag. Toolbar clicks are dispatched by toolbarsManager_ToolClick, which opens the mapping,
 * template or fix-problems dialogs or calls InvoiceSelected, and most of those paths refill the
 * grid. The grid layout is loaded on Load and saved on Closing.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;

namespace GarroNex.PlugIn.QBOI
{
	public class MainForm : Form
	{
		private UltraStatusBar statusBar;

		private Panel panelMain;

		private UltraToolbarsDockArea dockAreaLeft;

		private UltraToolbarsDockArea dockAreaRight;

		private UltraToolbarsDockArea dockAreaTop;

		private UltraToolbarsDockArea dockAreaBottom;

		private UltraToolbarsManager toolbarsManager;

		private UltraGrid grid;

		private DataSet dataSet;

		private DataTable clientsTable;

		private DataColumn clientNameColumn;

		/// <summary>
		/// Primary key of the client table: auto-increment and read-only. Order rows point to their
		/// client through this number rather than through the client Guid.
		/// </summary>
		private DataColumn clientRowIdColumn;

		private DataColumn clientReadyColumn;

		private DataColumn clientIdColumn;

		private DataTable workordersTable;

		private DataColumn woClientRowIdColumn;

		private DataColumn woIdColumn;

		private DataColumn woStatusColumn;

		private DataColumn woServiceNumberColumn;

		/// <summary>
		/// Typed as object, so ServiceDate is stored exactly as it arrives, with no conversion to
		/// DateTime.
		/// </summary>
		private DataColumn woServiceDateColumn;

		private DataColumn woProjectColumn;

		/// <summary>
		/// Receives the order's StatusARGB as a packed int. It is hidden in the grid and only read
		/// back by grid_InitializeRow.
		/// </summary>
		private DataColumn woStatusColorColumn;

		private UltraLabel messageLabel;

		private DataColumn woReadyColumn;

		private IContainer components;

		/// <summary>
		/// This same list object is passed to the fix-problems dialog, and its count decides
		/// whether that tool is enabled.
		/// </summary>
		private ArrayList misMatches = new ArrayList();

		/// <summary>
		/// Never cleared in this class, so its entries last for the lifetime of the form across
		/// every refill.
		/// </summary>
		private ArrayList partPriceOverrides = new ArrayList();

		/// <summary>
		/// Replaced on each FillGrid call and read only inside that call.
		/// </summary>
		private WorkorderServiceBillableList billableList;

		public MainForm()
		{
			this.InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the toolbar, the status bar, the grid and the two-table DataSet. The relation and
		/// the foreign key both join the order table's client row id column to the client table's
		/// row id column, and this is what makes orders appear as the child band of their client.
		/// The grid starts hidden and is shown only by ShowGridOrMessage.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new Container();
			UltraStatusPanel ultraStatusPanel = new UltraStatusPanel();
			UltraStatusPanel ultraStatusPanel2 = new UltraStatusPanel();
			UltraToolbar ultraToolbar = new UltraToolbar(A.QB.A(9736));
			PopupMenuTool popupMenuTool = new PopupMenuTool(A.QB.A(9743));
			PopupMenuTool popupMenuTool2 = new PopupMenuTool(A.QB.A(9760));
			PopupMenuTool popupMenuTool3 = new PopupMenuTool(A.QB.A(9771));
			ButtonTool buttonTool = new ButtonTool(A.QB.A(9780));
			ButtonTool buttonTool2 = new ButtonTool(A.QB.A(9780));
			PopupMenuTool popupMenuTool4 = new PopupMenuTool(A.QB.A(9760));
			ButtonTool buttonTool3 = new ButtonTool(A.QB.A(9789));
			ButtonTool buttonTool4 = new ButtonTool(A.QB.A(9812));
			ButtonTool buttonTool5 = new ButtonTool(A.QB.A(9841));
			ButtonTool buttonTool6 = new ButtonTool(A.QB.A(9864));
			ButtonTool buttonTool7 = new ButtonTool(A.QB.A(9789));
			PopupMenuTool popupMenuTool5 = new PopupMenuTool(A.QB.A(9771));
			ButtonTool buttonTool8 = new ButtonTool(A.QB.A(9883));
			ButtonTool buttonTool9 = new ButtonTool(A.QB.A(9900));
			ButtonTool buttonTool10 = new ButtonTool(A.QB.A(9935));
			ButtonTool buttonTool11 = new ButtonTool(A.QB.A(9883));
			ButtonTool buttonTool12 = new ButtonTool(A.QB.A(9900));
			ButtonTool buttonTool13 = new ButtonTool(A.QB.A(9935));
			ButtonTool buttonTool14 = new ButtonTool(A.QB.A(9812));
			PopupMenuTool popupMenuTool6 = new PopupMenuTool(A.QB.A(9743));
			PopupMenuTool popupMenuTool7 = new PopupMenuTool(A.QB.A(9946));
			ButtonTool buttonTool15 = new ButtonTool(A.QB.A(9961));
			ButtonTool buttonTool16 = new ButtonTool(A.QB.A(9986));
			ButtonTool buttonTool17 = new ButtonTool(A.QB.A(9961));
			ButtonTool buttonTool18 = new ButtonTool(A.QB.A(10019));
			ButtonTool buttonTool19 = new ButtonTool(A.QB.A(9841));
			ButtonTool buttonTool20 = new ButtonTool(A.QB.A(9864));
			ButtonTool buttonTool21 = new ButtonTool(A.QB.A(9986));
			ButtonTool buttonTool22 = new ButtonTool(A.QB.A(10078));
			PopupMenuTool popupMenuTool8 = new PopupMenuTool(A.QB.A(9946));
			ButtonTool buttonTool23 = new ButtonTool(A.QB.A(10019));
			ButtonTool buttonTool24 = new ButtonTool(A.QB.A(10078));
			Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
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
			this.statusBar = new UltraStatusBar();
			this.toolbarsManager = new UltraToolbarsManager(this.components);
			this.grid = new UltraGrid();
			this.panelMain = new Panel();
			this.messageLabel = new UltraLabel();
			this.dockAreaLeft = new UltraToolbarsDockArea();
			this.dockAreaRight = new UltraToolbarsDockArea();
			this.dockAreaTop = new UltraToolbarsDockArea();
			this.dockAreaBottom = new UltraToolbarsDockArea();
			this.dataSet = new DataSet();
			this.clientsTable = new DataTable();
			this.clientNameColumn = new DataColumn();
			this.clientRowIdColumn = new DataColumn();
			this.clientReadyColumn = new DataColumn();
			this.clientIdColumn = new DataColumn();
			this.workordersTable = new DataTable();
			this.woClientRowIdColumn = new DataColumn();
			this.woIdColumn = new DataColumn();
			this.woStatusColumn = new DataColumn();
			this.woServiceNumberColumn = new DataColumn();
			this.woServiceDateColumn = new DataColumn();
			this.woProjectColumn = new DataColumn();
			this.woStatusColorColumn = new DataColumn();
			this.woReadyColumn = new DataColumn();
			((ISupportInitialize)this.statusBar).BeginInit();
			((ISupportInitialize)this.toolbarsManager).BeginInit();
			((ISupportInitialize)this.grid).BeginInit();
			this.panelMain.SuspendLayout();
			((ISupportInitialize)this.dataSet).BeginInit();
			((ISupportInitialize)this.clientsTable).BeginInit();
			((ISupportInitialize)this.workordersTable).BeginInit();
			base.SuspendLayout();
			this.statusBar.BorderStyle = UIElementBorderStyle.None;
			this.statusBar.BorderStylePanel = UIElementBorderStyle.Inset;
			this.statusBar.Location = new Point(0, 535);
			this.statusBar.Name = A.QB.A(10109);
			ultraStatusPanel.SizingMode = PanelSizingMode.Spring;
			ultraStatusPanel2.SizingMode = PanelSizingMode.Spring;
			this.statusBar.Panels.AddRange(new UltraStatusPanel[]
			{
				ultraStatusPanel,
				ultraStatusPanel2
			});
			this.statusBar.Size = new Size(605, 19);
			this.statusBar.TabIndex = 6;
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(Form);
			this.toolbarsManager.ShowFullMenusDelay = 500;
			ultraToolbar.DockedColumn = 0;
			ultraToolbar.DockedRow = 0;
			ultraToolbar.NonInheritedTools.AddRange(new ToolBase[]
			{
				popupMenuTool,
				popupMenuTool2,
				popupMenuTool3,
				buttonTool
			});
			ultraToolbar.Settings.AllowCustomize = DefaultableBoolean.False;
			ultraToolbar.Settings.AllowDockBottom = DefaultableBoolean.True;
			ultraToolbar.Settings.AllowDockLeft = DefaultableBoolean.True;
			ultraToolbar.Settings.AllowDockRight = DefaultableBoolean.True;
			ultraToolbar.Settings.AllowDockTop = DefaultableBoolean.True;
			ultraToolbar.Settings.AllowFloating = DefaultableBoolean.True;
			ultraToolbar.Settings.AllowHiding = DefaultableBoolean.False;
			ultraToolbar.Text = A.QB.A(10128);
			this.toolbarsManager.Toolbars.AddRange(new UltraToolbar[]
			{
				ultraToolbar
			});
			buttonTool2.SharedPropsInternal.Caption = A.QB.A(10137);
			buttonTool2.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool4.SharedPropsInternal.Caption = A.QB.A(10148);
			popupMenuTool4.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool4.Tools.AddRange(new ToolBase[]
			{
				buttonTool3,
				buttonTool4,
				buttonTool5,
				buttonTool6
			});
			buttonTool7.SharedPropsInternal.Caption = A.QB.A(10161);
			popupMenuTool5.SharedPropsInternal.Caption = A.QB.A(10186);
			popupMenuTool5.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool5.Tools.AddRange(new ToolBase[]
			{
				buttonTool8,
				buttonTool9,
				buttonTool10
			});
			buttonTool11.SharedPropsInternal.Caption = A.QB.A(10197);
			buttonTool11.SharedPropsInternal.Shortcut = Shortcut.F1;
			buttonTool12.SharedPropsInternal.Caption = A.QB.A(10226);
			buttonTool13.SharedPropsInternal.Caption = A.QB.A(10263);
			buttonTool14.SharedPropsInternal.Caption = A.QB.A(10276);
			popupMenuTool6.SharedPropsInternal.Caption = A.QB.A(9743);
			popupMenuTool6.Tools.AddRange(new ToolBase[]
			{
				popupMenuTool7,
				buttonTool15,
				buttonTool16
			});
			buttonTool17.SharedPropsInternal.Caption = A.QB.A(10307);
			buttonTool18.SharedPropsInternal.Caption = A.QB.A(10334);
			buttonTool19.SharedPropsInternal.Caption = A.QB.A(10399);
			buttonTool20.SharedPropsInternal.Caption = A.QB.A(10468);
			buttonTool20.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.TextOnlyAlways;
			buttonTool21.SharedPropsInternal.Caption = A.QB.A(10527);
			buttonTool22.SharedPropsInternal.Caption = A.QB.A(10562);
			popupMenuTool8.SharedPropsInternal.Caption = A.QB.A(10615);
			popupMenuTool8.Tools.AddRange(new ToolBase[]
			{
				buttonTool23,
				buttonTool24
			});
			this.toolbarsManager.Tools.AddRange(new ToolBase[]
			{
				buttonTool2,
				popupMenuTool4,
				buttonTool7,
				popupMenuTool5,
				buttonTool11,
				buttonTool12,
				buttonTool13,
				buttonTool14,
				popupMenuTool6,
				buttonTool17,
				buttonTool18,
				buttonTool19,
				buttonTool20,
				buttonTool21,
				buttonTool22,
				popupMenuTool8
			});
			this.toolbarsManager.ToolClick += this.toolbarsManager_ToolClick;
			this.toolbarsManager.SetContextMenuUltra(this.grid, A.QB.A(9743));
			appearance.BackColor = SystemColors.Window;
			appearance.BorderColor = SystemColors.InactiveCaption;
			this.grid.DisplayLayout.Appearance = appearance;
			this.grid.DisplayLayout.BorderStyle = UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
			appearance2.BackColor = SystemColors.ActiveBorder;
			appearance2.BackColor2 = SystemColors.ControlDark;
			appearance2.BackGradientStyle = GradientStyle.Vertical;
			appearance2.BorderColor = SystemColors.Window;
			this.grid.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.grid.DisplayLayout.GroupByBox.BorderStyle = UIElementBorderStyle.Solid;
			this.grid.DisplayLayout.GroupByBox.Hidden = true;
			appearance4.BackColor = SystemColors.ControlLightLight;
			appearance4.BackColor2 = SystemColors.Control;
			appearance4.BackGradientStyle = GradientStyle.Horizontal;
			appearance4.ForeColor = SystemColors.GrayText;
			this.grid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.grid.DisplayLayout.MaxColScrollRegions = 1;
			this.grid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = SystemColors.Window;
			appearance5.ForeColor = SystemColors.ControlText;
			this.grid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = SystemColors.Highlight;
			appearance6.ForeColor = SystemColors.HighlightText;
			this.grid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.grid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
			this.grid.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Dotted;
			this.grid.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Dotted;
			appearance7.BackColor = SystemColors.Window;
			this.grid.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = Color.Silver;
			appearance8.TextTrimming = TextTrimming.EllipsisCharacter;
			this.grid.DisplayLayout.Override.CellAppearance = appearance8;
			this.grid.DisplayLayout.Override.CellClickAction = CellClickAction.EditAndSelectText;
			this.grid.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = SystemColors.Control;
			appearance9.BackColor2 = SystemColors.ControlDark;
			appearance9.BackGradientAlignment = GradientAlignment.Element;
			appearance9.BackGradientStyle = GradientStyle.Horizontal;
			appearance9.BorderColor = SystemColors.Window;
			this.grid.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			appearance10.TextHAlignAsString = A.QB.A(2157);
			this.grid.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
			this.grid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = SystemColors.Window;
			appearance11.BorderColor = Color.Silver;
			this.grid.DisplayLayout.Override.RowAppearance = appearance11;
			this.grid.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True;
			this.grid.DisplayLayout.Override.SelectTypeCell = SelectType.None;
			this.grid.DisplayLayout.Override.SelectTypeCol = SelectType.None;
			this.grid.DisplayLayout.Override.SelectTypeRow = SelectType.Extended;
			appearance12.BackColor = SystemColors.ControlLight;
			this.grid.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.grid.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToFill;
			this.grid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.grid.Dock = DockStyle.Fill;
			this.grid.Location = new Point(0, 0);
			this.grid.Name = A.QB.A(2166);
			this.grid.Size = new Size(605, 479);
			this.grid.TabIndex = 0;
			this.grid.Text = A.QB.A(10696);
			this.grid.Visible = false;
			this.grid.InitializeRow += this.grid_InitializeRow;
			this.grid.MouseUp += this.grid_MouseUp;
			this.panelMain.Controls.Add(this.grid);
			this.panelMain.Controls.Add(this.messageLabel);
			this.panelMain.Cursor = Cursors.Default;
			this.panelMain.Dock = DockStyle.Fill;
			this.panelMain.Location = new Point(0, 56);
			this.panelMain.Name = A.QB.A(10717);
			this.panelMain.Size = new Size(605, 479);
			this.panelMain.TabIndex = 1;
			appearance13.BackColor = SystemColors.Window;
			appearance13.FontData.BoldAsString = A.QB.A(10756);
			appearance13.FontData.SizeInPoints = 11f;
			appearance13.ForeColor = SystemColors.WindowText;
			this.messageLabel.Appearance = appearance13;
			this.messageLabel.Dock = DockStyle.Fill;
			this.messageLabel.Font = new Font(A.QB.A(84), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.messageLabel.Location = new Point(0, 0);
			this.messageLabel.Name = A.QB.A(10767);
			this.messageLabel.Size = new Size(605, 479);
			this.messageLabel.TabIndex = 1;
			this.dockAreaLeft.AccessibleRole = AccessibleRole.Grouping;
			this.dockAreaLeft.BackColor = SystemColors.Control;
			this.dockAreaLeft.DockedPosition = DockedPosition.Left;
			this.dockAreaLeft.ForeColor = SystemColors.ControlText;
			this.dockAreaLeft.Location = new Point(0, 56);
			this.dockAreaLeft.Name = A.QB.A(10786);
			this.dockAreaLeft.Size = new Size(0, 479);
			this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
			this.dockAreaRight.AccessibleRole = AccessibleRole.Grouping;
			this.dockAreaRight.BackColor = SystemColors.Control;
			this.dockAreaRight.DockedPosition = DockedPosition.Right;
			this.dockAreaRight.ForeColor = SystemColors.ControlText;
			this.dockAreaRight.Location = new Point(605, 56);
			this.dockAreaRight.Name = A.QB.A(10853);
			this.dockAreaRight.Size = new Size(0, 479);
			this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
			this.dockAreaTop.AccessibleRole = AccessibleRole.Grouping;
			this.dockAreaTop.BackColor = SystemColors.Control;
			this.dockAreaTop.DockedPosition = DockedPosition.Top;
			this.dockAreaTop.ForeColor = SystemColors.ControlText;
			this.dockAreaTop.Location = new Point(0, 0);
			this.dockAreaTop.Name = A.QB.A(10922);
			this.dockAreaTop.Size = new Size(605, 56);
			this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
			this.dockAreaBottom.AccessibleRole = AccessibleRole.Grouping;
			this.dockAreaBottom.BackColor = SystemColors.Control;
			this.dockAreaBottom.DockedPosition = DockedPosition.Bottom;
			this.dockAreaBottom.ForeColor = SystemColors.ControlText;
			this.dockAreaBottom.Location = new Point(0, 535);
			this.dockAreaBottom.Name = A.QB.A(10987);
			this.dockAreaBottom.Size = new Size(605, 0);
			this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
			this.dataSet.DataSetName = A.QB.A(9743);
			this.dataSet.Locale = new CultureInfo(A.QB.A(11058));
			this.dataSet.Relations.AddRange(new DataRelation[]
			{
				new DataRelation(A.QB.A(11069), A.QB.A(9743), A.QB.A(11088), new string[]
				{
					A.QB.A(11109)
				}, new string[]
				{
					A.QB.A(11128)
				}, false)
			});
			this.dataSet.Tables.AddRange(new DataTable[]
			{
				this.clientsTable,
				this.workordersTable
			});
			this.clientsTable.Columns.AddRange(new DataColumn[]
			{
				this.clientNameColumn,
				this.clientRowIdColumn,
				this.clientReadyColumn,
				this.clientIdColumn
			});
			this.clientsTable.Constraints.AddRange(new Constraint[]
			{
				new UniqueConstraint(A.QB.A(11161), new string[]
				{
					A.QB.A(11109)
				}, true)
			});
			this.clientsTable.PrimaryKey = new DataColumn[]
			{
				this.clientRowIdColumn
			};
			this.clientsTable.TableName = A.QB.A(9743);
			this.clientNameColumn.ColumnName = A.QB.A(11184);
			this.clientRowIdColumn.AllowDBNull = false;
			this.clientRowIdColumn.AutoIncrement = true;
			this.clientRowIdColumn.Caption = A.QB.A(11109);
			this.clientRowIdColumn.ColumnName = A.QB.A(11109);
			this.clientRowIdColumn.DataType = typeof(int);
			this.clientRowIdColumn.ReadOnly = true;
			this.clientReadyColumn.Caption = A.QB.A(11197);
			this.clientReadyColumn.ColumnName = A.QB.A(11197);
			this.clientReadyColumn.DataType = typeof(bool);
			this.clientReadyColumn.DefaultValue = false;
			this.clientIdColumn.Caption = A.QB.A(11210);
			this.clientIdColumn.ColumnName = A.QB.A(11210);
			this.clientIdColumn.DataType = typeof(Guid);
			this.workordersTable.Columns.AddRange(new DataColumn[]
			{
				this.woClientRowIdColumn,
				this.woIdColumn,
				this.woStatusColumn,
				this.woServiceNumberColumn,
				this.woServiceDateColumn,
				this.woProjectColumn,
				this.woStatusColorColumn,
				this.woReadyColumn
			});
			this.workordersTable.Constraints.AddRange(new Constraint[]
			{
				new UniqueConstraint(A.QB.A(11161), new string[]
				{
					A.QB.A(11227)
				}, true),
				new ForeignKeyConstraint(A.QB.A(11069), A.QB.A(9743), new string[]
				{
					A.QB.A(11109)
				}, new string[]
				{
					A.QB.A(11128)
				}, AcceptRejectRule.None, Rule.None, Rule.None)
			});
			this.workordersTable.PrimaryKey = new DataColumn[]
			{
				this.woIdColumn
			};
			this.workordersTable.TableName = A.QB.A(11088);
			this.woClientRowIdColumn.Caption = A.QB.A(11128);
			this.woClientRowIdColumn.ColumnName = A.QB.A(11128);
			this.woClientRowIdColumn.DataType = typeof(int);
			this.woIdColumn.AllowDBNull = false;
			this.woIdColumn.Caption = A.QB.A(11227);
			this.woIdColumn.ColumnName = A.QB.A(11227);
			this.woIdColumn.DataType = typeof(Guid);
			this.woStatusColumn.Caption = A.QB.A(11250);
			this.woStatusColumn.ColumnName = A.QB.A(11250);
			this.woServiceNumberColumn.Caption = A.QB.A(11263);
			this.woServiceNumberColumn.ColumnName = A.QB.A(11263);
			this.woServiceNumberColumn.DataType = typeof(int);
			this.woServiceDateColumn.Caption = A.QB.A(11290);
			this.woServiceDateColumn.ColumnName = A.QB.A(11290);
			this.woServiceDateColumn.DataType = typeof(object);
			this.woProjectColumn.Caption = A.QB.A(11313);
			this.woProjectColumn.ColumnName = A.QB.A(11313);
			this.woStatusColorColumn.Caption = A.QB.A(11328);
			this.woStatusColorColumn.ColumnName = A.QB.A(11328);
			this.woStatusColorColumn.DataType = typeof(int);
			this.woReadyColumn.ColumnName = A.QB.A(11197);
			this.woReadyColumn.DataType = typeof(bool);
			this.woReadyColumn.DefaultValue = false;
			this.AutoScaleBaseSize = new Size(6, 15);
			base.ClientSize = new Size(605, 554);
			base.Controls.Add(this.panelMain);
			base.Controls.Add(this.dockAreaLeft);
			base.Controls.Add(this.dockAreaRight);
			base.Controls.Add(this.dockAreaBottom);
			base.Controls.Add(this.statusBar);
			base.Controls.Add(this.dockAreaTop);
			base.Name = A.QB.A(11349);
			this.Text = A.QB.A(11366);
			base.Closing += this.MainForm_Closing;
			base.Load += this.MainForm_Load;
			((ISupportInitialize)this.statusBar).EndInit();
			((ISupportInitialize)this.toolbarsManager).EndInit();
			((ISupportInitialize)this.grid).EndInit();
			this.panelMain.ResumeLayout(false);
			((ISupportInitialize)this.dataSet).EndInit();
			((ISupportInitialize)this.clientsTable).EndInit();
			((ISupportInitialize)this.workordersTable).EndInit();
			base.ResumeLayout(false);
		}

		private void MainForm_Load(object sender, EventArgs e)
		{
			// MainForm_Closing sets this back to false, so the flag is true only while this window
			// is open.
			Util.bMainWindowOpen = true;
			Util.SetControlBackQBOIColor(this);
			this.Icon = A.NB.QBI16icon;
			this.Text = A.QB.A(11391) + Util.QCompanyName;
			// Runs before any fill, so the saved layout and the hidden columns are already in
			// place when rows are added.
			this.PrepareGrid();
			// With no mappings yet, the mapping dialog opens before the first fill. An Abort
			// result closes the form and skips the fill below.
			if (Util.QBOIntegration.Maps.Count == 0)
			{
				DialogResult dialogResult = MessageBox.Show(A.QB.A(11422), A.QB.A(11564), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				Map map = new Map();
				DialogResult dialogResult2 = map.ShowDialog();
				if (dialogResult2 == DialogResult.Abort)
				{
					base.Close();
					return;
				}
			}
			this.FillGrid();
			// The window becomes visible only after the first fill has finished.
			this.Visible = true;
		}

		private void MainForm_Closing(object sender, CancelEventArgs e)
		{
			Util.bMainWindowOpen = false;
			// The grid layout is saved next to the executing assembly, under the same file name
			// that PrepareGrid loads.
			string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			// Runs on every close, including the closes caused by an Abort from the mapping
			// dialog.
			this.grid.DisplayLayout.Save(directoryName + A.QB.A(11591));
		}

		private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
		{
			string key = e.Tool.Key;
			if (key == null)
			{
				return;
			}
			// Keys are compared in turn and only the first match runs. A key that matches none of
			// them does nothing.
			if (key == A.QB.A(9780))
			{
				base.Close();
			}
			else if (key == A.QB.A(10019))
			{
				this.InvoiceSelected(false);
			}
			else if (key == A.QB.A(10078))
			{
				this.InvoiceSelected(true);
			}
			else if (key == A.QB.A(9961))
			{
				// Both lists are passed in through properties. The grid is refilled only when the
				// dialog reports ChangesMade, and the dialog is disposed in either case.
				FixInvoiceProblems fixInvoiceProblems = new FixInvoiceProblems();
				fixInvoiceProblems.MisMatches = this.misMatches;
				fixInvoiceProblems.PartPriceOverrides = this.partPriceOverrides;
				DialogResult dialogResult5 = fixInvoiceProblems.ShowDialog();
				if (fixInvoiceProblems.ChangesMade)
				{
					this.FillGrid();
				}
				fixInvoiceProblems.Dispose();
			}
			else if (key == A.QB.A(9812))
			{
				Map map = new Map();
				DialogResult mapResult = map.ShowDialog();
				// On Abort the form closes straight away without disposing the dialog or refilling
				// the grid.
				if (mapResult == DialogResult.Abort)
				{
					base.Close();
					return;
				}
				map.Dispose();
				this.FillGrid();
			}
			else if (key == A.QB.A(9841))
			{
				InvoiceTemplateBuilder templateBuilder = new InvoiceTemplateBuilder(Util.QDat);
				DialogResult templateResult = templateBuilder.ShowDialog();
				// The template is saved back to the integration record only when the builder
				// changed it, and the dirty flag is then reset.
				if (Util.QDat.IsDirty)
				{
					Util.QBOIntegration.AIObject = Util.QDat.XMLData;
					Util.QBOIntegration = (Integration)Util.QBOIntegration.Save();
					Util.QDat.IsDirty = false;
				}
				templateBuilder.Dispose();
			}
			else if (key == A.QB.A(9789))
			{
				// The returned status is not read, and the grid is refilled whatever it holds.
				Util.pfstat pfstat = Util.ValidateSettings(true);
				this.FillGrid();
			}
			else if (key == A.QB.A(9883))
			{
				Util.OpenWebURL(A.QB.A(11653));
			}
			else if (key == A.QB.A(9900))
			{
				Util.OpenWebURL(A.QB.A(11748));
			}
			else if (key == A.QB.A(9935))
			{
				Assembly assembly = Assembly.GetExecutingAssembly();
				string text = A.QB.A(11797) + AyaBizUtils.DisplayVersion(assembly.GetName().Version) + A.QB.A(11840);
				FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(assembly.Location);
				// The build part is added only for a file build number above zero. For example,
				// build 0 adds nothing, while build 12 inserts 12 between the two text pieces.
				if (versionInfo.FileBuildPart > 0)
				{
					text = text + A.QB.A(11845) + versionInfo.FileBuildPart.ToString() + A.QB.A(11862);
				}
				text = text + A.QB.A(11869) + Util.QOfferingSku + A.QB.A(12001);
				DialogResult dialogResult = MessageBox.Show(text, A.QB.A(9935));
			}
			else if (key == A.QB.A(9864))
			{
				// Reloads both list caches one after the other, without refilling the grid.
				Util.PopulateQBListCache();
				Util.PopulateAyaListCache();
			}
			else if (key == A.QB.A(9986))
			{
				this.FillGrid();
			}
		}

		private void ShowGridOrMessage()
		{
			// The fix-problems tool is enabled only when the last fill found mismatches.
			this.toolbarsManager.Tools[A.QB.A(9961)].SharedProps.Enabled = (this.misMatches.Count > 0);
			// Grid.Rows counts only client rows. A client row exists only when at least one order
			// was added for it, so any row here means there are orders to show.
			if (this.grid.Rows.Count > 0)
			{
				this.grid.Visible = true;
				this.messageLabel.Visible = false;
				return;
			}
			StringBuilder stringBuilder = new StringBuilder();
			stringBuilder.Append(A.QB.A(12004));
			stringBuilder.Append(A.QB.A(12099));
			stringBuilder.Append(A.QB.A(12229));
			stringBuilder.Append(A.QB.A(12310));
			stringBuilder.Append(A.QB.A(12383));
			// The status hint is appended only when a pre-invoice order status is set, that is,
			// when the id is not Guid.Empty.
			if (Util.QDat.PreWOStatus != Guid.Empty)
			{
				stringBuilder.Append(A.QB.A(12454));
				stringBuilder.Append(NameFetcher.GetItem(A.QB.A(12511), A.QB.A(12544), Util.QDat.PreWOStatus));
				stringBuilder.Append(A.QB.A(11840));
				stringBuilder.Append(A.QB.A(12555));
			}
			this.messageLabel.Text = stringBuilder.ToString();
			this.grid.Visible = false;
			this.messageLabel.Visible = true;
		}

		private void FillGrid()
		{
			// The waiting window is closed in the finally block, so it goes away even if loading
			// throws. ShowGridOrMessage runs only after a fill that completes.
			Waiting waiting = new Waiting();
			waiting.Show();
			waiting.Ops = A.QB.A(12693);
			try
			{
				this.misMatches.Clear();
				// Grid painting is held from here until EndUpdate, so adding rows and expanding
				// them is drawn once.
				this.grid.BeginUpdate();
				// Empties both tables. DataSet.Clear does not reset the auto-increment seed, so
				// client row ids keep rising from one fill to the next.
				this.dataSet.Clear();
				this.billableList = WorkorderServiceBillableList.GetList(Util.QDat.PreWOStatus, true);
				DataTable dataTable = this.dataSet.Tables[A.QB.A(9743)];
				DataTable dataTable2 = this.dataSet.Tables[A.QB.A(11088)];
				foreach (WorkorderServiceBillableList.WorkorderServiceBillableListInfo current in this.billableList)
				{
					// ScanLinksOK decides readiness per order and adds to misMatches and
					// partPriceOverrides, which the fix-problems dialog later reads. misMatches is
					// cleared on each fill; partPriceOverrides keeps the prices the user chose to
					// keep there, so the refill after that dialog no longer flags them.
					bool flag = Util.ScanLinksOK(current.ID, this.misMatches, this.partPriceOverrides);
					// Reuses an existing client row so that all orders of one client share a
					// parent. For example, three orders for one client give one client row and
					// three order rows.
					DataRow dataRow = this.FindClientRow(current.ClientID);
					waiting.Step = A.QB.A(12738) + current.ServiceNumber;
					if (dataRow == null)
					{
						dataRow = dataTable.NewRow();
						dataRow[A.QB.A(11184)] = current.Client;
						dataRow[A.QB.A(11210)] = current.ClientID;
						dataTable.Rows.Add(dataRow);
					}
					// A client is marked ready as soon as any one of its orders is ready; it is
					// never set back to false within one fill, and new client rows start at the
					// column default of false.
					if (flag)
					{
						dataRow[A.QB.A(11197)] = true;
					}
					DataRow dataRow2 = dataTable2.NewRow();
					// Links the order to its client through the auto-increment row id, which is
					// assigned only once the client row is added, so the client row must be added
					// before this line.
					dataRow2[A.QB.A(11128)] = (int)dataRow[A.QB.A(11109)];
					dataRow2[A.QB.A(11227)] = current.ID;
					dataRow2[A.QB.A(11250)] = current.Status;
					dataRow2[A.QB.A(11263)] = current.ServiceNumber;
					dataRow2[A.QB.A(11290)] = current.ServiceDate;
					dataRow2[A.QB.A(11313)] = current.Project;
					dataRow2[A.QB.A(11328)] = current.StatusARGB;
					dataRow2[A.QB.A(11197)] = flag;
					dataTable2.Rows.Add(dataRow2);
				}
				// Collapse all client rows, then expand only clients that have at least one order
				// that is not ready, so blocked orders are visible at once.
				this.grid.DisplayLayout.Rows.CollapseAll(false);
				foreach (UltraGridRow ultraGridRow in this.grid.Rows)
				{
					foreach (UltraGridRow ultraGridRow2 in ultraGridRow.ChildBands[0].Rows)
					{
						bool flag2 = (bool)ultraGridRow2.Cells[A.QB.A(11197)].Value;
						if (!flag2)
						{
							ultraGridRow.Expanded = true;
						}
					}
				}
				this.grid.EndUpdate();
			}
			finally
			{
				waiting.Close();
			}
			this.ShowGridOrMessage();
		}

		/// <summary>
		/// A linear scan over the client rows, run once per billable order, matching on the client
		/// Guid column.
		/// </summary>
		private DataRow FindClientRow(Guid clientId)
		{
			foreach (DataRow dataRow in this.dataSet.Tables[A.QB.A(9743)].Rows)
			{
				// The Guid cast depends on every client row having this column set, which FillGrid
				// does for each row it adds.
				if ((Guid)dataRow[A.QB.A(11210)] == clientId)
				{
					return dataRow;
				}
			}
			return null;
		}

		/// <summary>
		/// Binds the grid, then loads any saved layout before hiding the id, ready and color
		/// columns, so those columns stay hidden whatever the saved layout holds.
		/// </summary>
		private void PrepareGrid()
		{
			this.grid.DataSource = this.dataSet;
			string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			// Without a saved file, the grid keeps the layout set up in InitializeComponent.
			if (File.Exists(directoryName + A.QB.A(11591)))
			{
				this.grid.DisplayLayout.Load(directoryName + A.QB.A(11591));
			}
			this.grid.DisplayLayout.Bands[0].Columns[A.QB.A(11109)].Hidden = true;
			this.grid.DisplayLayout.Bands[0].Columns[A.QB.A(11210)].Hidden = true;
			this.grid.DisplayLayout.Bands[0].Columns[A.QB.A(11197)].Hidden = true;
			// Bands[0] is the client table and Bands[1] the order table, following the DataSet
			// relation. Only the client name header gets a new caption here.
			this.grid.DisplayLayout.Bands[0].Columns[A.QB.A(11184)].Header.Caption = A.QB.A(9946);
			this.grid.DisplayLayout.Bands[1].Columns[A.QB.A(11128)].Hidden = true;
			this.grid.DisplayLayout.Bands[1].Columns[A.QB.A(11227)].Hidden = true;
			this.grid.DisplayLayout.Bands[1].Columns[A.QB.A(11328)].Hidden = true;
			this.grid.DisplayLayout.Bands[1].Columns[A.QB.A(11197)].Hidden = true;
		}

		private void grid_InitializeRow(object sender, InitializeRowEventArgs e)
		{
			// Band 0 is a client row and any other band is an order row. Each row gets one of two
			// images chosen by its ready flag: on the name cell for clients, on the service number
			// cell for orders.
			int index = e.Row.Band.Index;
			if (index == 0)
			{
				bool flag = (bool)e.Row.Cells[A.QB.A(11197)].Value;
				if (flag)
				{
					e.Row.Cells[A.QB.A(11184)].Appearance.Image = Util.AyaImage(A.QB.A(12747));
					return;
				}
				e.Row.Cells[A.QB.A(11184)].Appearance.Image = Util.AyaImage(A.QB.A(12756));
				return;
			}
			// A color value of 0 means the status cell keeps its default colors. Otherwise the
			// text color is the inverse of the back color so the text stays readable.
			int color = (int)e.Row.Cells[A.QB.A(11328)].Value;
			if (color != 0)
			{
				e.Row.Cells[A.QB.A(11250)].Appearance.BackColor = Color.FromArgb(color);
				e.Row.Cells[A.QB.A(11250)].Appearance.ForeColor = Util.InvertColor(Color.FromArgb(color));
			}
			if ((bool)e.Row.Cells[A.QB.A(11197)].Value)
			{
				e.Row.Cells[A.QB.A(11263)].Appearance.Image = Util.AyaImage(A.QB.A(12747));
				return;
			}
			e.Row.Cells[A.QB.A(11263)].Appearance.Image = Util.AyaImage(A.QB.A(12756));
		}

		/// <summary>
		/// Right-clicking a row that is not selected makes it the only selected row, so the context
		/// menu acts on the row under the mouse. A right-click on a row that is already selected
		/// leaves a multi-row selection as it is.
		/// </summary>
		private void grid_MouseUp(object sender, MouseEventArgs e)
		{
			if (e.Button != MouseButtons.Right)
			{
				return;
			}
			UIElement uIElement = this.grid.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
			if (uIElement == null)
			{
				return;
			}
			// A click whose element context is anything other than an UltraGridRow returns here
			// without changing the selection.
			Type type = uIElement.GetContext().GetType();
			if (type != typeof(UltraGridRow))
			{
				return;
			}
			UltraGridRow ultraGridRow = (UltraGridRow)uIElement.SelectableItem;
			if (ultraGridRow != null && ultraGridRow.Selected)
			{
				return;
			}
			// Clears the previous selection, then activates and selects the clicked row so the
			// context menu acts on it.
			this.grid.Selected.Rows.Clear();
			ultraGridRow.Activate();
			ultraGridRow.Selected = true;
		}

		/// <summary>
		/// Creates invoices for the selected grid rows. With separateInvoices true, each ready
		/// order of a selected client gets its own invoice; with false, a selected client's ready
		/// orders are combined into one invoice. A selected order row always gets its own invoice.
		/// Orders that are not ready are never invoiced, and the grid is refilled at the end so
		/// invoiced orders drop out.
		/// </summary>
		private void InvoiceSelected(bool separateInvoices)
		{
			// Holds the order ids for the next Util.Invoice call and is cleared at the start of
			// each selected row.
			ArrayList arrayList = new ArrayList();
			// Repaints the form before the wait cursor and the waiting window appear.
			this.Refresh();
			Cursor.Current = Cursors.WaitCursor;
			// Gathers the not-ready messages built here and is also passed to every Util.Invoice
			// call. Everything it holds is shown in one box after the loop.
			ArrayList arrayList2 = new ArrayList();
			Waiting waiting = new Waiting();
			waiting.Show();
			waiting.Ops = A.QB.A(12773);
			foreach (UltraGridRow ultraGridRow in this.grid.Selected.Rows)
			{
				arrayList.Clear();
				if (ultraGridRow.Band.Index == 1)
				{
					// Skip an order whose client row is also selected, because the client branch
					// below already handles all of that client's orders; without this the order
					// would be invoiced twice.
					if (ultraGridRow.ParentRow.Selected)
					{
						continue;
					}
					if (!(bool)ultraGridRow.Cells[A.QB.A(11197)].Value)
					{
						// Not-ready orders are collected as messages and shown together after the
						// loop instead of stopping the run.
						arrayList2.Add(A.QB.A(12840) + ultraGridRow.Cells[A.QB.A(11263)].Value.ToString() + A.QB.A(12861));
						continue;
					}
					arrayList.Add((Guid)ultraGridRow.Cells[A.QB.A(11227)].Value);
					waiting.Step = A.QB.A(13019);
					Util.Invoice(arrayList, arrayList2);
					continue;
				}
				if (ultraGridRow.Band.Index != 0 || !ultraGridRow.Selected)
				{
					continue;
				}
				// Walks every order of the client, selected or not, and skips the ones whose ready
				// flag is false.
				foreach (UltraGridRow ultraGridRow2 in ultraGridRow.ChildBands[0].Rows)
				{
					if (!(bool)ultraGridRow2.Cells[A.QB.A(11197)].Value)
					{
						continue;
					}
					arrayList.Add((Guid)ultraGridRow2.Cells[A.QB.A(11227)].Value);
					if (separateInvoices)
					{
						waiting.Step = A.QB.A(13019);
						Util.Invoice(arrayList, arrayList2);
						arrayList.Clear();
					}
				}
				// Count is above zero only in combined mode, because separate mode clears the list
				// after each invoice. A client with no ready orders produces no invoice call.
				if (arrayList.Count > 0)
				{
					// Example: three ready orders give a step text built from 3 and the plural
					// suffix; one order gives the singular suffix.
					waiting.Step = A.QB.A(13074) + arrayList.Count.ToString() + ((arrayList.Count > 1) ? A.QB.A(13116) : A.QB.A(13095));
					Util.Invoice(arrayList, arrayList2);
				}
			}
			waiting.Close();
			if (arrayList2.Count != 0)
			{
				StringBuilder stringBuilder = new StringBuilder();
				stringBuilder.Append(A.QB.A(13139));
				foreach (object obj in arrayList2)
				{
					stringBuilder.Append((string)obj);
					// This separator follows each message, so the box lists one entry per
					// separator.
					stringBuilder.Append(A.QB.A(2807));
				}
				CopyableMessageBox copyableMessageBox = new CopyableMessageBox(stringBuilder.ToString());
				DialogResult dialogResult = copyableMessageBox.ShowDialog();
			}
			this.FillGrid();
		}
	}
}
