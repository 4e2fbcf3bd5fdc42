/*
 * Shows the service-bank records for one object in a read-only grid, with toolbar tools to add a
 * record, refresh the list and run reports. The caller sets ObjectType and ObjectID before the
 * form loads, because every reload and every new record is scoped to those two fields. Load checks
 * the user's rights, binds an empty list so the saved layout can be applied, and then fetches the
 * real rows through FillGrid. FillGrid rebuilds the query from the grid's current sort and filter
 * and calls EndUpdate, so each handler that calls BeginUpdate must go on to call FillGrid. A cell
 * button click, or Space or Return on a cell, opens the linked labor or travel entry in its
 * workorder form, and closing the form saves the grid layout and toolbar customization.
 */
using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using System.ComponentModel;
using GARRATO.WinForm.Controls;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.Misc;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// ServiceBankForm
	/// </summary>
	public class ServiceBankForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Tools are looked up by key at run time in Load and ToolClick, using the same keys they
		/// were created with in InitializeComponent.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private System.Windows.Forms.Panel panel1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
		/// <summary>
		/// The grid never sorts or filters on its own; each change reloads the rows through
		/// FillGrid.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid grid;
		private System.Windows.Forms.HelpProvider helpProvider;
		private System.ComponentModel.IContainer components;

		// class initialization
		public ServiceBankForm()
		{
			this.InitializeComponent();
		}

		// cleanup any resources being used
		protected override void Dispose(bool disposing)
		{
			// The toolbar manager was created with the components container, so disposing the
			// container also releases it.
			if (disposing)
			{
				if (components != null) components.Dispose();
			}
			base.Dispose(disposing);
		}

		// build the generated user interface portion of the form
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar mainToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar(global::A.W.A(135883));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool toolbarPrintMenu = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
			Infragistics.Win.UltraWinToolbars.ButtonTool toolbarNewButton = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(90893));
			Infragistics.Win.UltraWinToolbars.ButtonTool toolbarRefreshButton = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
			Infragistics.Win.UltraWinToolbars.ButtonTool newButton = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(90893));
			Infragistics.Win.Appearance newLargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance newSmallAppearance = new Infragistics.Win.Appearance();

			Infragistics.Win.UltraWinToolbars.ButtonTool refreshButton = new Infragistics.Win.UltraWinToolbars.ButtonTool(global::A.W.A(19583));
			Infragistics.Win.Appearance refreshLargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance refreshSmallAppearance = new Infragistics.Win.Appearance();

			Infragistics.Win.UltraWinToolbars.ListTool reportListTool = new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));
			Infragistics.Win.UltraWinToolbars.ListToolItem reportListItem = new Infragistics.Win.UltraWinToolbars.ListToolItem(global::A.W.A(135912));

			Infragistics.Win.UltraWinToolbars.PopupMenuTool printMenu = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(global::A.W.A(4691));
			Infragistics.Win.Appearance printLargeAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance printSmallAppearance = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ListTool printMenuReportList = new Infragistics.Win.UltraWinToolbars.ListTool(global::A.W.A(5176));

			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.panel1 = new System.Windows.Forms.Panel();
			this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.helpProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
			this.SuspendLayout();
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.toolbarsManager.MdiMergeable = false;
			this.toolbarsManager.ShowFullMenusDelay = 500;
			mainToolbar.DockedColumn = 0;
			mainToolbar.DockedRow = 0;
			mainToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            toolbarPrintMenu,
            toolbarNewButton,
            toolbarRefreshButton});
			mainToolbar.Text = global::A.W.A(135883);
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            mainToolbar});
			this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			newLargeAppearance.Image = global::A.B.New32;
			newButton.SharedPropsInternal.AppearancesLarge.Appearance = newLargeAppearance;
			newSmallAppearance.Image = global::A.B.New16;
			newButton.SharedPropsInternal.AppearancesSmall.Appearance = newSmallAppearance;
			newButton.SharedPropsInternal.Caption = global::A.W.A(90893);
			newButton.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			refreshLargeAppearance.Image = global::A.B.Refresh32;
			refreshButton.SharedPropsInternal.AppearancesLarge.Appearance = refreshLargeAppearance;
			refreshSmallAppearance.Image = global::A.B.Refresh16;
			refreshButton.SharedPropsInternal.AppearancesSmall.Appearance = refreshSmallAppearance;
			refreshButton.SharedPropsInternal.Caption = global::A.W.A(19583);
			refreshButton.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			reportListTool.DisplayCheckmark = false;
			reportListItem.Key = global::A.W.A(135912);
			reportListItem.Text = global::A.W.A(135927);
			reportListTool.ListToolItemsInternal.Add(reportListItem);
			printLargeAppearance.Image = global::A.B.Print32;
			printMenu.SharedPropsInternal.AppearancesLarge.Appearance = printLargeAppearance;
			printSmallAppearance.Image = global::A.B.Print16;
			printMenu.SharedPropsInternal.AppearancesSmall.Appearance = printSmallAppearance;
			printMenu.SharedPropsInternal.Caption = global::A.W.A(4691);
			printMenu.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			printMenu.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {printMenuReportList});
			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            newButton,
            refreshButton,
            reportListTool,
            printMenu});
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.grid);
			this.panel1.Cursor = System.Windows.Forms.Cursors.Default;
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 26);
			this.panel1.Name = global::A.W.A(135942);
			this.panel1.Size = new System.Drawing.Size(504, 299);
			this.panel1.TabIndex = 0;
			// 
			// grid
			// 
			this.grid.Cursor = System.Windows.Forms.Cursors.Hand;
			this.grid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.grid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grid.Location = new System.Drawing.Point(0, 0);
			this.grid.Name = global::A.W.A(9303);
			this.grid.Size = new System.Drawing.Size(504, 299);
			this.grid.TabIndex = 0;
			this.grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grid_ClickCellButton);
			this.grid.BeforeSortChange += new Infragistics.Win.UltraWinGrid.BeforeSortChangeEventHandler(this.grid_BeforeSortChange);
			this.grid.AfterColPosChanged += new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.grid_AfterColPosChanged);
			this.grid.BeforeRowFilterChanged += new Infragistics.Win.UltraWinGrid.BeforeRowFilterChangedEventHandler(this.grid_BeforeRowFilterChanged);
			this.grid.AfterRowFilterChanged += new Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventHandler(this.grid_AfterRowFilterChanged);
			this.grid.BeforeRowFilterDropDown += new Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventHandler(this.grid_BeforeRowFilterDropDown);
			this.grid.KeyUp += new System.Windows.Forms.KeyEventHandler(this.grid_KeyUp);
			this.grid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grid_MouseDown);
			// 
			// _ServiceBankForm_Toolbars_Dock_Area_Left
			// 
			this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaLeft.Location = new System.Drawing.Point(0, 26);
			this.dockAreaLeft.Name = global::A.W.A(135995);
			this.dockAreaLeft.Size = new System.Drawing.Size(0, 299);
			this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
			// 
			// _ServiceBankForm_Toolbars_Dock_Area_Right
			// 
			this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaRight.Location = new System.Drawing.Point(504, 26);
			this.dockAreaRight.Name = global::A.W.A(136076);
			this.dockAreaRight.Size = new System.Drawing.Size(0, 299);
			this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
			// 
			// _ServiceBankForm_Toolbars_Dock_Area_Top
			// 
			this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
			this.dockAreaTop.Name = global::A.W.A(136159);
			this.dockAreaTop.Size = new System.Drawing.Size(504, 26);
			this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
			// 
			// _ServiceBankForm_Toolbars_Dock_Area_Bottom
			// 
			this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaBottom.Location = new System.Drawing.Point(0, 325);
			this.dockAreaBottom.Name = global::A.W.A(136238);
			this.dockAreaBottom.Size = new System.Drawing.Size(504, 0);
			this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
			// 
			// ServiceBankForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(504, 325);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.dockAreaLeft);
			this.Controls.Add(this.dockAreaRight);
			this.Controls.Add(this.dockAreaBottom);
			this.Controls.Add(this.dockAreaTop);
			this.helpProvider.SetHelpKeyword(this, "");
			this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = global::A.W.A(136323);
			this.helpProvider.SetShowHelp(this, true);
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = global::A.W.A(135776);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.ServiceBankForm_Closing);
			this.Load += new System.EventHandler(this.ServiceBankForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.panel1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
			this.ResumeLayout(false);
		}


		#region Form Loading

		/// <summary>
		/// Steps run in order: rights check, empty bind and saved layout, data fetch, column
		/// settings, then customization and the tool rights.
		/// </summary>
		private void ServiceBankForm_Load(object sender, System.EventArgs e)
		{
			helpProvider.HelpNamespace = Util.BaseHelpUrl+global::A.W.A(136354);
			// The New tool needs a right level above 2, so a user at exactly level 2 can open the
			// list but cannot add.
			this.toolbarsManager.Tools[global::A.W.A(90893)].SharedProps.Visible = (AyaBizUtils.Right(global::A.W.A(136391)) > 2);
			Cursor.Current = Cursors.WaitCursor;
			// The form stays hidden until the end of Load, so the user never sees the grid half
			// laid out.
			this.Visible = false;
			this.Icon = global::A.B.BankedService16icon;

			// A level below 2 (for example 1) shows the message and closes the form before any
			// data is fetched.
			if(AyaBizUtils.Right(global::A.W.A(136391)) < 2)
			{
				DialogResult noRightsResult;
				noRightsResult = MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(7897)), Util._ControlText.GetLocalizedText(global::A.W.A(136428))));
				this.Close();
				return;
			}

			//Load grid
			grid.DataSource = ServiceBankList.GetEmptyList();

			// The empty list bound just before this gives the band its columns, so the saved
			// layout has columns to apply to.
			Util.FetchGridLayout(global::A.W.A(136455), "", grid);
			Util.PrepareGrid(grid);
			grid.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.True;

			//Load all records but manually load so there is only go to load and no need to load every 
			//	time filtering is done or sorting
			FillGrid(false); 

			//Spin through the columns and do any custom "by column" settings
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136478)].Style = ColumnStyle.Button;
			// This column is also kept out of the column selector opened on a right-click.
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136561)].Hidden = true;
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136608)].Format = global::A.W.A(37866);
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136669)].Format = global::A.W.A(37866);
			
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136744)].Format = global::A.W.A(38055);
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136803)].Format = global::A.W.A(38055);
			
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136876)].Format = global::A.W.A(37866);
			grid.DisplayLayout.Bands[0].Columns[global::A.W.A(136929)].Format = global::A.W.A(37866);

			foreach (UltraGridColumn column in grid.DisplayLayout.Bands[0].Columns)
			{
				// ActivateOnly lets a cell become ActiveCell and fire its button without being
				// edited, which the key handler depends on.
				column.CellActivation = Activation.ActivateOnly;
			}

			// Uses the same key that Closing uses when it saves the customization.
			Util.LoadFormCustomization(global::A.W.A(136455), this, this.toolbarsManager, false);

			// Right check on items requiring the 'Use' right to run

			//Report module adds report list item
			if(AyaBizUtils.Right(global::A.W.A(8012))< 2)
			{
				this.toolbarsManager.Tools[global::A.W.A(4691)].SharedProps.Visible = false;
			}
			else
			{
				this.toolbarsManager.Tools[global::A.W.A(4691)].SharedProps.Visible = true;
				// Fills the report list only when the report right allows the print menu to show.
				Util.ReportFillList(this.toolbarsManager.Tools[global::A.W.A(5176)], ServiceBankList.ReportKey, "");
			}

			this.toolbarsManager.Tools[global::A.W.A(90893)].SharedProps.Visible = (AyaBizUtils.Right(global::A.W.A(136391)) > 2);

			Util.LocalizeHelperInsertMenu(this.toolbarsManager, this);
			Util.Localize(this);
			Cursor.Current = Cursors.Default;
			this.Visible = true;
		}
		#endregion


		#region Closing
		private void ServiceBankForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// The grid layout and form customization are saved under the same key they are loaded
			// from in Load.
			Util.SaveGridLayout(global::A.W.A(136455), "", "", grid);
			Util.SaveFormCustomization(global::A.W.A(136455), this, this.toolbarsManager, false);
		}
		#endregion


		#region GridEvents - Sorting, filtering, rendering, customizations,right click
		private void grid_BeforeRowFilterDropDown(object sender, BeforeRowFilterDropDownEventArgs e)
		{
			Util.SetCustomFilters(e);
		}

		private void grid_BeforeSortChange(object sender, BeforeSortChangeEventArgs e)
		{
			//Cancel sort on any column but the left most one so the default row banding is left alone
			if (e.SortedColumns[0].Key != Util.GetLeftMostColumnInBand(grid.DisplayLayout.Bands[0]).Key)
			{
				// When the sort is cancelled the handler returns before BeginUpdate, so no
				// EndUpdate is needed.
				e.Cancel = true;
				return;
			}
			//Tell grid to stand still
			grid.BeginUpdate();
			// The BeginUpdate just before this is ended inside FillGrid once the new rows are
			// bound.
			FillGrid(true);
		}

		private void grid_BeforeRowFilterChanged(object sender, BeforeRowFilterChangedEventArgs e)
		{
			//Tell grid to stand still
			grid.BeginUpdate();
			//To make everything faster we show an empty list until the
			//	user is done filtering
			grid.DataSource = ServiceBankList.GetEmptyList();
		}

		private void grid_AfterRowFilterChanged(object sender, AfterRowFilterChangedEventArgs e)
		{
			FillGrid(false);
		}

		private void grid_AfterColPosChanged(object sender, Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs e)
		{
			// Only a move triggers a reload; other kinds of column position change are ignored.
			if (e.PosChanged == PosChanged.Moved)
			{
				grid.BeginUpdate();
				Util.HandleColPosChanged(grid);
				FillGrid(false);
			}
		}


		/// <summary>
		/// Fill the grid with data based upon the grids current sort and filter usage
		/// </summary>
		private void FillGrid(bool sortChanged)
		{
			Cursor.Current = Cursors.WaitCursor;
			// GetGridSortAndFilterXML sets this through ref, and SetGridFilteredStyle uses it to
			// mark the grid as filtered.
			bool tClauseApplied = false;
			// The list is scoped to mObjectType and mObjectID; if the properties were never set,
			// the enum default and Guid.Empty are passed.
			grid.DataSource = ServiceBankList.GetList( mObjectType,mObjectID,Util.GetGridSortAndFilterXML(grid.DisplayLayout.Bands[0],sortChanged,ref tClauseApplied));
			// The caption joins the localized title with the number of rows that pass the filter,
			// so 12 visible rows put 12 in the text.
			grid.Text = Util._ControlText.GetLocalizedText(global::A.W.A(136996)) + global::A.W.A(54417) + grid.Rows.FilteredInRowCount.ToString() + global::A.W.A(355);
			Util.SetGridFilteredStyle(grid, tClauseApplied);
			grid.EndUpdate();
			Cursor.Current = Cursors.Default;
		}

		private void grid_MouseDown(object sender, MouseEventArgs e)
		{

			// Records the element under the pointer for every mouse button, before the
			// right-button check.
			Obj_MouseDown = ((UltraGrid)grid).DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
			if (e.Button == System.Windows.Forms.MouseButtons.Right)
			{
				// A right-click on a name/value cell opens that object's context menu and skips
				// the band check that follows.
				GridNameValueCellItem clickedItem = Util.NameValueButtonRightClicked(grid, e);
				if (clickedItem != null)
				{
					Util.DisplayObjectContextMenu(clickedItem.RootObjectType, clickedItem.Value, this);
					return;
				}

				UltraGridBand band = Util.BandRightClicked(grid, e);
				if (band != null)
				{
					UtilGridColumnSelector columnSelector = new UtilGridColumnSelector();
					columnSelector.HideColumns.Add(global::A.W.A(136561), 0);
					columnSelector.BandToEdit = band;
					DialogResult dr = columnSelector.ShowDialog(this);
				}

			}
		}

		private void grid_ClickCellButton(object sender, CellEventArgs e)
		{
			OpenItem((GridNameValueCellItem)e.Cell.Value, e.Cell.Row.Index);
		}

		/// <summary>
		/// Catches keyup events for spacebar or return key hit.
		/// </summary>
		private void grid_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			//Check to see if the user hit the spacebar or return key, if so, open the item and mark as handled.
			if (e.KeyCode == System.Windows.Forms.Keys.Space || e.KeyCode == System.Windows.Forms.Keys.Return)
			{
				//Determine which cell is active
				UltraGridCell activeCell = grid.ActiveCell;
				if (activeCell != null)
				{
					// The value's full type name must match before the cast below, so other cells
					// ignore these keys.
					if (activeCell.Value.GetType().ToString() == global::A.W.A(116122))
					{
						e.Handled = true;
						OpenItem((GridNameValueCellItem)activeCell.Value, activeCell.Row.Index);
					}
				}
			}
		}


		private void OpenItem(GridNameValueCellItem item, int rowIndex)
		{
			// An empty item, an empty ID or the Nothing type returns without any message.
			if ((item == null) || (item.Value == System.Guid.Empty))
			{
				return;
			}

			if (item.RootObjectType == RootObjectTypes.Nothing)
			{
				return;
			}

			Workorder workorder = null;
			Guid tWiID = System.Guid.Empty;
			// Only labor and travel are handled; any other type leaves workorder null and reaches
			// the throw after the switch.
			switch (item.RootObjectType)
			{
				case RootObjectTypes.WorkorderItemLabor:
				{
					try
					{
						// Finds the workorder that owns the labor entry; on failure the inner
						// exception's message is shown when there is one.
						workorder = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemLabor, item.Value);
					}
					catch (Exception ex)
					{
						if (ex.InnerException != null)
						{
							DialogResult result = MessageBox.Show(ex.InnerException.Message);
						}
						else
						{
							DialogResult result = MessageBox.Show(ex.Message);
						}
						return;
					}
					// The break leaves only the inner loop, and the Empty check skips the
					// remaining items. A match in the second of three items stops the search
					// there.
					foreach (WorkorderItem workorderItem in workorder.WorkorderItems)
					{
						if (tWiID == System.Guid.Empty)
						{
							foreach (WorkorderItemLabor labor in workorderItem.Labors)
							{
								if (labor.ID == item.Value)
								{
									tWiID = workorderItem.ID;
									break;
								}
							}
						}
					}
					break;
				}
				case RootObjectTypes.WorkorderItemTravel:
				{
					try
					{
						workorder = Workorder.GetWorkorderByRelative(RootObjectTypes.WorkorderItemTravel, item.Value);
					}
					catch (Exception ex)
					{
						if (ex.InnerException != null)
						{
							DialogResult result = MessageBox.Show(ex.InnerException.Message);
						}
						else
						{
							DialogResult result = MessageBox.Show(ex.Message);
						}
						return;
					}
					foreach (WorkorderItem workorderItem in workorder.WorkorderItems)
					{
						if (tWiID == System.Guid.Empty)
						{
							foreach (WorkorderItemTravel travel in workorderItem.Travels)
							{
								if (travel.ID == item.Value)
								{
									tWiID = workorderItem.ID;
									break;
								}
							}
						}
					}
					break;
				}
			}//switch

			if (workorder == null)
			{
				// The message carries the object type and ID that could not be resolved.
				throw  new Exception(global::A.W.A(137041) + item.RootObjectType.ToString() + global::A.W.A(137168) + item.Value.ToString());
			}

			WorkorderForm workorderForm = Util.GetWorkorderForm(workorder.ID);
			// Only a form that holds no workorder yet gets the workorder and the GoTo targets; a
			// form that already holds one is just shown.
			if (workorderForm.WorkorderToEdit == null)
			{
				workorderForm.WorkorderToEdit = workorder;
				workorderForm.GoTo = item.RootObjectType;
				workorderForm.GoToWorkorderItemID = tWiID;
				workorderForm.GoToWorkorderItemSubItemID = item.Value;
			}
			workorderForm.Show();
		}
		#endregion


		#region Toolbar handling routines

		private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			string toolKey = e.Tool.Key;
			//Add new
			// 
			if (toolKey == global::A.W.A(90893))
			{
				ServiceBankAddRecord addRecordForm = new ServiceBankAddRecord();
				ServiceBank tToEdit = ServiceBank.NewItem();
				// A new record applies to the same object this list shows and has no source
				// object.
				tToEdit.AppliesToRootObjectType = mObjectType;
				tToEdit.AppliesToRootObjectID = mObjectID;
				tToEdit.SourceRootObjectType = RootObjectTypes.Nothing;
				tToEdit.SourceRootObjectID = System.Guid.Empty;
				addRecordForm.ServiceBankToEdit = tToEdit;
				DialogResult tDlgResult = addRecordForm.ShowDialog();
				if (tDlgResult == DialogResult.OK)
				{
					// The list reloads only when the dialog returns OK.
					FillGrid(false);//Reload list
				}
			}
			//Refresh 
			// 
			else if (toolKey == global::A.W.A(19583))
			{
				// FillGrid ends this update after rebinding.
				grid.BeginUpdate();
				FillGrid(false);//Reload list
			}
			//Report list 
			// 
			else if (toolKey == global::A.W.A(5176))
			{
				bool tResult = Util.ReportHandleToolClick(e.Tool, ServiceBankList.ReportKey, grid.DataSource);
				// The report list is refilled after each report run.
				Util.ReportFillList(this.toolbarsManager.Tools[global::A.W.A(5176)], ServiceBankList.ReportKey, "");
			}

		}
		#endregion


		#region Data Members
		/// <summary>
		/// Which object are we getting banks for
		/// </summary>
		public RootObjectTypes ObjectType { set { mObjectType = value; } }
		
		/// <summary>
		/// id of the object being examined
		/// </summary>
		public Guid ObjectID { set { mObjectID = value; } }
		#endregion

		#region Data Members

		//The item being examined
		private RootObjectTypes mObjectType;
		private Guid mObjectID;
		
		/// <summary>
		/// Holds the grid element under the pointer at the last mouse press.
		/// </summary>
		private UIElement Obj_MouseDown;
		#endregion	//Data Members


	}	//end class ServiceBankForm
} //end namespace GarroNex
