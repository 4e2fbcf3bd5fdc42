/*
 * A window that edits, side by side, the custom field definitions of one object type (left grid,
 * ObjectCustomFields) and the localized texts of that object's custom items (right grid,
 * LocalizedTexts). Callers set ObjectCustomFieldsToEdit and ObjectName before the form loads,
 * because the Load handler then configures columns, the field-type drop-down, localization and
 * rights-based editability. Toolbar clicks, the Closing event and the close hotkey all lead to
 * PromptToSaveIfNeeded, either directly or through Close. That method commits pending grid edits,
 * then saves, closes or asks the user depending on the action. The mFormIsClosing flag stops a
 * close started by that method from prompting a second time.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;
using CSLA; 

namespace GarroNex
{
	public class CustomizableObjectInfoForm : System.Windows.Forms.Form
	{
		private Infragistics.Win.UltraWinGrid.UltraGrid uOCF; private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1; private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ConfigureWorkspaceForm_Toolbars_Dock_Area_Left; private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ConfigureWorkspaceForm_Toolbars_Dock_Area_Right; private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ConfigureWorkspaceForm_Toolbars_Dock_Area_Top; private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom;
		private System.Windows.Forms.Panel panel1; private System.Windows.Forms.Panel panel2; private Infragistics.Win.UltraWinGrid.UltraGrid uLT;

		private System.Windows.Forms.HelpProvider hP1;


		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Set to true just before each Close call inside PromptToSaveIfNeeded, so that
		/// CFDefForm_Closing lets those closes through without checking for unsaved changes.
		/// </summary>
		private bool mFormIsClosing = false;

		//BO's to save from the form
		private ObjectCustomFields mOCF;
		/// <summary>
		/// Stays null until the ObjectName setter runs. The Closing handler tests this field for
		/// null before prompting.
		/// </summary>
		private LocalizedTexts mLT;

		public CustomizableObjectInfoForm()
		{
			InitializeComponent();

		}

		protected override void Dispose(bool disposing)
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("uTBMain");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSaveMain = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSaveOnly = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnly");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolCloseForm = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
			Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolSaveAndClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnly");
			Infragistics.Win.UltraWinToolbars.ButtonTool ButtonToolClose = new Infragistics.Win.UltraWinToolbars.ButtonTool("Close");
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			this.uOCF = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel2 = new System.Windows.Forms.Panel();
			this.uLT = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.hP1 = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.uOCF)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.uLT)).BeginInit();
			this.SuspendLayout();
			// 
			// uOCF
			// 
			this.uOCF.Cursor = System.Windows.Forms.Cursors.Default;
			this.uOCF.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
			this.uOCF.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.uOCF.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.uOCF.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
			appearance1.BackColor = System.Drawing.Color.Cornsilk;
			this.uOCF.DisplayLayout.Override.RowAlternateAppearance = appearance1;
			this.uOCF.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uOCF.Location = new System.Drawing.Point(0, 0);
			this.uOCF.Name = "uOCF";
			this.uOCF.Size = new System.Drawing.Size(374, 520);
			this.uOCF.TabIndex = 1;
			// 
			// ultraToolbarsManager1
			// 
			this.ultraToolbarsManager1.DesignerFlags = 1;
			this.ultraToolbarsManager1.DockWithinContainer = this;
			this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolSaveMain,
            buttonToolSaveOnly,
            buttonToolCloseForm});
			ultraToolbar1.Text = "uTBMain";
			this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
			this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ButtonToolSaveAndClose.SharedPropsInternal.AccessibleDescription = "F5";
			appearance2.Image = global::GarroNex.Properties.Resources.SaveExit32;
			ButtonToolSaveAndClose.SharedPropsInternal.AppearancesLarge.Appearance = appearance2;
			appearance3.Image = global::GarroNex.Properties.Resources.SaveExit16;
			ButtonToolSaveAndClose.SharedPropsInternal.AppearancesSmall.Appearance = appearance3;
			ButtonToolSaveAndClose.SharedPropsInternal.Caption = "SaveAndExit";
			ButtonToolSave.SharedPropsInternal.Caption = "SaveOnly";
			ButtonToolSave.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			ButtonToolClose.SharedPropsInternal.Caption = "Close";
			ButtonToolClose.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ButtonToolSaveAndClose,
            ButtonToolSave,
            ButtonToolClose});
			this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
			this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
			// 
			// _ConfigureWorkspaceForm_Toolbars_Dock_Area_Top
			// 
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.Name = "_ConfigureWorkspaceForm_Toolbars_Dock_Area_Top";
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(746, 43);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// _ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom
			// 
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 563);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.Name = "_ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom";
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(746, 0);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// _ConfigureWorkspaceForm_Toolbars_Dock_Area_Left
			// 
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.Name = "_ConfigureWorkspaceForm_Toolbars_Dock_Area_Left";
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 520);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// _ConfigureWorkspaceForm_Toolbars_Dock_Area_Right
			// 
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(746, 43);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.Name = "_ConfigureWorkspaceForm_Toolbars_Dock_Area_Right";
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 520);
			this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.uOCF);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
			this.panel1.Location = new System.Drawing.Point(0, 43);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(374, 520);
			this.panel1.TabIndex = 6;
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.uLT);
			this.panel2.Dock = System.Windows.Forms.DockStyle.Right;
			this.panel2.Location = new System.Drawing.Point(371, 43);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(375, 520);
			this.panel2.TabIndex = 7;
			// 
			// uLT
			// 
			this.uLT.Cursor = System.Windows.Forms.Cursors.Default;
			this.uLT.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
			this.uLT.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.uLT.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			appearance4.BackColor = System.Drawing.Color.Cornsilk;
			this.uLT.DisplayLayout.Override.RowAlternateAppearance = appearance4;
			this.uLT.Dock = System.Windows.Forms.DockStyle.Fill;
			this.uLT.Location = new System.Drawing.Point(0, 0);
			this.uLT.Name = "uLT";
			this.uLT.Size = new System.Drawing.Size(375, 520);
			this.uLT.TabIndex = 0;
			// 
			// CustomizableObjectInfoForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.BackColor = System.Drawing.SystemColors.Control;
			this.ClientSize = new System.Drawing.Size(746, 563);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._ConfigureWorkspaceForm_Toolbars_Dock_Area_Top);
			this.hP1.SetHelpKeyword(this, "");
			this.hP1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.MinimumSize = new System.Drawing.Size(758, 600);
			this.Name = "CustomizableObjectInfoForm";
			this.hP1.SetShowHelp(this, true);
			this.ShowInTaskbar = false;
			this.Text = "CustomizableObjectInfoForm";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.CFDefForm_Closing);
			this.Load += new System.EventHandler(this.CustomizableObjectInfoForm_Load);
			this.SizeChanged += new System.EventHandler(this.CustomizableObjectInfoForm_SizeChanged);
			((System.ComponentModel.ISupportInitialize)(this.uOCF)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.uLT)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		//Need to implement our own resizing so that the grids are always the same size the form client area is seen by the user
		private void CustomizableObjectInfoForm_SizeChanged(object sender, EventArgs e)
		{
			// Each panel gets half of the client width. An odd width loses one pixel, for example
			// 747 gives 373 and 373.
			panel1.Width = this.DisplayRectangle.Width / 2;
			panel2.Width = this.DisplayRectangle.Width / 2;
		}

		#region Save requirement

		//Handle SaveRequired
		private void CFDefForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// mLT is only set by the ObjectName setter, so a form closed before ObjectName was
			// assigned skips the prompt rather than reading a null collection.
			if(mFormIsClosing == false && mLT != null)
				if (!PromptToSaveIfNeeded(RecordActionType.PromptToSave))
					e.Cancel = true;
		}
		#endregion
		
		#region Form Load
		/// <summary>
		/// Assumes both grids are already bound. It indexes band 0 columns by name and reads
		/// Rows[0] of both grids, so an unbound grid or a uOCF with no rows would fail here.
		/// </summary>
		private void CustomizableObjectInfoForm_Load(object sender, System.EventArgs e)
		{
			hP1.HelpNamespace = Util.BaseHelpUrl + "General/customobjects.htm";
			this.Icon = global::GarroNex.Properties.Resources.CustomFields16icon;


			//Localize and configure the Custom columns grid
			Util.GridHideEditableBizObjectInternalFields(uOCF);
			// The ObjectName column is hidden because every row in this grid belongs to the object
			// already shown as the grid caption.
			uOCF.DisplayLayout.Bands[0].Columns["ObjectName"].Hidden = true;
			uOCF.DisplayLayout.Bands[0].Columns["Visible"].CellActivation = Activation.NoEdit;
			Util.GridPreLocalize("ObjectCustomFields", uOCF.DisplayLayout.Bands[0]);
			Util.LocalizeGrid(uOCF);
			Util.Localize(ultraToolbarsManager1);

            

			//Configure the translations grid
			uLT.DisplayLayout.Bands[0].Columns["Key"].Hidden=true;
			// Must run before LocalizeGrid so that the FieldType column already shows the drop-down
			// of localized type names when the grid is localized.
			BuildDataTypeList();
			// The LocalizedTexts grid is pre-localized before its internal fields are hidden,
			// which is the reverse of the order used for uOCF above.
			Util.GridPreLocalize("LocalizedTexts", uLT.DisplayLayout.Bands[0]);
			Util.GridHideEditableBizObjectInternalFields(uLT);
			Util.LocalizeGrid(uLT);

			//Match the row height of the definitions grid
			uLT.Rows[0].Height = uOCF.Rows[0].Height;

			//make the translation column order like the definitions grid
			uLT.DisplayLayout.Bands[0].Columns["Key"].Header.VisiblePosition = 0;

			//Liberalize the required columns
			Util.SetTextColumnsNullable(uLT);

			//configure buttons if not superuser
			//Admin only
			ultraToolbarsManager1.Tools["SaveAndExit"].SharedProps.Visible = AyaBizUtils.Right("Object.LocalizedText") > 2;
			// Rights above 2 show both save buttons and hide Close. For example, a right of 3
			// shows SaveAndExit and SaveOnly, while a right of 2 shows only Close.
			ultraToolbarsManager1.Tools["SaveOnly"].SharedProps.Visible = AyaBizUtils.Right("Object.LocalizedText") > 2;
			ultraToolbarsManager1.Tools["Close"].SharedProps.Visible = AyaBizUtils.Right("Object.LocalizedText") <= 2;

			//field admin only
			uLT.DisplayLayout.Override.AllowUpdate = (AyaBizUtils.Right("Object.LocalizedText") < 3) ? DefaultableBoolean.False : DefaultableBoolean.True;
			// The cutoff "< 3" matches the "> 2" used for the buttons, so a user who cannot save
			// also cannot edit cells in either grid.
			uOCF.DisplayLayout.Override.AllowUpdate = (AyaBizUtils.Right("Object.LocalizedText") < 3) ? DefaultableBoolean.False : DefaultableBoolean.True;

		}
		#endregion
			
		#region Toolbars
		private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// The keys are the tool keys created in InitializeComponent. The bool returned by
			// PromptToSaveIfNeeded is not used here, because a SaveAndExit that succeeds closes
			// the form itself.
			switch(e.Tool.Key)
			{
				case "SaveAndExit":
					PromptToSaveIfNeeded(RecordActionType.SaveAndExit);
					break;
				case "SaveOnly":
					PromptToSaveIfNeeded(RecordActionType.SaveOnly);
					break;
				case "Close":
					Close();
					break;
			}
		}
		#region Save Handling

		// At least one collection is savable and neither holds edits that break its rules.
		private bool SavableWithNoBrokenEdits
		{
			get { return (mOCF.IsSavable || mLT.IsSavable) && (mOCF.IsValid || !mOCF.IsDirty) && (mLT.IsValid || !mLT.IsDirty); }
		}

		private bool PromptToSaveIfNeeded(RecordActionType actionToPerform)
		{
			//Commit any outstanding grid changes
            uOCF.UpdateData();
			// Pushes any cell still in edit mode into the bound collections, so the IsDirty,
			// IsValid and IsSavable checks below see the latest values.
			uLT.UpdateData();
			switch (actionToPerform)
			{
				case RecordActionType.SaveAndExit:
					// Save is reached only when at least one collection is savable and neither has
					// edits breaking its rules. Both get ApplyEdit before either Save, then mOCF is
					// saved before mLT, so a failure in mOCF.Save leaves mLT unsaved and the form open.
					if (SavableWithNoBrokenEdits)
					{
						mLT.ApplyEdit();
						mOCF.ApplyEdit();
						if (mOCF.IsSavable) mOCF.Save();
						if (mLT.IsSavable) mLT.Save();
						// Set before Close so the Closing handler does not prompt a second time
						// for changes that were just saved.
						mFormIsClosing = true;
						Close();
						return true;
					}
					else if (mOCF.IsDirty == false && mLT.IsDirty == false)
					{
						//no changes so just close
						mFormIsClosing = true;
						Close();
						return true;
					}
					else
					{		
						// Reached when something dirty breaks its rules. Yes
						// discards the edits and closes, while any other answer keeps the form
						// open.
						if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes)
						{
							mFormIsClosing = true;
							Close();
							return true;
						}
						else return false;//cancel close, broken rules
					}

				case RecordActionType.SaveOnly:
					// This branch checks only IsSavable and, unlike SaveAndExit, does not check
					// IsValid or IsDirty directly.
					if (mOCF.IsSavable || mLT.IsSavable)
					{
						mLT.ApplyEdit();
						mOCF.ApplyEdit();
						// The collection returned by Save replaces the field, and both grids are
						// then rebound. Later edits and saves therefore work on the returned
						// objects.
						if (mOCF.IsSavable) mOCF = (ObjectCustomFields)mOCF.Save();
						if (mLT.IsSavable) mLT = (LocalizedTexts)mLT.Save();
						uOCF.DataSource = mOCF;
						uLT.DataSource = mLT;
						return true;
					}
					else return true;//no changes so all is well

				case RecordActionType.PromptToSave:
					// With no changes this falls through to return true and the close goes ahead.
					// Answering No also returns true, closing without saving.
					if (mOCF.IsDirty || mLT.IsDirty)
					{
						// Cancel keeps the form open. Yes attempts a save. Any other answer
						// reaches the final return true, and the form closes without saving.
						DialogResult msgBoxResult = Util.PromptForSave();
						if (msgBoxResult == DialogResult.Cancel) return false;
						if (msgBoxResult == DialogResult.Yes)
						{
							if (SavableWithNoBrokenEdits)
							{
								mLT.ApplyEdit();
								mOCF.ApplyEdit();
								// Here the collections returned by Save are not kept, since the
								// form is closing.
								if (mOCF.IsSavable) mOCF.Save();
								if (mLT.IsSavable) mLT.Save();
								return true;
							}
							else if (mOCF.IsDirty || mLT.IsDirty)
							{
								//problem saving
								if (Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes) return true;
								else return false;//cancel close, broken rules
							}
						}
					}
					return true;

				// Only the three actions above are handled. Any other value returns false, which
				// the Closing handler would treat as a cancel.
				default:
					return false;
			}
		}
		#endregion
		/// <summary>
		/// Called once from the Load handler. It builds the "DataTypes" value list on uOCF's layout
		/// and attaches it to the FieldType column, which gives seven entries from Text to
		/// Currency.
		/// </summary>
		private void BuildDataTypeList()
		{
			//Data types
			Infragistics.Win.ValueList DataTypes = uOCF.DisplayLayout.ValueLists.Add("DataTypes");
			// Each list item stores the FormFieldDataTypes value and shows localized text. The
			// DropDownList style keeps users from entering values outside the list.
			Infragistics.Win.ValueListItem VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.Text, Util._ControlText.GetLocalizedText("fdtText"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.DateOnly, Util._ControlText.GetLocalizedText("fdtDate"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.Number, Util._ControlText.GetLocalizedText("fdtNumber"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.TrueFalse, Util._ControlText.GetLocalizedText("fdtCheckbox"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.DateTime, Util._ControlText.GetLocalizedText("fdtDateTime"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.TimeOnly, Util._ControlText.GetLocalizedText("fdtTime"));
			VLI = DataTypes.ValueListItems.Add(FormFieldDataTypes.Currency, Util._ControlText.GetLocalizedText("fdtCurrency"));
			//assign the combo
			uOCF.DisplayLayout.Bands[0].Columns["FieldType"].ValueList = uOCF.DisplayLayout.ValueLists["DataTypes"];
			uOCF.DisplayLayout.Bands[0].Columns["FieldType"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			// SuggestAppend completes typed text against the localized names in the list.
			uOCF.DisplayLayout.Bands[0].Columns["FieldType"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
		}
		#endregion

		#region Accessors
		/// <summary>
		/// Write-only. Setting this binds uOCF straight away, so it must be set before the Load
		/// handler reads uOCF's columns and first row.
		/// </summary>
		public ObjectCustomFields ObjectCustomFieldsToEdit
		{
			set
			{
				mOCF = value;
				uOCF.DataSource = mOCF;
			}
		}
		/// <summary>
		/// Starts empty until the ObjectName setter runs, and is used only inside that setter.
		/// </summary>
		private string mObjectName = "";
		public string ObjectName
		{
			set
			{
				mObjectName = value;
				// Both grids take the object name as their caption text.
				uOCF.Text = mObjectName;
				// ObjectName must be set before the form loads, because the Load handler reads
				// bands, columns and the first row of both grids. ObjectCustomFieldsToEdit has the
				// same requirement.
				mLT = LocalizedTexts.GetCustomItemsForSingleObject(mObjectName);
				uLT.DataSource = mLT;
				//Set the grid's text as well
				uLT.Text = mObjectName;
			}
		}

		#endregion

        #region Keypress handling
        /// <summary>
        /// Intercepts keystrokes before the focused control gets them, so the close hotkey works
        /// even while a grid cell is being edited.
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            //Get the state of the ctrl alt shift keys
            Keys modKeys = ModifierKeys;
            // Plain keys go straight to the default handling. Only key combinations with Ctrl, Alt
            // or Shift are checked against the hotkey map.
            if (modKeys == 0)
                return base.ProcessCmdKey(ref msg, keyData);

            // Util.HotKeys maps the key combination to an action. Only CloseForm is handled, and
            // it goes through Close, so the Closing handler still offers to save.
            switch (Util.HotKeys(keyData))
            {
                case HotKeyAction.CloseForm:
                    Close();
                    return true;
                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }
        }
        #endregion
	}//eoc
	
}//eons
