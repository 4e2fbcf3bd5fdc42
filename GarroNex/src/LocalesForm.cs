/*
 * Shows the locale list in a grid and lets the user open a locale's texts for editing, create a
 * locale by copying an existing one, import texts from an XML file, or reload the list. OnLoad
 * restores the saved layout and sets which toolbar buttons are visible from the user's right on
 * localized text. It then binds the list, and only after that styles the Locale column as an edit
 * button. Every path that changes data ends by calling RefreshData, which rebinds the grid and
 * updates the row count in its caption. OnClosing writes the layout back under the same key that
 * OnLoad read it from.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Resources = GarroNex.Properties.Resources;
using Infragistics.Win.UltraWinToolbars;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <summary>
	/// Has no border and no control box; the ToolBar property hands its toolbar manager out to a
	/// caller.
	/// </summary>
	public class LocalesForm : System.Windows.Forms.Form
	{
		private Infragistics.Win.UltraWinGrid.UltraGrid ultraGrid;
		/// <summary>
		/// Owns the New, Import and Refresh buttons, whose keys are the strings that OnToolbarClick
		/// switches on and OnLoad looks up.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UltraToolbarsDockArea_Bottom;
		/// <summary>
		/// The same dialog is reused for every import, and its filter is reset on each Import
		/// click.
		/// </summary>
		private System.Windows.Forms.OpenFileDialog XMLOpenFileDialog;
		private System.Windows.Forms.HelpProvider helpProvider;
		private System.ComponentModel.IContainer components;

		public LocalesForm()
		{
			InitializeComponent();
		}
		protected override void Dispose(bool disposing)
		{
            //Microsoft suggested code cleanup
            if (disposing && components != null) { components.Dispose(); }
            base.Dispose(disposing);			
		}
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar mainToolBar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ToolBarMain");
			Infragistics.Win.UltraWinToolbars.ButtonTool refreshButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonRefresh");
			Infragistics.Win.UltraWinToolbars.ButtonTool newButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonNew");
			Infragistics.Win.UltraWinToolbars.ButtonTool importButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonImport");
			Infragistics.Win.UltraWinToolbars.ButtonTool refreshTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonRefresh");
			Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool newTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonNew");
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool importTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("ButtonImport");
			this.ultraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._UltraToolbarsDockArea_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._UltraToolbarsDockArea_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._UltraToolbarsDockArea_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._UltraToolbarsDockArea_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.XMLOpenFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.helpProvider = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.ultraGrid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// ultraGrid
			// 
			this.ultraGrid.Cursor = System.Windows.Forms.Cursors.Hand;
			this.ultraGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.ultraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.ultraGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ultraGrid.Location = new System.Drawing.Point(0, 26);
			this.ultraGrid.Name = "ultraGrid";
			this.ultraGrid.Size = new System.Drawing.Size(536, 499);
			this.ultraGrid.TabIndex = 1;
			this.ultraGrid.Text = "ultraGrid";
			this.ultraGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnEditObject);
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.toolbarsManager.MdiMergeable = false;
			this.toolbarsManager.ShowFullMenusDelay = 500;
			mainToolBar.DockedColumn = 0;
			mainToolBar.DockedRow = 0;
			mainToolBar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                        newButton,importButton,refreshButton});
			mainToolBar.Text = "ToolBarMain";
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
                                                                                                            mainToolBar});
			this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			appearance.Image = Resources.Refresh32;
			refreshTool.SharedProps.AppearancesLarge.Appearance = appearance;
			appearance2.Image = Resources.Refresh16;
			refreshTool.SharedProps.AppearancesSmall.Appearance = appearance2;
			refreshTool.SharedProps.Caption = "ButtonRefresh";
			refreshTool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			appearance3.Image = Resources.New32;
			newTool.SharedProps.AppearancesLarge.Appearance = appearance3;
			appearance4.Image = Resources.New16;
			newTool.SharedProps.AppearancesSmall.Appearance = appearance4;
			newTool.SharedProps.Caption = "ButtonNew";
			newTool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
			importTool.SharedProps.Caption = "ButtonImport";
			importTool.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
                                                                                                     refreshTool,newTool,importTool});
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolbarClick);
			// 
			// _UltraToolbarsDockArea_Left
			// 
			this._UltraToolbarsDockArea_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._UltraToolbarsDockArea_Left.BackColor = System.Drawing.SystemColors.Control;
			this._UltraToolbarsDockArea_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._UltraToolbarsDockArea_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._UltraToolbarsDockArea_Left.Location = new System.Drawing.Point(0, 26);
			this._UltraToolbarsDockArea_Left.Name = "_UltraToolbarsDockArea_Left";
			this._UltraToolbarsDockArea_Left.Size = new System.Drawing.Size(0, 499);
			this._UltraToolbarsDockArea_Left.ToolbarsManager = this.toolbarsManager;
			// 
			// _UltraToolbarsDockArea_Right
			// 
			this._UltraToolbarsDockArea_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._UltraToolbarsDockArea_Right.BackColor = System.Drawing.SystemColors.Control;
			this._UltraToolbarsDockArea_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._UltraToolbarsDockArea_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._UltraToolbarsDockArea_Right.Location = new System.Drawing.Point(536, 26);
			this._UltraToolbarsDockArea_Right.Name = "_UltraToolbarsDockArea_Right";
			this._UltraToolbarsDockArea_Right.Size = new System.Drawing.Size(0, 499);
			this._UltraToolbarsDockArea_Right.ToolbarsManager = this.toolbarsManager;
			// 
			// _UltraToolbarsDockArea_Top
			// 
			this._UltraToolbarsDockArea_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._UltraToolbarsDockArea_Top.BackColor = System.Drawing.SystemColors.Control;
			this._UltraToolbarsDockArea_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._UltraToolbarsDockArea_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._UltraToolbarsDockArea_Top.Location = new System.Drawing.Point(0, 0);
			this._UltraToolbarsDockArea_Top.Name = "_UltraToolbarsDockArea_Top";
			this._UltraToolbarsDockArea_Top.Size = new System.Drawing.Size(536, 26);
			this._UltraToolbarsDockArea_Top.ToolbarsManager = this.toolbarsManager;
			// 
			// _UltraToolbarsDockArea_Bottom
			// 
			this._UltraToolbarsDockArea_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._UltraToolbarsDockArea_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._UltraToolbarsDockArea_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._UltraToolbarsDockArea_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._UltraToolbarsDockArea_Bottom.Location = new System.Drawing.Point(0, 525);
			this._UltraToolbarsDockArea_Bottom.Name = "_UltraToolbarsDockArea_Bottom";
			this._UltraToolbarsDockArea_Bottom.Size = new System.Drawing.Size(536, 0);
			this._UltraToolbarsDockArea_Bottom.ToolbarsManager = this.toolbarsManager;
			// 
			// LocalesForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(536, 525);
			this.ControlBox = false;
			this.Controls.Add(this.ultraGrid);
			this.Controls.Add(this._UltraToolbarsDockArea_Left);
			this.Controls.Add(this._UltraToolbarsDockArea_Right);
			this.Controls.Add(this._UltraToolbarsDockArea_Bottom);
			this.Controls.Add(this._UltraToolbarsDockArea_Top);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.helpProvider.SetHelpKeyword(this, "");
			this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.Name = "LocalesForm";
			this.helpProvider.SetShowHelp(this, true);
			this.Text = "LocalesForm";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OnClosing);
			this.Load += new System.EventHandler(this.OnLoad);
			((System.ComponentModel.ISupportInitialize)(this.ultraGrid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.ResumeLayout(false);
		}
		private void OnLoad(object sender, System.EventArgs e)
		{
            // Points F1 help at the locales topic of the help pages under the base help address.
            helpProvider.HelpNamespace = Util.BaseHelpUrl + "/GarroNex_Back_End_Features.htm#Locales/Languages";
            // Applies the layout that OnClosing saved for this form.
            Util.LoadFormCustomization("LocalesForm", this, toolbarsManager, true);
			((ToolsCollectionBase)this.toolbarsManager.Tools)["ButtonNew"].SharedProps.Visible = GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.LocalizedText") > 2;
			ultraGrid.DisplayLayout.CaptionAppearance.TextHAlign = HAlign.Left;
			this.ultraGrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
			// Localizes the form's captions before the data is bound, so the Locale header is set
			// separately afterwards.
			Util.Localize(this);
			// RefreshData must run before the Locale column is styled below, because that column
			// exists only once the locale list is bound to the grid.
			RefreshData(false);
			//Special button
            ultraGrid.DisplayLayout.Bands[0].Columns["Locale"].Style = ColumnStyle.Button;
            // The header shows the button's action rather than the column's name.
            ultraGrid.DisplayLayout.Bands[0].Columns["Locale"].Header.Caption = Util._ControlText.GetLocalizedText("Edit");
            ((ToolsCollectionBase)this.toolbarsManager.Tools)["ButtonImport"].SharedProps.Visible = GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.LocalizedText") > 2;
			// Styling runs last, once the columns and captions exist.
			Util.GridStyler(this.ultraGrid);
		}
		/// <summary>
		/// Rebinds the grid to a freshly fetched locale list and shows the wait cursor while it
		/// does so.
		/// </summary>
		private void RefreshData(bool RefreshFromCache)
		{
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
			ultraGrid.DataSource = GARRATO.GarroNex.BLL.LocaleList.GetList();
			// The caption counts only rows that pass the grid filter, for example "Locales  (5 )".
			this.ultraGrid.Text = Util._ControlText.GetLocalizedText("Locales") + "  (" + this.ultraGrid.Rows.FilteredInRowCount.ToString() + " )";
			this.ultraGrid.EndUpdate();
			System.Windows.Forms.Cursor.Current = Cursors.Default;
		}
		/// <summary>
		/// Gives a caller the form's toolbar manager.
		/// </summary>
		public UltraToolbarsManager ToolBar
		{
			get
			{
				// The toolbar is localized again on every read of this property.
				Util.Localize(toolbarsManager);
				return this.toolbarsManager;
			}
		}
		/// <summary>
		/// Handles the three toolbar buttons by their key; any other key does nothing.
		/// </summary>
		private void OnToolbarClick(object sender, ToolClickEventArgs e)
		{
			//-- process Locale form toolbar
            switch (e.Tool.Key)
			{
                case "ButtonNew":
					LocaleNewSelector newForm = new LocaleNewSelector();
					// Nothing is copied if the dialog is cancelled or if either the new or the
					// source locale name is empty.
					if (newForm.ShowDialog() != DialogResult.OK || newForm.NewLocale == "" || newForm.SelectedLocale == "")
						return;
                    	System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
					// The copy must finish before GetItemsForLocale, because the editor is loaded
					// by the new locale's name.
					GARRATO.GarroNex.BLL.LocalizedTexts.CopyLocale(newForm.NewLocale, newForm.SelectedLocale);
					// The editor is given the new locale's texts, so the copy can be edited
					// straight away.
					LocaleInfoForm eForm = new LocaleInfoForm();
					eForm.LocaleToEdit = GARRATO.GarroNex.BLL.LocalizedTexts.GetItemsForLocale(newForm.NewLocale);
					eForm.ShowDialog();
					// The list is reloaded whatever result the editor dialog returns.
					RefreshData(false);
					break;
                case "ButtonRefresh":
					// This BeginUpdate pairs with the EndUpdate inside RefreshData, so the grid
					// repaints once after the new list is bound.
					this.ultraGrid.BeginUpdate();
					RefreshData(false);
					break;
                case "ButtonImport":
					this.XMLOpenFileDialog.Filter = Util._ControlText.GetLocalizedText("Adobe PDF") + "|*.xml";
                    if (this.XMLOpenFileDialog.ShowDialog() != DialogResult.OK)
						return;
					// When the import fails, the user is told and the grid keeps its current rows.
					if (!GARRATO.GarroNex.BLL.LocalizedTexts.ImportXML(this.XMLOpenFileDialog.FileName))
					{
                        // Shows a stop icon with text looked up from the Import Failed locale key.
                        Util.PromptWithIconOKOnlyFromLocaleKey("Import Failed", MessageBoxIcon.Stop);
						return;
					}
					RefreshData(false);
					break;
			}
		}
		/// <summary>
		/// Runs when a Locale button cell is clicked.
		/// </summary>
		private void OnEditObject(object sender, CellEventArgs e)
		{
			LocaleInfoForm eForm = new LocaleInfoForm();
			// The clicked button cell's value is used as the locale key to load its texts.
			eForm.LocaleToEdit = GARRATO.GarroNex.BLL.LocalizedTexts.GetItemsForLocale(e.Cell.Value.ToString());
			DialogResult dResult = eForm.ShowDialog();
			// Reloads the list whatever result the editor returned.
			RefreshData(false);
		}
		private void OnClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
            // Saves the layout under the same "LocalesForm" key that OnLoad reads it from.
            Util.SaveFormCustomization("LocalesForm", this, toolbarsManager, true);
		}
	}
}
