/*
 * Shows the rate list in an editable Infragistics grid bound to a Rates business collection. On
 * Load it checks the user's rights level for rates, fetches the collection, reselects a previously
 * chosen record by ID, builds the columns and drop-down value lists, and sets toolbar access by
 * that rights level. The toolbar opens a generic list editor for unit charge descriptions or
 * client groups and rebuilds the value lists when that editor reports changes, and the report tool
 * runs reports on the grid's data. On Closing it commits pending cell edits, saves a dirty, valid
 * collection, and stores the grid layout and form customization.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinToolbars;
using CSLA;
using GARRATO.GarroNex.BLL;
namespace GarroNex
{
	public class RatesForm : System.Windows.Forms.Form
	{
		#region Windows Form Designer generated code
		private Infragistics.Win.UltraWinGrid.UltraGrid grid;

		/// <summary>
		/// Bound to the grid in Load and saved in Closing.
		/// </summary>
		private Rates bizCollection;
		/// <summary>
		/// Becomes true only after a successful Save in Closing; callers read it through
		/// ChangesMade.
		/// </summary>
		private bool _madeChanges = false;
		/// <summary>
		/// Guid.Empty means there is nothing to reselect. It is read only in Load, so
		/// SelectedRecordID must be set before the form loads.
		/// </summary>
		private Guid _selectedRecordID = Guid.Empty;

		/// <summary>
		/// Shared by grid_MouseEnterElement to show broken-rule messages for the cell under the
		/// mouse.
		/// </summary>
		private System.Windows.Forms.ToolTip theTooltip = new System.Windows.Forms.ToolTip();


		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Toolbar");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Toolbar.Popup.Caption");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UnitCharges");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ClientGroups");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UnitCharges");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("ClientGroups");
			Infragistics.Win.UltraWinToolbars.ListTool listTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("toolReports");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Toolbar.Popup.Caption");
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ListTool listTool2 = new Infragistics.Win.UltraWinToolbars.ListTool("toolReports");
			this.grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.utmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.leftDockPanel = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.rightDockPanel = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.topDockPanel = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.bottomDockPanel = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._helptipProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize) (this.grid)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.utmMain)).BeginInit();
			this.SuspendLayout();
			// 
			// grid
			// 
			this.grid.Cursor = System.Windows.Forms.Cursors.Hand;
			this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grid.Location = new System.Drawing.Point(0, 26);
			this.grid.Name = "grid";
			this.grid.Size = new System.Drawing.Size(520, 339);
			this.grid.TabIndex = 0;
			this.grid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grid_InitializeRow);
			this.grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grid_ClickCellButton);
			this.grid.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.grid_MouseEnterElement);
			// 
			// utmMain
			// 
			this.utmMain.DesignerFlags = 1;
			this.utmMain.DockWithinContainer = this;
			this.utmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.utmMain.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool1,
            buttonTool1,
            buttonTool2});
			ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Text = "Toolbar";
			this.utmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
			this.utmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			buttonTool3.SharedProps.Caption = "UnitCharges";
			buttonTool3.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			buttonTool4.SharedProps.Caption = "ClientGroups";
			buttonTool4.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			listTool1.DisplayCheckmark = false;
			appearance1.Image = Properties.Resources.Print32;
			popupMenuTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
			appearance2.Image = Properties.Resources.Print16;
			popupMenuTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
			popupMenuTool2.SharedPropsInternal.Caption = "Toolbar.Popup.Caption";
			popupMenuTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.DefaultForToolType;
			popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listTool2});
			this.utmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool3,
            buttonTool4,
            listTool1,
            popupMenuTool2});
			this.utmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.utmMain_ToolClick);
			// 
			// leftDockPanel
			// 
			this.leftDockPanel.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.leftDockPanel.BackColor = System.Drawing.SystemColors.Control;
			this.leftDockPanel.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.leftDockPanel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.leftDockPanel.Location = new System.Drawing.Point(0, 26);
			this.leftDockPanel.Name = "leftDockPanel";
			this.leftDockPanel.Size = new System.Drawing.Size(0, 339);
			this.leftDockPanel.ToolbarsManager = this.utmMain;
			// 
			// rightDockPanel
			// 
			this.rightDockPanel.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.rightDockPanel.BackColor = System.Drawing.SystemColors.Control;
			this.rightDockPanel.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.rightDockPanel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.rightDockPanel.Location = new System.Drawing.Point(520, 26);
			this.rightDockPanel.Name = "rightDockPanel";
			this.rightDockPanel.Size = new System.Drawing.Size(0, 339);
			this.rightDockPanel.ToolbarsManager = this.utmMain;
			// 
			// topDockPanel
			// 
			this.topDockPanel.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.topDockPanel.BackColor = System.Drawing.SystemColors.Control;
			this.topDockPanel.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.topDockPanel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.topDockPanel.Location = new System.Drawing.Point(0, 0);
			this.topDockPanel.Name = "topDockPanel";
			this.topDockPanel.Size = new System.Drawing.Size(520, 26);
			this.topDockPanel.ToolbarsManager = this.utmMain;
			// 
			// bottomDockPanel
			// 
			this.bottomDockPanel.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.bottomDockPanel.BackColor = System.Drawing.SystemColors.Control;
			this.bottomDockPanel.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.bottomDockPanel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.bottomDockPanel.Location = new System.Drawing.Point(0, 365);
			this.bottomDockPanel.Name = "bottomDockPanel";
			this.bottomDockPanel.Size = new System.Drawing.Size(520, 0);
			this.bottomDockPanel.ToolbarsManager = this.utmMain;
			// 
			// RatesForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(520, 365);
			this.Controls.Add(this.grid);
			this.Controls.Add(this.leftDockPanel);
			this.Controls.Add(this.rightDockPanel);
			this.Controls.Add(this.bottomDockPanel);
			this.Controls.Add(this.topDockPanel);
			this._helptipProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = "RatesForm";
			this._helptipProvider.SetShowHelp(this, true);
			this.ShowInTaskbar = false;
			this.Text = "RatesForm";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.RatesForm_Closing);
			this.Load += new System.EventHandler(this.RatesForm_Load);
			((System.ComponentModel.ISupportInitialize) (this.grid)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.utmMain)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea leftDockPanel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea rightDockPanel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea topDockPanel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea bottomDockPanel;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmMain;
		private System.Windows.Forms.HelpProvider _helptipProvider;
		/// <summary>
		/// Holds utmMain, so disposing this container also releases the toolbar manager.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public RatesForm()
		{
			InitializeComponent();
		}
		/// <summary>
		/// The components container is disposed only when disposing is true, which is an explicit
		/// Dispose rather than finalization.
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
			base.Dispose( disposing );
		}

		private void RatesForm_Load(object sender, System.EventArgs e)
		{
			_helptipProvider.HelpNamespace = Util.BaseHelpUrl + "frmrates.htm";
			this.Icon = Properties.Resources.Rates16icon;

			// Load Form and Data - set customizations
			if (AyaBizUtils.Right(RootObjectTypes.Rate) < 2)
			{
				MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("NotAuthorized"), Util._ControlText.GetLocalizedText("froog_rate_list_name_singular")));
				// Close during Load leaves bizCollection null, which Closing checks before
				// touching the collection.
				Close();
				return;
			}
			grid.Text = "";
			this.Text = Util._ControlText.GetLocalizedText("froog_rate_list_name");
			// The grid must be bound before Grid_PreLocalize, which looks up band columns such as
			// Charge, Cost and RateType.
			bizCollection = Rates.GetItems(true);
			grid.DataSource = bizCollection;

			//restore selection of the previously selected record
			if (_selectedRecordID != Guid.Empty && grid.DisplayLayout.Bands[0].Columns.Exists("ID"))
			{
				// Selects each row whose ID matches; if no row matches, nothing is selected. The
				// Exists check keeps the Guid cast from running against a missing column.
				foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in grid.Rows)
				{
					if ((Guid) row.Cells["ID"].Value == _selectedRecordID)
						row.Selected = true;
				}
			}

			Grid_PreLocalize();
			// With OnUpdate, cell edits reach the collection only when UpdateData is called, which
			// Closing does before checking IsDirty.
			grid.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate;

			Util.LoadFormCustomization("FormRates", this, utmMain, false);
			Util.Localize(utmMain);
			if(AyaBizUtils.Right(RootObjectTypes.Rate) < 2)
				utmMain.Tools["Toolbar.Popup.Caption"].SharedProps.Visible = false;
			else
			{
				utmMain.Tools["Toolbar.Popup.Caption"].SharedProps.Visible = true;
				// Loads the reports registered under the Rates report key into the report list
				// tool.
				Util.ReportFillList(utmMain.Tools["toolReports"], GARRATO.GarroNex.BLL.Rates.ReportKey, "");
			}
			//
			//  Button security
			//
			Util.SetAccess((AyaBizUtils.Right(RootObjectTypes.Rate) < 3), this, (AyaBizUtils.Right(RootObjectTypes.Rate) < 4));
			// The rights level drives the rest of this method. With level 3, SetAccess receives
			// false and then true, and the delete button is removed. Only a level above 3 adds the
			// delete column.
			if(AyaBizUtils.Lite)
				this.utmMain.Tools["ClientGroups"].SharedProps.Visible = false;
			//delete button
			if(AyaBizUtils.Right(RootObjectTypes.Rate) > 3)
				Util.GridAddDeleteButton(grid);
			else
				Util.GridRemoveDeleteButton(grid);

		}

		private void RatesForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (bizCollection == null)
				return;
			// Without this, an edit still open in the active cell would not be in the collection,
			// and IsDirty could miss it.
			grid.UpdateData();  //commit any changes in cells to data model

			if (bizCollection.IsDirty)      
			{
				// If the collection is invalid it is not saved. A Yes answer lets the form close
				// and discard the edits, and any other answer cancels the close.
				if (!bizCollection.IsValid)
				{                
					DialogResult dr = Util.PromptForBrokenRulesCancelSave();                
					if (dr != DialogResult.Yes)
					{
						e.Cancel = true;         
						return;        
					}
				}
				else
				{
					// ChangesMade is set only after Save succeeds; a failed Save is reported and
					// the close goes on only if the user then agrees to discard the edits.
					try
					{
						bizCollection.Save();
						_madeChanges = true;
					}
					catch (Exception ex)
					{
						Util.ReportSQLError(ex);
						if (Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
						{
							e.Cancel = true;
							return;
						}
					}
				}
			}
			// Layout and customization are saved whenever the close goes ahead, including when
			// there was nothing to save.
			Util.SaveGridLayout("FormRates", "", "", grid);
			Util.SaveFormCustomization("FormRates", this, utmMain, false);
		}

		private void Grid_PreLocalize()
		{

			// FetchGridLayout runs before the value lists, localization and currency formats, so
			// the assignments made later in this method override the fetched layout.
			grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
			grid.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
			Util.GridPreLocalize("Rate", grid.DisplayLayout.Bands[0]);
			Util.GridHideEditableBizObjectInternalFields(grid);
			Util.FetchGridLayout("FormRates", "", grid);
			Grid_SetupValueLists();

			Util.LocalizeGrid(grid);

			grid.DisplayLayout.Bands[0].Columns["Charge"].Format = "c";
			grid.DisplayLayout.Bands[0].Columns["Charge"].CellAppearance.TextHAlign = HAlign.Right;
			grid.DisplayLayout.Bands[0].Columns["Cost"].Format = "c";
			grid.DisplayLayout.Bands[0].Columns["Cost"].CellAppearance.TextHAlign = HAlign.Right;
		}


		private void Grid_SetupValueLists()			
		{
			// Clearing first lets this method run again after a list editor reports changes,
			// without adding a value list under an existing key.
			grid.DisplayLayout.ValueLists.Clear();
			ValueList valueList;

			//UNIT COST CHARGE DESCRIPTION
			valueList = grid.DisplayLayout.ValueLists.Add("UnitChargeDescriptionList");
			GenericNVList localizedDescriptions = GenericNVList.GetList(UtilCoreLookupDataEngine.LookupNames.UnitChargeDescriptionsNameValue, "aID", "aName", true, false, false);
			// The Guid.Empty entry shows NoSelectionString for rows that have no description
			// chosen.
			valueList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString); 
			for (int i = 0; i < localizedDescriptions.Count; i++)
			{
				// Each entry's key is parsed as a Guid from its string form. A key that is not a
				// Guid string would throw a FormatException here.
				valueList.ValueListItems.Add(new Guid(((DictionaryEntry)localizedDescriptions.BindableList[i]).Key.ToString()), ((DictionaryEntry)localizedDescriptions.BindableList[i]).Value.ToString());
			}
			grid.DisplayLayout.Bands[0].Columns["RateUnitChargeDescriptionID"].ValueList =
				grid.DisplayLayout.ValueLists["UnitChargeDescriptionList"];
			grid.DisplayLayout.Bands[0].Columns["RateUnitChargeDescriptionID"].Style =
				ColumnStyle.DropDownValidate;
			grid.DisplayLayout.Bands[0].Columns["RateUnitChargeDescriptionID"].AutoCompleteMode =
				Infragistics.Win.AutoCompleteMode.SuggestAppend;

			//Unit cost
			valueList = grid.DisplayLayout.ValueLists.Add("UnitCostList");
			localizedDescriptions = GenericNVList.GetList(UtilCoreLookupDataEngine.LookupNames.UnitCostDescriptionsNameValue, "aID", "aName", true, false, false);
			valueList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString); 
			for (int i = 0; i < localizedDescriptions.Count; i++)
			{
				valueList.ValueListItems.Add(new Guid(((DictionaryEntry)localizedDescriptions.BindableList[i]).Key.ToString()), ((DictionaryEntry)localizedDescriptions.BindableList[i]).Value.ToString());
			}

			//Rate type
			valueList = grid.DisplayLayout.ValueLists.Add("RateTypeList");
			// The value 0 stands for no rate type and is shown as NoSelectionString.
			valueList.ValueListItems.Add(0, Util.NoSelectionString); 
			valueList.ValueListItems.Add(RateTypes.Service, Util._ControlText.GetLocalizedText("RateType.Regular"));  
			valueList.ValueListItems.Add(RateTypes.Travel, Util._ControlText.GetLocalizedText("RateType.Overtime")); 
			grid.DisplayLayout.Bands[0].Columns["RateType"].ValueList =
				grid.DisplayLayout.ValueLists["RateTypeList"];
			grid.DisplayLayout.Bands[0].Columns["RateType"].Style =
				ColumnStyle.DropDownValidate;
			grid.DisplayLayout.Bands[0].Columns["RateType"].AutoCompleteMode =
				Infragistics.Win.AutoCompleteMode.SuggestAppend;

			//CLIENT GROUPS
			valueList = grid.DisplayLayout.ValueLists.Add("ClientGroupsList");
			// Unlike the other lists, this one has no empty entry, and its items are sorted
			// ascending for display.
			localizedDescriptions = GenericNVList.GetList(UtilCoreLookupDataEngine.LookupNames.ClientGroupsGrouped, "aID", "aName", true, true, false);
			for (int i = 0; i < localizedDescriptions.Count; i++)
			{
				valueList.ValueListItems.Add(new Guid(((DictionaryEntry)localizedDescriptions.BindableList[i]).Key.ToString()), ((DictionaryEntry)localizedDescriptions.BindableList[i]).Value.ToString());
			}
			valueList.SortStyle =
				ValueListSortStyle.Ascending;

			grid.DisplayLayout.Bands[0].Columns["ClientGroupID"].ValueList =
				grid.DisplayLayout.ValueLists["ClientGroupsList"];
			grid.DisplayLayout.Bands[0].Columns["ClientGroupID"].Style =
				ColumnStyle.DropDownValidate;
			grid.DisplayLayout.Bands[0].Columns["ClientGroupID"].AutoCompleteMode =
				Infragistics.Win.AutoCompleteMode.SuggestAppend;

			// The column is unhidden first so that a rerun in the full edition shows it again. In
			// the Lite edition the client group, rate type and account number columns are hidden.
			grid.DisplayLayout.Bands[0].Columns["ClientGroupID"].Hidden = false;
			if (AyaBizUtils.Lite)
			{
				grid.DisplayLayout.Bands[0].Columns["ClientGroupID"].Hidden = true;
				grid.DisplayLayout.Bands[0].Columns["RateType"].Hidden = true;
				grid.DisplayLayout.Bands[0].Columns["RateType"].Hidden = true;
				grid.DisplayLayout.Bands[0].Columns["AccountNumber"].Hidden = true;
			}
		}


		/// <summary>
		/// Both list editors are modal. Value lists are rebuilt only when the editor reports
		/// ChangesMade, so the drop-downs pick up added or renamed entries.
		/// </summary>
		private void utmMain_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			switch(e.Tool.Key)
			{

				case "UnitCharges":
				{
					GenericListForm frm = new GenericListForm();
					RateUnitChargeDescriptions unitChargeDescriptions = RateUnitChargeDescriptions.GetItems();						
					frm.GridDataSource = unitChargeDescriptions;
					DialogResult rslt = frm.ShowDialog();
					if (frm.ChangesMade)
					{
						Grid_SetupValueLists();
					}						
				}

					break;

				case "ClientGroups":
				{
					GenericListForm frm = new GenericListForm();
					ClientGroups clientGroups = ClientGroups.GetItems();						
					frm.GridDataSource = clientGroups;
					frm.ShowDialog();
					if (frm.ChangesMade)
					{
						Grid_SetupValueLists();
					}						
				}

					break;

				case "toolReports":
					// The report list is refilled after a report is handled.
					Util.ReportHandleToolClick(e.Tool, GARRATO.GarroNex.BLL.Rates.ReportKey, grid.DataSource);
					Util.ReportFillList(utmMain.Tools["toolReports"], GARRATO.GarroNex.BLL.Rates.ReportKey, "");
					break;
			}
		}

		public bool ChangesMade
		{
			get { return _madeChanges; }
		}
		/// <summary>
		/// A null value is ignored and keeps the previous ID. A non-Guid value throws an
		/// InvalidCastException when it is unboxed.
		/// </summary>
		public object SelectedRecordID
		{
			get { return _selectedRecordID; }
			set
			{
				if (value != null)
					_selectedRecordID = (Guid)value;
			}
		}

		#region Grid Events
		private void grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			Util.GridShowBrokenRulesErrorIcons(e);
		}

		private void grid_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e, theTooltip);
		}

		/// <summary>
		/// Acts only on the delete button column and removes the grid's active row. The removal is
		/// saved only by Closing.
		/// </summary>
		private void grid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			if (e.Cell.Column.Key != "delete")
				return;
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			bool result = grid.DisplayLayout.ActiveRow.Delete();
		}

		#endregion
	}
}
