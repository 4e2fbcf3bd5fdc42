/*
 * Shows the customizable object types in a grid and opens a modal editor for one type's custom
 * fields. On Load the form restores its saved customization, binds the grid through LoadGrid,
 * turns the name column into buttons and hides the Key column. A button click reads that row's
 * Key, loads the fields, seeds ten defaults if there are none, opens the editor and rebinds. The
 * Refresh tool wraps LoadGrid in BeginUpdate/EndUpdate. Closing saves the customization under the
 * same "CustomizableObjectsForm" key used at Load.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.WinForm.Controls;
using GarroNex;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// Customizable objects viewer form
	/// </summary>
	public class CustomizableObjectsForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Grid bound to CustomizableObjectList; its hidden Key column supplies the object name
		/// passed to the editor.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid m_grid;
		/// <summary>
		/// Holds the single Refresh tool whose key is matched in ToolClick; it is passed to both
		/// load and save of the form customization.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager m_tbManager;
		/// <summary>
		/// Four dock areas host the toolbars; only the top one has height (26), which is why the
		/// grid starts at y 26.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _CustomizableObjectsForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _CustomizableObjectsForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _CustomizableObjectsForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _CustomizableObjectsForm_Toolbars_Dock_Area_Bottom;
		/// <summary>
		/// Its HelpNamespace is set in Load from the base help URL plus the form key.
		/// </summary>
		private System.Windows.Forms.HelpProvider m_helpProvider;
		/// <summary>
		/// Owns the toolbars manager, which is created with this container, so disposing it also
		/// disposes the manager.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Only builds the controls; data is bound later, in the Load handler.
		/// </summary>
		public CustomizableObjectsForm()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Components are disposed only on an explicit Dispose, not when called from a
			// finalizer.
			if( disposing )
				if (components != null)
					components.Dispose();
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
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("Toolbar1");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Refresh");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Refresh");
			Infragistics.Win.Appearance appearance209 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance210 = new Infragistics.Win.Appearance();
			this.m_grid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.m_tbManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.m_helpProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.m_grid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.m_tbManager)).BeginInit();
			this.SuspendLayout();
			// 
			// m_grid
			// 
			this.m_grid.Cursor = System.Windows.Forms.Cursors.Hand;
			this.m_grid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.m_grid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.m_grid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_grid.Location = new System.Drawing.Point(0, 26);
			this.m_grid.Name = "m_grid";
			this.m_grid.Size = new System.Drawing.Size(536, 499);
			this.m_grid.TabIndex = 1;
			this.m_grid.Text = "Editable Objects";
			this.m_grid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.m_grid_ClickCellButton);
			// 
			// m_tbManager
			// 
			this.m_tbManager.DesignerFlags = 1;
			this.m_tbManager.DockWithinContainer = this;
			this.m_tbManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.m_tbManager.MdiMergeable = false;
			this.m_tbManager.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
			buttonTool1});
			ultraToolbar1.Text = "Toolbar1";
			this.m_tbManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
			ultraToolbar1});
			this.m_tbManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.m_tbManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.m_tbManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			appearance209.Image = global::GarroNex.Properties.Resources.Refresh32;
			buttonTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance209;
			appearance210.Image = global::GarroNex.Properties.Resources.Refresh16;
			buttonTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance210;
			buttonTool2.SharedPropsInternal.Caption = "Refresh";
			buttonTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			this.m_tbManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
			buttonTool2});
			this.m_tbManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.m_tbManager_ToolClick);
			// 
			// _CustomizableObjectsForm_Toolbars_Dock_Area_Left
			// 
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 26);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.Name = "_CustomizableObjectsForm_Toolbars_Dock_Area_Left";
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 499);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.m_tbManager;
			// 
			// _CustomizableObjectsForm_Toolbars_Dock_Area_Bottom
			// 
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 525);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.Name = "_CustomizableObjectsForm_Toolbars_Dock_Area_Bottom";
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(536, 0);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.m_tbManager;
			// 
			// _CustomizableObjectsForm_Toolbars_Dock_Area_Top
			// 
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.Name = "_CustomizableObjectsForm_Toolbars_Dock_Area_Top";
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(536, 26);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.m_tbManager;
			// 
			// _CustomizableObjectsForm_Toolbars_Dock_Area_Right
			// 
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(536, 26);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.Name = "_CustomizableObjectsForm_Toolbars_Dock_Area_Right";
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 499);
			this._CustomizableObjectsForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.m_tbManager;
			// 
			// CustomizableObjectsForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(536, 525);
			this.ControlBox = false;
			this.Controls.Add(this.m_grid);
			this.Controls.Add(this._CustomizableObjectsForm_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._CustomizableObjectsForm_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._CustomizableObjectsForm_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._CustomizableObjectsForm_Toolbars_Dock_Area_Top);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.m_helpProvider.SetHelpKeyword(this, "");
			this.m_helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = "CustomizableObjectsForm";
			this.m_helpProvider.SetShowHelp(this, true);
			this.Text = "CustomizableObjectsForm";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CustomizableObjectsForm_OnClosing);
			this.Load += new System.EventHandler(this.CustomizableObjectsForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.m_grid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.m_tbManager)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Events

		///<summary>Form_Load event handler</summary>
		private void CustomizableObjectsForm_Load(object sender, System.EventArgs e)
		{// Configure the help
			// Help must be configured before the saved layout is loaded so the same form key is
			// used for both.
			m_helpProvider.HelpNamespace = Util.BaseHelpUrl + "CustomizableObjectsForm";

			// Load previously saved column customizations
			Util.LoadFormCustomization( "CustomizableObjectsForm",
				this,
				m_tbManager,
				true );
			// Grid config
			m_grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
			m_grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;

			// Localizes the form before binding; grid column headers are localized separately
			// after binding, by LocalizeGrid.
			Util.Localize(this);
			LoadGrid(false);

			// Change the column as fields
			m_grid.DisplayLayout.Bands[0].Columns["LT_ObjectCustomField_Label_ObjectName"].Style = ColumnStyle.Button;
			// Must run after LoadGrid, because the name and Key columns exist only once the
			// grid is bound.
			m_grid.DisplayLayout.Bands[0].Columns["Key"].Hidden = true;

			// Localize
			Util.LocalizeGrid(m_grid);

			// Style
			Util.GridStyler(m_grid);
		}

		///<summary>Loads the grid with the appropriate data</summary>
		private void LoadGrid(bool maintainGridState) 
		{
			// The wait cursor covers the fetch and bind and is reset at the end of the method.
			Cursor.Current = Cursors.WaitCursor;
			// Rebinding replaces the whole list, so sorting or selection state is not kept; the
			// maintainGridState argument is never read.
			m_grid.DataSource = CustomizableObjectList.GetList();
			// The count is taken after binding, so it reflects rows that pass any grid filter.
			m_grid.Text = "Customizable objects (" + m_grid.Rows.FilteredInRowCount.ToString() + ")";
			// Pairs with BeginUpdate in the Refresh handler; on first load and after the editor
			// closes no BeginUpdate precedes it.
			m_grid.EndUpdate();
			Cursor.Current = Cursors.Default;

		}

		///<summary>Localized toolbar manager of this form</summary>
		public Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ToolBar
		{
			// Has a side effect: every read re-localizes the manager's tools.
			get
			{
				// Localization runs on every read, so callers always get current captions.
				Util.Localize(m_tbManager);
				return m_tbManager;
			}
		}

		///<summary>m_tbManager_ToolClick event handler</summary>
		private void m_tbManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// Tools with other keys fall through and do nothing.
			switch (e.Tool.Key)
			{
				// The key must match the ButtonTool key set in InitializeComponent.
				case "Refresh":
					// Suspends grid painting so the rebind in LoadGrid draws once, when its
					// EndUpdate runs.
					m_grid.BeginUpdate();
					LoadGrid(false);
					break;
			}
		}

		///<summary>m_grid_ClickCellButton event handler</summary>
		private void m_grid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			// Edit clicked
			string objectName = e.Cell.Row.Cells["Key"].Value.ToString();

			// Load values
			ObjectCustomFields objectCustomFields = ObjectCustomFields.GetItems(objectName);
			// A type with no saved fields gets ten default entries before the editor opens, so the
			// editor never starts with an empty list. The seeding runs only when the count is
			// zero, so existing fields are never duplicated.
			if (objectCustomFields.Count == 0) 
			{
				// Each entry pairs the object name with a key numbered 01 to 10. For example, a
				// type with no fields has a count of 10 when the editor opens.
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_01");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_02");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_03");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_04");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_05");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_06");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_07");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_08");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_09");
				objectCustomFields.Add(objectName, "CustomizableObjectsForm_cf_10");
			}

			// Make the popup
			CustomizableObjectInfoForm dialog = new CustomizableObjectInfoForm();
			// The editor receives the same collection, including any defaults just added.
			dialog.ObjectCustomFieldsToEdit = objectCustomFields;
			// The name is also passed on its own, and the grid reloads after the dialog closes
			// whatever its result, so edits show without pressing Refresh.
			dialog.ObjectName = objectName;

			// Show popup
			DialogResult result = dialog.ShowDialog();

			// Refresh
			LoadGrid(false);
		}

		///<summary>Form OnClosing event handler</summary>
		private void CustomizableObjectsForm_OnClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Save the form
			Util.SaveFormCustomization(
				"CustomizableObjectsForm",
				this,
				m_tbManager,
				true );
		}
		#endregion
	}
}
