/*
 * Edits one region record in a tabbed Windows Forms dialog whose editors are bound to the region's
 * properties and whose grid lists the region's work order status notify items. The caller must
 * assign RegionToEdit before the form loads. On Load the form checks the user's right, fills the
 * pick lists, binds the controls, then shows or hides toolbar buttons by right. Toolbar clicks and
 * closing the window all pass through RecordActionPossible, which saves, deletes, starts a new
 * region or prompts, and sets ExitWithoutAsking so the Closing handler does not prompt a second
 * time. A template picker inserts field tokens into the text on the current tab, and tab or size
 * changes reflow the control widths.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace GarroNex
{
#pragma warning disable RCS1201
	/// <summary>
	/// Summary description for RegionInfoForm.
	/// </summary>
	public class RegionInfoForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Bound to the region's BaKeanEnabled property in BindData and added straight to the form
		/// rather than to panel1, at a negative x so it lies outside the visible client area.
		/// </summary>
		private System.Windows.Forms.CheckBox EABakean;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXName;
		private Infragistics.Win.Misc.UltraLabel ULBLName;
		private System.Windows.Forms.ErrorProvider errorProvider1;
		private System.Windows.Forms.Panel panel1;
		/// <summary>
		/// Holds every toolbar button; the button keys it uses are the strings matched in
		/// RegionInfoForm_ToolClick and looked up in PopulateObjectSpecificControls.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager utmMain;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RegionOptionsForm_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RegionOptionsForm_Toolbars_Dock_Area_Right;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RegionOptionsForm_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RegionOptionsForm_Toolbars_Dock_Area_Bottom;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.TabPage tabPage7;
		private System.Windows.Forms.TabPage tabPage4;
		private System.Windows.Forms.TabPage tabPage5;
		private System.Windows.Forms.TabPage tabPage6;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckEnabled;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXNotifyTo;
		private Infragistics.Win.Misc.UltraLabel ULBLNotifyTo;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXHelpText;
		private Infragistics.Win.Misc.UltraLabel ULBLHelpText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckConfirmSave;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXConfirmSavedText;
		private Infragistics.Win.Misc.UltraLabel ULBLConfirmSavedText;
		/// <summary>
		/// Template picker whose items are filled by AddWikiHelpItem; its left editor button
		/// inserts the selected token into the text of the current tab.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraComboEditor ECBXNotifyTemplate;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATXTError;
		private Infragistics.Win.Misc.UltraLabel ULBLErrorFailed;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckError;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXMessageText;
		private Infragistics.Win.Misc.UltraLabel ULBLMessageText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckMessage;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXServiceText;
		private Infragistics.Win.Misc.UltraLabel ULBLServiceText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckService;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECheckServiceReport;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ECBXServiceReport;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXAutosaveText;
		private Infragistics.Win.Misc.UltraLabel ULBLAutosaveText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor EACheckNotify;
		private Infragistics.Win.Misc.UltraLabel ULBLMinutes;
		/// <summary>
		/// The designer limits this to 1 through 365 with a default of 10, and BindData binds its
		/// Value to the region's AutosaveMinutes.
		/// </summary>
		private System.Windows.Forms.NumericUpDown ENUDAutosaveMinutes;
		/// <summary>
		/// Bound to the region's WoStatusNotifyItems list; its columns and value lists are built in
		/// RegionOptionsForm_InitializeLayout.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGrid UltraWinGrid;
		private System.Windows.Forms.TabPage tabPage8;
		private Infragistics.Win.Misc.UltraLabel ULBLQuoteReport;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ECBXQuoteReport;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor EATBXQuoteText;
		private Infragistics.Win.Misc.UltraLabel ULBLQuoteText;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor ECHECKEnableNotification;
		private GARRATO.WinForm.Controls.GZUltraComboEditor ECBXNotifyStatus;
		private Infragistics.Win.Misc.UltraLabel ULBLNotifyStatus;
		/// <summary>
		/// Owns errorProvider1 and utmMain, which are created with it, so Dispose releases them
		/// through this container.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Set just before this.Close() when an action has already saved, deleted or discarded the
		/// record, so the Closing handler skips its save prompt.
		/// </summary>
		private bool ExitWithoutAsking = false;
		/// <summary>
		/// The record being edited; nearly every method reads it, and SaveOnly and CloneItem
		/// replace it with a new instance and rebind.
		/// </summary>
		private GARRATO.GarroNex.BLL.Region Region;
		/// <summary>
		/// Becomes true only on the save and delete paths of RecordActionPossible; discarding edits
		/// or simply closing leaves it unchanged.
		/// </summary>
		private bool mChangesMade = false;

		public RegionInfoForm()
		{
			// Only builds the controls; no region is bound yet, so RegionToEdit has to be set
			// before the form is shown.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on an explicit Dispose, not when the finalizer
			// runs.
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
			Infragistics.Win.UltraWinEditors.EditorButton editorButton1 = new Infragistics.Win.UltraWinEditors.EditorButton();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance59 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_AND_EXIT");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WIKI_PAGE");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RECORD HISTORY");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_AND_NEW");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_ONLY");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DELETE_AND_EXIT");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("EXIT");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_AND_EXIT");
			Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RECORD HISTORY");
			Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_ONLY");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAVE_AND_NEW");
			Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("EXIT");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DELETE_AND_EXIT");
			Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WIKI_PAGE");
			Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
			this.EABakean = new System.Windows.Forms.CheckBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.ECBXNotifyTemplate = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.EATBXHelpText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLHelpText = new Infragistics.Win.Misc.UltraLabel();
			this.EATBXNotifyTo = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLNotifyTo = new Infragistics.Win.Misc.UltraLabel();
			this.ECheckEnabled = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.EATBXConfirmSavedText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLConfirmSavedText = new Infragistics.Win.Misc.UltraLabel();
			this.ECheckConfirmSave = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage3 = new System.Windows.Forms.TabPage();
			this.EATXTError = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLErrorFailed = new Infragistics.Win.Misc.UltraLabel();
			this.ECheckError = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage7 = new System.Windows.Forms.TabPage();
			this.EATBXMessageText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLMessageText = new Infragistics.Win.Misc.UltraLabel();
			this.ECheckMessage = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage4 = new System.Windows.Forms.TabPage();
			this.UltraWinGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.tabPage5 = new System.Windows.Forms.TabPage();
			this.ECBXServiceReport = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.ECheckServiceReport = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.EATBXServiceText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLServiceText = new Infragistics.Win.Misc.UltraLabel();
			this.ECheckService = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage6 = new System.Windows.Forms.TabPage();
			this.ENUDAutosaveMinutes = new System.Windows.Forms.NumericUpDown();
			this.ULBLMinutes = new Infragistics.Win.Misc.UltraLabel();
			this.EATBXAutosaveText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLAutosaveText = new Infragistics.Win.Misc.UltraLabel();
			this.EACheckNotify = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.tabPage8 = new System.Windows.Forms.TabPage();
			this.ULBLNotifyStatus = new Infragistics.Win.Misc.UltraLabel();
			this.ECBXNotifyStatus = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.ULBLQuoteReport = new Infragistics.Win.Misc.UltraLabel();
			this.ECBXQuoteReport = new GARRATO.WinForm.Controls.GZUltraComboEditor();
			this.EATBXQuoteText = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLQuoteText = new Infragistics.Win.Misc.UltraLabel();
			this.ECHECKEnableNotification = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.EATBXName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ULBLName = new Infragistics.Win.Misc.UltraLabel();
			this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
			this._RegionOptionsForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.utmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._RegionOptionsForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._RegionOptionsForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXNotifyTemplate)).BeginInit();
			this.tabControl1.SuspendLayout();
			this.tabPage1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXHelpText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXNotifyTo)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckEnabled)).BeginInit();
			this.tabPage2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXConfirmSavedText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckConfirmSave)).BeginInit();
			this.tabPage3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATXTError)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckError)).BeginInit();
			this.tabPage7.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXMessageText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckMessage)).BeginInit();
			this.tabPage4.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.UltraWinGrid)).BeginInit();
			this.tabPage5.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXServiceReport)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckServiceReport)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXServiceText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckService)).BeginInit();
			this.tabPage6.SuspendLayout();
			this.ENUDAutosaveMinutes.BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXAutosaveText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EACheckNotify)).BeginInit();
			this.tabPage8.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXNotifyStatus)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECBXQuoteReport)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXQuoteText)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ECHECKEnableNotification)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
			this.utmMain.BeginInit();
			this.SuspendLayout();
			this.EABakean.Location = new System.Drawing.Point(-336, 28);
			this.EABakean.Name = "EABakean";
			this.EABakean.Size = new System.Drawing.Size(187, 27);
			this.EABakean.TabIndex = 5;
			this.panel1.Controls.Add(this.ECBXNotifyTemplate);
			this.panel1.Controls.Add(this.tabControl1);
			this.panel1.Controls.Add(this.EATBXName);
			this.panel1.Controls.Add(this.ULBLName);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 43);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(624, 399);
			this.panel1.TabIndex = 0;
			this.ECBXNotifyTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECBXNotifyTemplate.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			appearance9.Image = global::GarroNex.Properties.Resources.New16;
			editorButton1.Appearance = appearance9;
			this.ECBXNotifyTemplate.ButtonsLeft.Add(editorButton1);
			this.ECBXNotifyTemplate.Location = new System.Drawing.Point(10, 361);
			this.ECBXNotifyTemplate.Name = "ECBXNotifyTemplate";
			this.ECBXNotifyTemplate.Size = new System.Drawing.Size(610, 24);
			this.ECBXNotifyTemplate.SortStyle = Infragistics.Win.ValueListSortStyle.AscendingByValue;
			this.ECBXNotifyTemplate.TabIndex = 129;
			this.ECBXNotifyTemplate.Visible = false;
			this.ECBXNotifyTemplate.EditorButtonClick += new Infragistics.Win.UltraWinEditors.EditorButtonEventHandler(this.EABtnNotifyTemplate_EditorButtonClick);
			this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Controls.Add(this.tabPage2);
			this.tabControl1.Controls.Add(this.tabPage3);
			this.tabControl1.Controls.Add(this.tabPage7);
			this.tabControl1.Controls.Add(this.tabPage4);
			this.tabControl1.Controls.Add(this.tabPage5);
			this.tabControl1.Controls.Add(this.tabPage6);
			this.tabControl1.Controls.Add(this.tabPage8);
			this.tabControl1.Location = new System.Drawing.Point(10, 69);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(610, 285);
			this.tabControl1.TabIndex = 93;
			this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
			this.tabPage1.Controls.Add(this.EATBXHelpText);
			this.tabPage1.Controls.Add(this.ULBLHelpText);
			this.tabPage1.Controls.Add(this.EATBXNotifyTo);
			this.tabPage1.Controls.Add(this.ULBLNotifyTo);
			this.tabPage1.Controls.Add(this.ECheckEnabled);
			this.tabPage1.Location = new System.Drawing.Point(4, 25);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage1.Size = new System.Drawing.Size(602, 256);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "STRCMN_EMAIL";
			this.tabPage1.UseVisualStyleBackColor = true;
			this.EATBXHelpText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXHelpText.Location = new System.Drawing.Point(6, 142);
			this.EATBXHelpText.Name = "EATBXHelpText";
			this.EATBXHelpText.Size = new System.Drawing.Size(837, 24);
			this.EATBXHelpText.TabIndex = 95;
			this.ULBLHelpText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLHelpText.Location = new System.Drawing.Point(6, 119);
			this.ULBLHelpText.Name = "ULBLHelpText";
			this.ULBLHelpText.Size = new System.Drawing.Size(853, 22);
			this.ULBLHelpText.TabIndex = 96;
			this.ULBLHelpText.Tag = "";
			this.ULBLHelpText.Text = "STRHELPTEXT";
			this.EATBXNotifyTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXNotifyTo.Location = new System.Drawing.Point(6, 81);
			this.EATBXNotifyTo.Name = "EATBXNotifyTo";
			this.EATBXNotifyTo.Size = new System.Drawing.Size(839, 24);
			this.EATBXNotifyTo.TabIndex = 93;
			this.ULBLNotifyTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLNotifyTo.Location = new System.Drawing.Point(6, 57);
			this.ULBLNotifyTo.Name = "ULBLNotifyTo";
			this.ULBLNotifyTo.Size = new System.Drawing.Size(839, 21);
			this.ULBLNotifyTo.TabIndex = 94;
			this.ULBLNotifyTo.Tag = "";
			this.ULBLNotifyTo.Text = "STRNOTIFYTO";
			this.ECheckEnabled.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckEnabled.Checked = true;
			this.ECheckEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckEnabled.Location = new System.Drawing.Point(6, 18);
			this.ECheckEnabled.Name = "ECheckEnabled";
			this.ECheckEnabled.Size = new System.Drawing.Size(835, 27);
			this.ECheckEnabled.TabIndex = 7;
			this.ECheckEnabled.Tag = "";
			this.ECheckEnabled.Text = "STRCMN_ENABLED";
			this.tabPage2.Controls.Add(this.EATBXConfirmSavedText);
			this.tabPage2.Controls.Add(this.ULBLConfirmSavedText);
			this.tabPage2.Controls.Add(this.ECheckConfirmSave);
			this.tabPage2.Location = new System.Drawing.Point(4, 25);
			this.tabPage2.Name = "tabPage2";
			this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage2.Size = new System.Drawing.Size(602, 256);
			this.tabPage2.TabIndex = 1;
			this.tabPage2.Text = "STRSAVED";
			this.tabPage2.UseVisualStyleBackColor = true;
			this.EATBXConfirmSavedText.AcceptsReturn = true;
			this.EATBXConfirmSavedText.AcceptsTab = true;
			this.EATBXConfirmSavedText.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXConfirmSavedText.Location = new System.Drawing.Point(6, 75);
			this.EATBXConfirmSavedText.Multiline = true;
			this.EATBXConfirmSavedText.Name = "EATBXConfirmSavedText";
			this.EATBXConfirmSavedText.Size = new System.Drawing.Size(280, 237);
			this.EATBXConfirmSavedText.TabIndex = 97;
			this.ULBLConfirmSavedText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLConfirmSavedText.Location = new System.Drawing.Point(6, 54);
			this.ULBLConfirmSavedText.Name = "ULBLConfirmSavedText";
			this.ULBLConfirmSavedText.Size = new System.Drawing.Size(259, 19);
			this.ULBLConfirmSavedText.TabIndex = 98;
			this.ULBLConfirmSavedText.Tag = "";
			this.ULBLConfirmSavedText.Text = "STRCMN_TEXT";
			this.ECheckConfirmSave.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckConfirmSave.Checked = true;
			this.ECheckConfirmSave.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckConfirmSave.Location = new System.Drawing.Point(6, 18);
			this.ECheckConfirmSave.Name = "ECheckConfirmSave";
			this.ECheckConfirmSave.Size = new System.Drawing.Size(280, 19);
			this.ECheckConfirmSave.TabIndex = 8;
			this.ECheckConfirmSave.Tag = "";
			this.ECheckConfirmSave.Text = "STRCMN_ENABLED";
			this.tabPage3.Controls.Add(this.EATXTError);
			this.tabPage3.Controls.Add(this.ULBLErrorFailed);
			this.tabPage3.Controls.Add(this.ECheckError);
			this.tabPage3.Location = new System.Drawing.Point(4, 25);
			this.tabPage3.Name = "tabPage3";
			this.tabPage3.Size = new System.Drawing.Size(602, 256);
			this.tabPage3.TabIndex = 2;
			this.tabPage3.Text = "STRRERROR";
			this.tabPage3.UseVisualStyleBackColor = true;
			this.EATXTError.AcceptsReturn = true;
			this.EATXTError.AcceptsTab = true;
			this.EATXTError.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATXTError.Location = new System.Drawing.Point(6, 75);
			this.EATXTError.Multiline = true;
			this.EATXTError.Name = "EATXTError";
			this.EATXTError.Size = new System.Drawing.Size(697, 238);
			this.EATXTError.TabIndex = 100;
			this.ULBLErrorFailed.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLErrorFailed.Location = new System.Drawing.Point(6, 54);
			this.ULBLErrorFailed.Name = "ULBLErrorFailed";
			this.ULBLErrorFailed.Size = new System.Drawing.Size(697, 19);
			this.ULBLErrorFailed.TabIndex = 101;
			this.ULBLErrorFailed.Tag = "";
			this.ULBLErrorFailed.Text = "STRCMN_TEXT";
			this.ECheckError.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckError.Checked = true;
			this.ECheckError.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckError.Location = new System.Drawing.Point(6, 18);
			this.ECheckError.Name = "ECheckError";
			this.ECheckError.Size = new System.Drawing.Size(1008, 19);
			this.ECheckError.TabIndex = 99;
			this.ECheckError.Tag = "";
			this.ECheckError.Text = "STRCMN_ENABLED";
			this.tabPage7.Controls.Add(this.EATBXMessageText);
			this.tabPage7.Controls.Add(this.ULBLMessageText);
			this.tabPage7.Controls.Add(this.ECheckMessage);
			this.tabPage7.Location = new System.Drawing.Point(4, 25);
			this.tabPage7.Name = "tabPage7";
			this.tabPage7.Size = new System.Drawing.Size(602, 256);
			this.tabPage7.TabIndex = 3;
			this.tabPage7.Text = "STRMESSAGE";
			this.tabPage7.UseVisualStyleBackColor = true;
			this.EATBXMessageText.AcceptsReturn = true;
			this.EATBXMessageText.AcceptsTab = true;
			this.EATBXMessageText.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXMessageText.Location = new System.Drawing.Point(6, 75);
			this.EATBXMessageText.Multiline = true;
			this.EATBXMessageText.Name = "EATBXMessageText";
			this.EATBXMessageText.Size = new System.Drawing.Size(1008, 429);
			this.EATBXMessageText.TabIndex = 103;
			this.ULBLMessageText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLMessageText.Location = new System.Drawing.Point(6, 54);
			this.ULBLMessageText.Name = "ULBLMessageText";
			this.ULBLMessageText.Size = new System.Drawing.Size(1012, 20);
			this.ULBLMessageText.TabIndex = 104;
			this.ULBLMessageText.Tag = "";
			this.ULBLMessageText.Text = "STRCMN_TEXT";
			this.ECheckMessage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckMessage.Checked = true;
			this.ECheckMessage.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckMessage.Location = new System.Drawing.Point(6, 18);
			this.ECheckMessage.Name = "ECheckMessage";
			this.ECheckMessage.Size = new System.Drawing.Size(1008, 19);
			this.ECheckMessage.TabIndex = 102;
			this.ECheckMessage.Tag = "";
			this.ECheckMessage.Text = "STRCMN_ENABLED";
			this.tabPage4.Controls.Add(this.UltraWinGrid);
			this.tabPage4.Location = new System.Drawing.Point(4, 25);
			this.tabPage4.Name = "tabPage4";
			this.tabPage4.Size = new System.Drawing.Size(602, 256);
			this.tabPage4.TabIndex = 4;
			this.tabPage4.Text = "STRWOSTATUSNOTIFY";
			this.tabPage4.UseVisualStyleBackColor = true;
			appearance59.BackColor = System.Drawing.SystemColors.Window;
			appearance59.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.UltraWinGrid.DisplayLayout.Appearance = appearance59;
			this.UltraWinGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.UltraWinGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance20.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance20.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance20.BorderColor = System.Drawing.SystemColors.Window;
			this.UltraWinGrid.DisplayLayout.GroupByBox.Appearance = appearance20;
			appearance21.ForeColor = System.Drawing.SystemColors.GrayText;
			this.UltraWinGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance21;
			this.UltraWinGrid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.UltraWinGrid.DisplayLayout.GroupByBox.Hidden = true;
			appearance22.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance22.BackColor2 = System.Drawing.SystemColors.Control;
			appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance22.ForeColor = System.Drawing.SystemColors.GrayText;
			this.UltraWinGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance22;
			this.UltraWinGrid.DisplayLayout.MaxColScrollRegions = 1;
			this.UltraWinGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance23.BackColor = System.Drawing.SystemColors.Window;
			appearance23.ForeColor = System.Drawing.SystemColors.ControlText;
			this.UltraWinGrid.DisplayLayout.Override.ActiveCellAppearance = appearance23;
			appearance24.BackColor = System.Drawing.SystemColors.Highlight;
			appearance24.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.UltraWinGrid.DisplayLayout.Override.ActiveRowAppearance = appearance24;
			this.UltraWinGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;
			this.UltraWinGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
			this.UltraWinGrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.UltraWinGrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance25.BackColor = System.Drawing.SystemColors.Window;
			this.UltraWinGrid.DisplayLayout.Override.CardAreaAppearance = appearance25;
			appearance26.BorderColor = System.Drawing.Color.Silver;
			appearance26.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.UltraWinGrid.DisplayLayout.Override.CellAppearance = appearance26;
			this.UltraWinGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.UltraWinGrid.DisplayLayout.Override.CellPadding = 0;
			appearance29.BackColor = System.Drawing.SystemColors.Control;
			appearance29.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance29.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance29.BorderColor = System.Drawing.SystemColors.Window;
			this.UltraWinGrid.DisplayLayout.Override.GroupByRowAppearance = appearance29;
			appearance42.TextHAlignAsString = "Left";
			this.UltraWinGrid.DisplayLayout.Override.HeaderAppearance = appearance42;
			this.UltraWinGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance43.BackColor = System.Drawing.SystemColors.Window;
			appearance43.BorderColor = System.Drawing.Color.Silver;
			this.UltraWinGrid.DisplayLayout.Override.RowAppearance = appearance43;
			appearance44.BackColor = System.Drawing.SystemColors.ControlLight;
			this.UltraWinGrid.DisplayLayout.Override.TemplateAddRowAppearance = appearance44;
			this.UltraWinGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
			this.UltraWinGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.UltraWinGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.UltraWinGrid.Location = new System.Drawing.Point(0, 0);
			this.UltraWinGrid.Name = "UltraWinGrid";
			this.UltraWinGrid.Size = new System.Drawing.Size(602, 256);
			this.UltraWinGrid.TabIndex = 145;
			this.UltraWinGrid.Text = "Blarg";
			this.UltraWinGrid.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.RegionOptionsForm_InitializeLayout);
			this.UltraWinGrid.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.UltraWinGrid_BeforeAutoSizeEdit);
			this.UltraWinGrid.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.UltraWinGrid_BeforeRowInsert);
			this.tabPage5.Controls.Add(this.ECBXServiceReport);
			this.tabPage5.Controls.Add(this.ECheckServiceReport);
			this.tabPage5.Controls.Add(this.EATBXServiceText);
			this.tabPage5.Controls.Add(this.ULBLServiceText);
			this.tabPage5.Controls.Add(this.ECheckService);
			this.tabPage5.Location = new System.Drawing.Point(4, 25);
			this.tabPage5.Name = "tabPage5";
			this.tabPage5.Size = new System.Drawing.Size(602, 256);
			this.tabPage5.TabIndex = 5;
			this.tabPage5.Text = "TABSERVICE";
			this.tabPage5.UseVisualStyleBackColor = true;
			this.ECBXServiceReport.AllowEmptySelection = false;
			this.ECBXServiceReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECBXServiceReport.Location = new System.Drawing.Point(6, 75);
			this.ECBXServiceReport.Name = "ECBXServiceReport";
			this.ECBXServiceReport.Size = new System.Drawing.Size(714, 24);
			this.ECBXServiceReport.TabIndex = 145;
			this.ECBXServiceReport.NeedMoreData += new GARRATO.WinForm.Controls.NeedMoreDataHandler(this.ECBXServiceReport_NeedMoreData);
			this.ECheckServiceReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckServiceReport.Checked = true;
			this.ECheckServiceReport.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckServiceReport.Location = new System.Drawing.Point(6, 54);
			this.ECheckServiceReport.Name = "ECheckServiceReport";
			this.ECheckServiceReport.Size = new System.Drawing.Size(1008, 19);
			this.ECheckServiceReport.TabIndex = 105;
			this.ECheckServiceReport.Tag = "";
			this.ECheckServiceReport.Text = "STRATTACHREPORT";
			this.EATBXServiceText.AcceptsReturn = true;
			this.EATBXServiceText.AcceptsTab = true;
			this.EATBXServiceText.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXServiceText.Location = new System.Drawing.Point(6, 137);
			this.EATBXServiceText.Multiline = true;
			this.EATBXServiceText.Name = "EATBXServiceText";
			this.EATBXServiceText.Size = new System.Drawing.Size(714, 183);
			this.EATBXServiceText.TabIndex = 103;
			this.ULBLServiceText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLServiceText.Location = new System.Drawing.Point(6, 119);
			this.ULBLServiceText.Name = "ULBLServiceText";
			this.ULBLServiceText.Size = new System.Drawing.Size(697, 15);
			this.ULBLServiceText.TabIndex = 104;
			this.ULBLServiceText.Tag = "";
			this.ULBLServiceText.Text = "STRCMN_TEXT";
			this.ECheckService.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECheckService.Checked = true;
			this.ECheckService.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECheckService.Location = new System.Drawing.Point(6, 18);
			this.ECheckService.Name = "ECheckService";
			this.ECheckService.Size = new System.Drawing.Size(1008, 19);
			this.ECheckService.TabIndex = 102;
			this.ECheckService.Tag = "";
			this.ECheckService.Text = "STRCMN_ENABLED";
			this.tabPage6.Controls.Add(this.ENUDAutosaveMinutes);
			this.tabPage6.Controls.Add(this.ULBLMinutes);
			this.tabPage6.Controls.Add(this.EATBXAutosaveText);
			this.tabPage6.Controls.Add(this.ULBLAutosaveText);
			this.tabPage6.Controls.Add(this.EACheckNotify);
			this.tabPage6.Location = new System.Drawing.Point(4, 25);
			this.tabPage6.Name = "tabPage6";
			this.tabPage6.Size = new System.Drawing.Size(602, 256);
			this.tabPage6.TabIndex = 6;
			this.tabPage6.Text = "STRAUTOSAVE";
			this.tabPage6.UseVisualStyleBackColor = true;
			this.ENUDAutosaveMinutes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ENUDAutosaveMinutes.Location = new System.Drawing.Point(6, 75);
			this.ENUDAutosaveMinutes.Maximum = new decimal(new int[] {
																		 365,
																		 0,
																		 0,
																		 0});
			this.ENUDAutosaveMinutes.Minimum = new decimal(new int[] {
																		 1,
																		 0,
																		 0,
																		 0});
			this.ENUDAutosaveMinutes.Name = "ENUDAutosaveMinutes";
			this.ENUDAutosaveMinutes.Size = new System.Drawing.Size(1012, 22);
			this.ENUDAutosaveMinutes.TabIndex = 110;
			this.ENUDAutosaveMinutes.Value = new decimal(new int[] {
																	   10,
																	   0,
																	   0,
																	   0});
			this.ULBLMinutes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLMinutes.Location = new System.Drawing.Point(6, 54);
			this.ULBLMinutes.Name = "ULBLMinutes";
			this.ULBLMinutes.Size = new System.Drawing.Size(1012, 19);
			this.ULBLMinutes.TabIndex = 109;
			this.ULBLMinutes.Tag = "";
			this.ULBLMinutes.Text = "STRMINUTES";
			this.EATBXAutosaveText.AcceptsReturn = true;
			this.EATBXAutosaveText.AcceptsTab = true;
			this.EATBXAutosaveText.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXAutosaveText.Location = new System.Drawing.Point(6, 137);
			this.EATBXAutosaveText.Multiline = true;
			this.EATBXAutosaveText.Name = "EATBXAutosaveText";
			this.EATBXAutosaveText.Size = new System.Drawing.Size(714, 164);
			this.EATBXAutosaveText.TabIndex = 106;
			this.ULBLAutosaveText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLAutosaveText.Location = new System.Drawing.Point(6, 119);
			this.ULBLAutosaveText.Name = "ULBLAutosaveText";
			this.ULBLAutosaveText.Size = new System.Drawing.Size(697, 18);
			this.ULBLAutosaveText.TabIndex = 107;
			this.ULBLAutosaveText.Tag = "";
			this.ULBLAutosaveText.Text = "STRCMN_TEXT";
			this.EACheckNotify.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EACheckNotify.Checked = true;
			this.EACheckNotify.CheckState = System.Windows.Forms.CheckState.Checked;
			this.EACheckNotify.Location = new System.Drawing.Point(6, 18);
			this.EACheckNotify.Name = "EACheckNotify";
			this.EACheckNotify.Size = new System.Drawing.Size(1008, 19);
			this.EACheckNotify.TabIndex = 105;
			this.EACheckNotify.Tag = "";
			this.EACheckNotify.Text = "STRCMN_ENABLED";
			this.tabPage8.Controls.Add(this.ULBLNotifyStatus);
			this.tabPage8.Controls.Add(this.ECBXNotifyStatus);
			this.tabPage8.Controls.Add(this.ULBLQuoteReport);
			this.tabPage8.Controls.Add(this.ECBXQuoteReport);
			this.tabPage8.Controls.Add(this.EATBXQuoteText);
			this.tabPage8.Controls.Add(this.ULBLQuoteText);
			this.tabPage8.Controls.Add(this.ECHECKEnableNotification);
			this.tabPage8.Location = new System.Drawing.Point(4, 25);
			this.tabPage8.Name = "tabPage8";
			this.tabPage8.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage8.Size = new System.Drawing.Size(602, 256);
			this.tabPage8.TabIndex = 7;
			this.tabPage8.Text = "TABQUOTE";
			this.tabPage8.UseVisualStyleBackColor = true;
			this.ULBLNotifyStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLNotifyStatus.Location = new System.Drawing.Point(6, 119);
			this.ULBLNotifyStatus.Name = "ULBLNotifyStatus";
			this.ULBLNotifyStatus.Size = new System.Drawing.Size(696, 18);
			this.ULBLNotifyStatus.TabIndex = 151;
			this.ULBLNotifyStatus.Tag = "STRSTATUSNOTIFYWHEN";
			this.ULBLNotifyStatus.Text = "STRQUOTESTATUS";
			this.ULBLNotifyStatus.WrapText = false;
			this.ECBXNotifyStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECBXNotifyStatus.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			this.ECBXNotifyStatus.LimitToList = true;
			this.ECBXNotifyStatus.Location = new System.Drawing.Point(6, 137);
			this.ECBXNotifyStatus.MaxDropDownItems = 25;
			this.ECBXNotifyStatus.Name = "ECBXNotifyStatus";
			this.ECBXNotifyStatus.Size = new System.Drawing.Size(696, 24);
			this.ECBXNotifyStatus.TabIndex = 150;
			this.ECBXNotifyStatus.Tag = "STRSTATUSNOTIFYWHEN";
			this.ULBLQuoteReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLQuoteReport.Location = new System.Drawing.Point(6, 54);
			this.ULBLQuoteReport.Name = "ULBLQuoteReport";
			this.ULBLQuoteReport.Size = new System.Drawing.Size(1440, 19);
			this.ULBLQuoteReport.TabIndex = 147;
			this.ULBLQuoteReport.Tag = "";
			this.ULBLQuoteReport.Text = "STRQUOTEREPORT";
			this.ECBXQuoteReport.AllowEmptySelection = false;
			this.ECBXQuoteReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECBXQuoteReport.Location = new System.Drawing.Point(6, 75);
			this.ECBXQuoteReport.Name = "ECBXQuoteReport";
			this.ECBXQuoteReport.Size = new System.Drawing.Size(697, 24);
			this.ECBXQuoteReport.TabIndex = 146;
			this.EATBXQuoteText.AcceptsReturn = true;
			this.EATBXQuoteText.AcceptsTab = true;
			this.EATBXQuoteText.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXQuoteText.Location = new System.Drawing.Point(6, 200);
			this.EATBXQuoteText.Multiline = true;
			this.EATBXQuoteText.Name = "EATBXQuoteText";
			this.EATBXQuoteText.Size = new System.Drawing.Size(697, 112);
			this.EATBXQuoteText.TabIndex = 100;
			this.ULBLQuoteText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLQuoteText.Location = new System.Drawing.Point(6, 181);
			this.ULBLQuoteText.Name = "ULBLQuoteText";
			this.ULBLQuoteText.Size = new System.Drawing.Size(713, 19);
			this.ULBLQuoteText.TabIndex = 101;
			this.ULBLQuoteText.Tag = "";
			this.ULBLQuoteText.Text = "STRCMN_TEXT";
			this.ECHECKEnableNotification.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ECHECKEnableNotification.Checked = true;
			this.ECHECKEnableNotification.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ECHECKEnableNotification.Location = new System.Drawing.Point(6, 18);
			this.ECHECKEnableNotification.Name = "ECHECKEnableNotification";
			this.ECHECKEnableNotification.Size = new System.Drawing.Size(671, 19);
			this.ECHECKEnableNotification.TabIndex = 99;
			this.ECHECKEnableNotification.Tag = "";
			this.ECHECKEnableNotification.Text = "STRCMN_ENABLED";
			this.EATBXName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.EATBXName.Location = new System.Drawing.Point(10, 28);
			this.EATBXName.Name = "EATBXName";
			this.EATBXName.Size = new System.Drawing.Size(610, 24);
			this.EATBXName.TabIndex = 0;
			this.ULBLName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.ULBLName.Location = new System.Drawing.Point(10, 9);
			this.ULBLName.Name = "ULBLName";
			this.ULBLName.Size = new System.Drawing.Size(583, 19);
			this.ULBLName.TabIndex = 92;
			this.ULBLName.Tag = "";
			this.ULBLName.Text = "STRCMN_NAME";
			this.errorProvider1.ContainerControl = this;
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.Name = "_RegionOptionsForm_Toolbars_Dock_Area_Left";
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 399);
			this._RegionOptionsForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.utmMain;
			this.utmMain.DesignerFlags = 1;
			this.utmMain.DockWithinContainer = this;
			this.utmMain.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			this.utmMain.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																		buttonTool1,
																		buttonTool2,
																		buttonTool3,
																		buttonTool4,
																		buttonTool5,
																		buttonTool6,
																		buttonTool7});
			ultraToolbar1.Text = "UltraToolbar1";
			this.utmMain.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																									ultraToolbar1});
			this.utmMain.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.utmMain.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			buttonTool8.SharedPropsInternal.AccessibleDescription = "Save record and close";
			appearance45.Image = global::GarroNex.Properties.Resources.SaveExit32;
			buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance45;
			appearance46.Image = global::GarroNex.Properties.Resources.SaveExit16;
			buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance46;
			buttonTool8.SharedPropsInternal.Caption = "SAVE_AND_EXIT";
			appearance47.Image = global::GarroNex.Properties.Resources.RecordHistory32;
			buttonTool9.SharedPropsInternal.AppearancesLarge.Appearance = appearance47;
			appearance48.Image = global::GarroNex.Properties.Resources.RecordHistory16;
			buttonTool9.SharedPropsInternal.AppearancesSmall.Appearance = appearance48;
			buttonTool9.SharedPropsInternal.Caption = "RECORD HISTORY";
			buttonTool10.SharedPropsInternal.Caption = "SAVE_ONLY";
			buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			appearance49.Image = global::GarroNex.Properties.Resources.SaveNew32;
			buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance49;
			appearance50.Image = global::GarroNex.Properties.Resources.SaveNew16;
			buttonTool11.SharedPropsInternal.AppearancesSmall.Appearance = appearance50;
			buttonTool11.SharedPropsInternal.Caption = "SAVE_AND_NEW";
			buttonTool12.SharedPropsInternal.Caption = "EXIT";
			buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			appearance51.Image = global::GarroNex.Properties.Resources.Delete32;
			buttonTool13.SharedPropsInternal.AppearancesLarge.Appearance = appearance51;
			appearance52.Image = global::GarroNex.Properties.Resources.Delete16;
			buttonTool13.SharedPropsInternal.AppearancesSmall.Appearance = appearance52;
			buttonTool13.SharedPropsInternal.Caption = "DELETE_AND_EXIT";
			appearance53.Image = global::GarroNex.Properties.Resources.Wiki32;
			buttonTool14.SharedPropsInternal.AppearancesLarge.Appearance = appearance53;
			appearance54.Image = global::GarroNex.Properties.Resources.Wiki16;
			buttonTool14.SharedPropsInternal.AppearancesSmall.Appearance = appearance54;
			buttonTool14.SharedPropsInternal.Caption = "WIKI_PAGE";
			this.utmMain.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							 buttonTool8,
																							 buttonTool9,
																							 buttonTool10,
																							 buttonTool11,
																							 buttonTool12,
																							 buttonTool13,
																							 buttonTool14});
			this.utmMain.UseLargeImagesOnToolbar = true;
			this.utmMain.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.RegionInfoForm_ToolClick);
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(624, 43);
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.Name = "_RegionOptionsForm_Toolbars_Dock_Area_Right";
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 399);
			this._RegionOptionsForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.utmMain;
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.Name = "_RegionOptionsForm_Toolbars_Dock_Area_Top";
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(624, 43);
			this._RegionOptionsForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.utmMain;
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 442);
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.Name = "_RegionOptionsForm_Toolbars_Dock_Area_Bottom";
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(624, 0);
			this._RegionOptionsForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.utmMain;
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(624, 442);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.EABakean);
			this.Controls.Add(this._RegionOptionsForm_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._RegionOptionsForm_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._RegionOptionsForm_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._RegionOptionsForm_Toolbars_Dock_Area_Top);
			this.MinimumSize = new System.Drawing.Size(600, 422);
			this.Name = "RegionInfoForm";
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.RegionInfoForm_Closing);
			this.Load += new System.EventHandler(this.RegionInfoForm_Load);
			this.SizeChanged += new System.EventHandler(this.RegionInfoForm_SizeChanged);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXNotifyTemplate)).EndInit();
			this.tabControl1.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.tabPage1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXHelpText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXNotifyTo)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckEnabled)).EndInit();
			this.tabPage2.ResumeLayout(false);
			this.tabPage2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXConfirmSavedText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckConfirmSave)).EndInit();
			this.tabPage3.ResumeLayout(false);
			this.tabPage3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATXTError)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckError)).EndInit();
			this.tabPage7.ResumeLayout(false);
			this.tabPage7.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.EATBXMessageText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckMessage)).EndInit();
			this.tabPage4.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.UltraWinGrid)).EndInit();
			this.tabPage5.ResumeLayout(false);
			this.tabPage5.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXServiceReport)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckServiceReport)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXServiceText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECheckService)).EndInit();
			this.tabPage6.ResumeLayout(false);
			this.tabPage6.PerformLayout();
			this.ENUDAutosaveMinutes.EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXAutosaveText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EACheckNotify)).EndInit();
			this.tabPage8.ResumeLayout(false);
			this.tabPage8.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ECBXNotifyStatus)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECBXQuoteReport)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXQuoteText)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ECHECKEnableNotification)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.EATBXName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
			this.utmMain.EndInit();
			this.ResumeLayout(false);

		}
		#endregion  Windows Form Designer generated code
	


		//This loads the data, optionally customizes the OnLoad form, if any general user message for form open
		private void RegionInfoForm_Load(object sender, System.EventArgs e)
		{
			// The wait cursor is restored near the end of Load, but not on the early return when
			// the user lacks rights.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			// The form is hidden while loading and only shown at the end, so the user does not see
			// controls being bound and resized.
			this.Visible=false;

			// The window icon is taken from the project resources.
			this.Icon=GarroNex.Properties.Resources.Region16icon;		

			//escape out if no rights yo
			if(GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.Region") < 2)
			{
				// Reached when the region right is below 2; the message names the region form by
				// its localized title.
				System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("STRERRORRIGHTVIEWFORM01"), Util._ControlText.GetLocalizedText("FORMTITLEREGION")));
				// Returning here skips hooking Application.Idle; the Closing handler still removes
				// the handler, which does no harm when it was never added.
				this.Close();return;
			}

			// PopulatePickLists reads Region for the currently selected report IDs, so Region must
			// already be set at this point.
			PopulatePickLists();
			// Binding needs the pick lists filled first, so the combo values resolve to items
			// already present.
			BindData();
			// Runs after binding because it reads Region.CanWiki and locks the grid that BindData
			// has just filled.
			PopulateObjectSpecificControls();
			//Load saved form customization
			Util.LoadFormCustomization("RegionInfoForm", this, utmMain, false);
			
			//Plugin insert for menu, sets router datasource and creates a sub menu for plugins that can apply to this object type
			Util.PluginInsertMenu(utmMain, new Util.PluginMenuOptionData(true, GARRATO.GarroNex.BLL.RootObjectTypes.Region, Region, null));
			// Adds the localization helper entries to the toolbar before the form's own texts are
			// localized on the next line.
			Util.LocalizeHelperInsertMenu(utmMain, this);
			Util.Localize(this);
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			// Runs after the saved form customization has been applied, just before the form is
			// shown.
			Util.EnsureFormVisible(this);
			//Set idle event handler for window
			System.Windows.Forms.Application.Idle+=new EventHandler(this.OnIdle);
			Visible = true;
		}
		
		
		//Do before close tasks and cleanup
		private void RegionInfoForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//Check to see if exitWithoutAsking is turned on or not
			if(!ExitWithoutAsking)
			{
				//If not, check if needs saving or can't leave for some other reason.
				if(!RecordActionPossible(RecordActionType.PromptToSave))
				{
					// Cancelling the close keeps the form open with the record unchanged, for
					// instance when the user picks Cancel in the save prompt.
					e.Cancel=true;
					return;
				}
			}
			//remove handler and save
			Application.Idle-=new EventHandler(this.OnIdle);
			// Saved on every close that is not cancelled, under the same key that Load passes to
			// LoadFormCustomization.
			Util.SaveFormCustomization("RegionInfoForm", this, utmMain, false);

		}
		
		
		//Handle toolbar clicks
		private void RegionInfoForm_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// The cases match the ButtonTool keys created in InitializeComponent; a key not listed
			// here, such as one from a plugin menu entry, does nothing.
			switch(e.Tool.Key)
			{
				case "SAVE_AND_EXIT":
					// The result is ignored because on success RecordActionPossible closes the
					// form itself, and on failure the form stays open.
					RecordActionPossible(RecordActionType.SaveAndExit);					
					break;
				case "RECORD HISTORY":
					// This reads Region directly, so the form must be given a region before it is
					// shown.
					RecordHistoryForm rh=new RecordHistoryForm(Region.Creator,Region.Modifier, Region.Created, Region.Modified);
					System.Windows.Forms.DialogResult dr=rh.ShowDialog();
					// A form shown with ShowDialog is not disposed when it closes, so it is
					// disposed here explicitly.
					rh.Dispose();
					break;				
				case "SAVE_ONLY":
					bool b=RecordActionPossible(RecordActionType.SaveOnly);					
					break;
				case "SAVE_AND_NEW":
					bool b1=RecordActionPossible(RecordActionType.SaveAndNew);					
					break;
				case "EXIT":
				   // Goes through the Closing handler, so unsaved changes still prompt.
				   this.Close();
					break;
				case "DELETE_AND_EXIT":
					bool b2=RecordActionPossible(RecordActionType.DeleteAndExit);					
					break;
				case "WIKI_PAGE":
					// Opens the wiki page for this region by its ID.
					Util.OpenWikiPage(GARRATO.GarroNex.BLL.RootObjectTypes.Region, Region.ID, false);
					break;
			}		
		}
		//Sets the form title from the object name
		private void RefreshTitle()
		{
			// If Name is empty, the window title is empty too.
			this.Text=Region.Name;
		}
		private void OnIdle(object sender, EventArgs e)
		{
			// Because this runs on every idle, the title keeps pace with the name box without any
			// change event.
			RefreshTitle();
		}

		//Enable secure tabs and such
		private void PopulateObjectSpecificControls()
		{
			// Load has already returned for values below 2, so here the right is at least 2; for
			// example, 3 gives an editable form without delete, and 2 gives a read-only form.
			bool CanDelete=GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.Region")==4;
			bool ReadOnly=GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.Region")<3;

			// Deleting needs the highest right, 4, while the three save buttons need 3 or more.
			utmMain.Tools["DELETE_AND_EXIT"].SharedProps.Visible=CanDelete;
			utmMain.Tools["SAVE_AND_EXIT"].SharedProps.Visible=!ReadOnly;
			utmMain.Tools["SAVE_AND_NEW"].SharedProps.Visible=!ReadOnly;
			utmMain.Tools["SAVE_ONLY"].SharedProps.Visible=!ReadOnly;
			// EXIT is always hidden; closing uses the window, the hot key or the other buttons.
			utmMain.Tools["EXIT"].SharedProps.Visible=false;

			// The wiki button follows the region's own CanWiki flag rather than the user's right.
			utmMain.Tools["WIKI_PAGE"].SharedProps.Visible=Region.CanWiki;

			// In read-only mode the name box is disabled here, and the grid is locked on the next
			// line.
			this.EATBXName.Enabled=!ReadOnly;

			// The grid is locked together with the other fields when the user only has view
			// rights.
			Util.SetAccessOnGrid(ReadOnly, this.UltraWinGrid,ReadOnly);
		}

		//DataBind
		private void BindData()
		{
			//error provider
			Region.GetBrokenRulesCollection().ListChanged+=new System.ComponentModel.ListChangedEventHandler(this.OnBrokenRulesCollectionChanged);				
			
			//Bind form
			Util.BindField(this.EATBXName, "Text", Region,"Name");
			// Each BindField names the Region property as a string, so the string must match the
			// property name exactly or that field will not bind.
			Util.BindField(this.ECheckEnabled, "Checked", Region, "Enabled");
			Util.BindField(this.EATBXNotifyTo, "Text", Region, "NotifyTo");
			Util.BindField(this.EATBXHelpText, "Text", Region, "HelpText");
			Util.BindField(this.ECheckConfirmSave, "Checked", Region, "EnableSaveConfirmation");
			Util.BindField(this.EATBXConfirmSavedText, "Text", Region, "SavedConfirmationMessageText");
			Util.BindField(this.ECheckError, "Checked", Region, "EnableErrorText");
			Util.BindField(this.EATXTError, "Text", Region, "ErrorText");
			Util.BindField(this.ECheckMessage, "Checked", Region, "EnableMessageText");
			Util.BindField(this.EATBXMessageText, "Text", Region, "MessageText");
			Util.BindField(this.ECheckService, "Checked", Region, "EnableServiceNotification");
			Util.BindField(this.ECheckServiceReport, "Checked", Region, "AttachServiceReport");
			Util.BindField(this.EATBXServiceText, "Text", Region, "ServiceText");
			// Binds to the combo's Value, so the region's ServiceReportID has to be one of the
			// report IDs added in PopulatePickLists for a name to show.
			Util.BindField(this.ECBXServiceReport, "Value", Region, "ServiceReportID");
			Util.BindField(this.EACheckNotify, "Checked", Region, "AllowRegionStatusNotification");
			Util.BindField(this.EATBXAutosaveText, "Text", Region, "AutosaveText");
			Util.BindField(this.ENUDAutosaveMinutes, "Value", Region, "AutosaveMinutes");
			Util.BindField(this.ECHECKEnableNotification, "Checked", Region, "AllowWorkorderStatusNotification");
			Util.BindField(this.ECBXQuoteReport, "Value", Region, "QuoteReportID");
			// The combo holds WorkorderQuoteStatusTypes values, and LimitToList keeps the user to
			// those entries.
			Util.BindField(this.ECBXNotifyStatus, "Value", Region, "NotifyStatusID");
			Util.BindField(this.EATBXQuoteText, "Text", Region, "QuoteText");
			// The grid is bound to the region's WoStatusNotifyItems list.
			this.UltraWinGrid.DataSource=Region.WoStatusNotifyItems;
			// Binds the off-screen check box like the other fields.
			Util.BindField(this.EABakean, "Checked", Region, "BaKeanEnabled");

			//initially display broken rules if necessary
			OnBrokenRulesCollectionChanged(null, null);
		}

		//Refresh error provider list
		private void OnBrokenRulesCollectionChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
		{
			// Called with null arguments from BindData for the first display; the arguments are
			// not used.
			Util.BrokenRuleFeedback(this, Region, errorProvider1);
		}
		
		/// <summary>
		/// Must be set before the form loads; setting it later swaps the reference without
		/// rebinding the controls.
		/// </summary>
		public GARRATO.GarroNex.BLL.Region RegionToEdit
		{
			get {return Region;}
			// No check is made here; a null value causes failures later in Load.
			set {Region=value;}

		}
		
		/// <summary>
		/// Read-only for callers and checked after the form closes; it reports a save or delete,
		/// not merely edits.
		/// </summary>
		public bool ChangesMade
		{
			get {return mChangesMade;}
		}
		
		
		#region recordAction
		//PERFORM THE ACTION
		//Handles the action with prompting as necessary and attempts to leave the record in the desired state
		//return false if it couldn't do it 
		private bool RecordActionPossible(RecordActionType action)
		{
			// Focus is moved off the editors first so the value being typed is pushed into the
			// bound region before it is checked or saved.
			ULBLName.Focus();		
			// Every case returns, so the final return false is reached only for an action value
			// that has no case.
			switch (action)
			{
//////////////
				case RecordActionType.DeleteAndExit:
					//delete and close	
					if (Region.ID==new Guid("00000000-0000-0000-0000-000000000000"))
					{
						//Prompt no cant do no good
						System.Windows.Forms.DialogResult dr=System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("STRERRCANTDElETESPECIAL"), Util._ControlText.GetLocalizedText("FORMTITLEREGION")));
						// The delete stops here after the message, with the form left open.
						return false;
					}
						
					//prompt for no default on this before deletion
					DialogResult result;
					// Any answer other than Yes returns false and leaves the record untouched.
					result=Util.PromptForDelete();
					if(result==DialogResult.Yes)
					{
						try
						{
							// Deletes by ID through a static call, not through the bound instance.
							GARRATO.GarroNex.BLL.Region.DeleteItem(Region.ID);				
						}
						catch(System.Exception e)
						{
							// A failed delete leaves the form open and the record in place.
							Util.ReportSQLError(e);
							// Returning false keeps the form open so the user can retry or close.
							return false;
						}
						// ExitWithoutAsking is set before Close so the Closing handler does not
						// prompt to save a record that has just been deleted.
						ExitWithoutAsking=true;	 						 
						this.Close(); 
						// Set after Close returns, which is still in time because the caller reads
						// the field once the form is gone.
						mChangesMade=true;
						//can't return false any more, because it's deleted, nothing to go back to
						return true;						
					}
					else
					{
						// Declining the delete prompt keeps the form open.
						return false;
						
					}

//////////////
				case RecordActionType.SaveAndExit:							
					//save and close
					if(Region.IsSavable==true)
					{
						// ApplyEdit closes the pending edit before Save so the bound values are
						// part of what is written.
						Region.ApplyEdit();
						// The saved instance that Save returns is not kept, since the form closes
						// right after.
						Region.Save();
						ExitWithoutAsking=true;
						mChangesMade=true;
						this.Close();
						return true;
					}
					else
					{
						// IsSavable is false either because nothing changed or because rules are
						// broken; only the dirty case needs a prompt.
						if(Region.IsDirty==true)
						{
							// Answering Yes drops the unsaved, invalid changes and closes; any
							// other answer keeps the form open.
							result=Util.PromptForBrokenRulesCancelSave();
							// Yes closes and discards the edits; any other answer keeps the form
							// open so the broken rules can be fixed.
							if(result==DialogResult.Yes)
							{
								ExitWithoutAsking=true;
								this.Close();																
								return true;
							}
							else
							{
								//return false ie cancel exit
								return false;
							}
						}
						else
						{
							// A clean record just closes with no prompt.
							ExitWithoutAsking=true;
							this.Close();
							return true;
						}
					}
//////////////
				case RecordActionType.SaveAndNew:			
					//clone	
					if(Region.IsSavable==true)
					{
						// The saved record is written and then replaced by a blank one in
						// CloneItem, so the Save result is not needed.
						Region.ApplyEdit();
						Region.Save();
						CloneItem();
						mChangesMade=true;
						return true;
					}
					else
					{
						if(Region.IsDirty==true)
						{
							// Uses the same prompt as the SaveAndExit case, but Yes starts a new
							// region instead of closing.
							result=Util.PromptForBrokenRulesCancelSave();
							if(result==DialogResult.Yes)
							{
								// Yes here discards the invalid edits and starts a new blank
								// region without saving.
								CloneItem();
							   return true;
							}
							else
							{
								//return false ie cancel exit
								return false;
							}
						}
						else
						{
							// With no changes, the form moves on to a blank region without saving.
							CloneItem();
							return true;
						}
					}
//////////////
				case RecordActionType.SaveOnly:
					//save only				
					if(Region.IsSavable==true)
					{
						// ApplyEdit runs before Save here, just as in the other save paths.
						Region.ApplyEdit();
						// Save returns the saved object, so the field is replaced and BindData is
						// called again to point the controls and broken-rule handler at the new
						// instance.
						Region=(GARRATO.GarroNex.BLL.Region) Region.Save();
						// Rebinding also subscribes OnBrokenRulesCollectionChanged to the new
						// instance's broken rules list and resets the grid's data source.
						BindData();
						mChangesMade=true;
						return true;
					}
					else
					{
						// An unsavable region still reports success, so SaveOnly never blocks the
						// caller.
						return true;
					}
//////////////
				case RecordActionType.PromptToSave:
					//saves or prompts selectively to cover all contingencies 
					if(Region.IsDirty==true)
					{
						// Only a dirty record prompts; a clean one falls to the final return true
						// and closes at once.
						result=Util.PromptForSave();
						// Cancel stops the close; No falls through to the final true so the form
						// closes without saving.
						if(result==DialogResult.Cancel)
						{
							return false;
						}
						// Yes tries to save; if the region cannot be saved, the broken-rules
						// prompt below decides whether to close anyway.
						if(result==DialogResult.Yes)
						{	
							if(Region.IsSavable==true)
							{
								Region.ApplyEdit();
								Region.Save();
								mChangesMade=true;
								return true;
							}
							else
							{
								if(Region.IsDirty==true)
								{
									result=Util.PromptForBrokenRulesCancelSave();
									if(result==DialogResult.Yes)
									{
										// Yes in the broken-rules prompt lets the close go ahead
										// without saving the invalid edits.
										return true;
									}
									else
									{
										//return false ie cancel exit
										return false;
									}
								}
								else
								{
									// This branch is reached only when the record is not dirty,
									// and it lets the close go ahead.
									return true;
								}
							}
						}
					}					
					// Reached for a clean record or when the user answered No, so the close goes
					// ahead unsaved.
					return true;
//////////////	
			}
			// Only reached for an action not handled above.
			return false;
		}

		//Helpers for leaving and staying with actions:
		private void CloneItem()
		{
			//Used for SaveNew to switch the read copy 
			//with a blank one of the same type
			try
			{
				// A failure to create the new item is shown to the user and the form keeps the old
				// region.
				Region = GARRATO.GarroNex.BLL.Region.NewItem();
                //rebind form
                BindData();
			}
			catch(System.Exception e)
			{
				// Any failure from NewItem or BindData ends here; Region may already point at the
				// new item if only BindData failed.
				System.Windows.Forms.DialogResult result;
				// Shows the exception message followed by its source on a new line.
				result=System.Windows.Forms.MessageBox.Show(e.Message + "\r\nSource: " + e.Source);
				
			}		
			
		}
#endregion //recordAction


		#region FieldAndStatusNotification
		private void PopulatePickLists()
		{

			// Overrides the designer setting of false so the combo can be left with no report
			// selected.
			ECBXServiceReport.AllowEmptySelection=true;
			// Lists the reports registered under the two work order service report keys; the quote
			// combo below uses the quote keys.
			GARRATO.GarroNex.BLL.ReportPickList rpl=GARRATO.GarroNex.BLL.ReportPickList.GetList(GARRATO.GarroNex.BLL.WorkorderServiceList.ReportKey, GARRATO.GarroNex.BLL.WorkorderServiceDetailedReportData.ReportKey, false);
			foreach(GARRATO.GarroNex.BLL.ReportPickList.ReportPickListInfo rpli in rpl)
			{
				// Active reports are always listed; an inactive one is listed only when its ID
				// equals the region's NotifyWOClosedRPT.
				if(rpli.Active)
					ECBXServiceReport.Items.Add(rpli.ID, rpli.Name);			
				else if(rpli.ID==(this.Region.NotifyWOClosedRPT))
				{
					//If deactivated and currently selected, add it as a deactivated item
					Infragistics.Win.ValueListItem vli=ECBXServiceReport.Items.Add(rpli.ID, rpli.Name);
					// Grey text marks the kept inactive report so it still shows a name but stands
					// out from the active ones.
					vli.Appearance.ForeColor=System.Drawing.SystemColors.GrayText;
				}
					
			}

			// Same pattern as the service report combo, with inactive reports kept only when they
			// match NotifyQuoteStatusRPT.
			ECBXQuoteReport.AllowEmptySelection=true;
			GARRATO.GarroNex.BLL.ReportPickList rpl1=GARRATO.GarroNex.BLL.ReportPickList.GetList(GARRATO.GarroNex.BLL.WorkorderQuoteList.ReportKey, GARRATO.GarroNex.BLL.WorkorderQuoteDetailedReportData.ReportKey, false);
			foreach(GARRATO.GarroNex.BLL.ReportPickList.ReportPickListInfo rpli in rpl1)
			{
				if(rpli.Active)
					ECBXQuoteReport.Items.Add(rpli.ID, rpli.Name);			
				else if(rpli.ID==(this.Region.NotifyQuoteStatusRPT))
				{
					//If deactivated and currently selected, add it as a deactivated item
					Infragistics.Win.ValueListItem vli=ECBXQuoteReport.Items.Add(rpli.ID, rpli.Name);
					// The kept inactive quote report is greyed the same way.
					vli.Appearance.ForeColor=System.Drawing.SystemColors.GrayText;
				}
					
			}


			// The add order does not fix the display order, because the designer sets the picker's
			// SortStyle to AscendingByValue, which sorts by token.
			AddWikiHelpItem("WorkorderAddress");
			AddWikiHelpItem("TABWORKORDER");
			AddWikiHelpItem("WorkorderCustomerEquipment");
			AddWikiHelpItem("WorkorderDescription");
			AddWikiHelpItem("WorkorderDueDate");
            AddWikiHelpItem("WorkorderEmailAddress");
            AddWikiHelpItem("WorkorderFullAddress");
			AddWikiHelpItem("WorkorderItemDays");
			AddWikiHelpItem("WorkorderItemExpenses");
			AddWikiHelpItem("WorkorderItemIndicator");

			// NotSet comes first and uses the shared no-selection text, so a region without a
			// quote notify status still shows a readable choice.
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.NotSet, Util.NoSelectionString);
			// Each remaining status is shown by the localized label for its enum name.
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.InProgress, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.InProgress"));
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.NotAwarded2, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.NotAwarded2"));
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.Submitted, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.Submitted"));
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.New, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.New"));
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.NotAwarded, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.NotAwarded"));
			ECBXNotifyStatus.Items.Add(GARRATO.GarroNex.BLL.WorkorderQuoteStatusTypes.Awarded, Util._ControlText.GetLocalizedText("WorkorderQuoteStatusTypes.Label.Awarded"));

		}

#pragma warning disable IDE1006 // Naming Styles
		/// <summary>
		/// Despite its name, this only adds one token to the template picker; nothing here opens a
		/// wiki page.
		/// </summary>
		private void AddWikiHelpItem(string StringKey)
#pragma warning restore IDE1006 // Naming Styles
		{
			// The stored value is the bare token, e.g. "<<WorkorderDueDate>>", which is what gets
			// inserted into text; the shown text adds " = " and the localized name.
			this.ECBXNotifyTemplate.Items.Add("<<" + StringKey + ">>", "<<" + StringKey + ">> = " + Util._ControlText.GetLocalizedText(StringKey));
		}

		private void ECBXServiceReport_NeedMoreData()
		{
		}
        #endregion FieldAndStatusNotification

		#region TemplatePicker
		private void tabControl1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Tab changes trigger a width reflow as well as size changes, so all pages use the tab
			// control's current width.
			ResizeFormControlsLayout();
			// The template picker stays hidden until the user first changes tab, so it is not
			// shown on the first tab at load.
			ECBXNotifyTemplate.Visible=true;
		}
		//Insert the selected template field into the text of the current tab
		private void EABtnNotifyTemplate_EditorButtonClick(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
		{
			// Clicking the button with nothing selected does nothing.
			if(ECBXNotifyTemplate.SelectedItem==null)
				return;
			// t collects the multiline editor on the current tab; it stays null when there is
			// nowhere to insert.
			Infragistics.Win.UltraWinEditors.UltraTextEditor t=null;
			// Each case index matches the order the pages were added to tabControl1 (1, 2, 3, 7,
			// 4, 5, 6, 8), not the page names, so reordering the tabs means renumbering these
			// cases.
			switch(this.tabControl1.SelectedIndex)
			{
				// The first tab holds only single-line address and help fields, so no template
				// field is inserted there.
				case 0:
					return;				
				case 1:
					t=this.EATBXConfirmSavedText;
					break;
				case 2:
					t=this.EATXTError;
					break;
				case 3:
					t=this.EATBXMessageText;
					break;
				case 4:
					if(this.UltraWinGrid.ActiveCell!=null)
					{
						if(this.UltraWinGrid.ActiveCell.Column.Key=="EmailSubject")
						{
							// The subject cell may hold DBNull or null once text columns are made
							// nullable, so ToString here yields an empty string, or throws if the
							// value is null; the picked field is padded with spaces on both sides,
							// e.g. "Done" becomes "Done <<WorkorderDueDate>> ".
							string S=this.UltraWinGrid.ActiveCell.Value.ToString();
							S=S + " " + ECBXNotifyTemplate.SelectedItem.DataValue.ToString() + " ";
							// The new string replaces the whole cell value, so the token goes
							// after the existing subject text rather than at the caret.
							this.UltraWinGrid.ActiveCell.Value=S;
							return;
						}
					}
					// With no active subject cell on the grid tab, t stays null and nothing is
					// inserted.
					break;
				case 5:
					t=this.EATBXServiceText;
					break;
				case 6:
					t=this.EATBXAutosaveText;
					break;
				case 7:
					t=this.EATBXQuoteText;
					break;
			}
			// AppendText always adds at the end, not at the caret; for example, "Hi" becomes "Hi
			// <<WorkorderDueDate>> ".
			if(t!=null)
				t.AppendText(" " + ECBXNotifyTemplate.SelectedItem.DataValue.ToString() + " ");
		}

		#endregion


		//Handle special esc button press :
		protected override bool ProcessCmdKey(ref Message msg,Keys keyData)
		{
			//Don't do special handling unless the modifier keys are pressed
			Keys modifierKeys=Control.ModifierKeys;
			// Without a modifier, key handling goes straight to the base class so plain Esc and
			// typing act as normal.
			if(modifierKeys==0)
				return base.ProcessCmdKey(ref msg, keyData);
			
			//Check for a hot key
			HotKeyAction act=Util.HotKeys(keyData);

			// Only the CloseForm hot key is handled here; every other combination goes to the base
			// class.
			if(act==HotKeyAction.CloseForm)
			{	
				// Close goes through the Closing handler, so a dirty record still prompts before
				// the form shuts.
				Close();
				return true;
			}
			return base.ProcessCmdKey(ref msg, keyData);					
		}

        /// <summary>
        /// Runs whenever the grid gets a data source, which happens again after each rebind, so the
        /// columns and value lists are rebuilt each time.
        /// </summary>
        private void RegionOptionsForm_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
		{
			//First hide all columns
			foreach(Infragistics.Win.UltraWinGrid.UltraGridColumn c in this.UltraWinGrid.DisplayLayout.Bands[0].Columns)
			{
				// Hiding every column first means any extra property on the notify items stays out
				// of view; only the four columns set below are shown.
				c.Hidden=true;
			}
			//Notify date
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["UpdateDate"].Header.Caption=Util._ControlText.GetLocalizedText("STRCMN_TIMESTAMP");
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["UpdateDate"].Hidden=false;
			//Email subject
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["EmailSubject"].Header.Caption=Util._ControlText.GetLocalizedText("STRSUBJECT");
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["EmailSubject"].Hidden=false;

			//Status
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].Header.Caption=Util._ControlText.GetLocalizedText("TABWORKORDER");
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].Hidden=false;
			//Report
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].Header.Caption=Util._ControlText.GetLocalizedText("REPORTTITLE");
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].Hidden=false;

			// Lets the subject column wrap and grow while it is edited; the growth is capped in
			// UltraWinGrid_BeforeAutoSizeEdit.
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["EmailSubject"].CellMultiLine=Infragistics.Win.DefaultableBoolean.True;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["EmailSubject"].AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["EmailSubject"].VertScrollBar=true;
		

			// This runs after the visible columns are set up and before the value lists are
			// rebuilt.
			this.UltraWinGrid.DisplayLayout.ValueLists.Clear();
			// Makes the grid's text columns nullable; it runs after the layout's value lists are
			// cleared and before the status and report lists are built.
			Util.SetTextColumnsNullable(this.UltraWinGrid);
			
			//Status stuff:
			UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].ValueList=null;			
			// A new list is built on every layout pass rather than reused, so it reflects the
			// current work order statuses.
			Infragistics.Win.ValueList StatusList=new Infragistics.Win.ValueList();
			// Guid.Empty is the no-selection entry, so a blank status or report is a value the
			// DropDownValidate style accepts.
			StatusList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
			GARRATO.GarroNex.BLL.WorkorderStatusPickList woStatusHelpers=GARRATO.GarroNex.BLL.WorkorderStatusPickList.GetList();
			foreach(GARRATO.GarroNex.BLL.WorkorderStatusPickList.WorkorderStatusPickListInfo woStatusHelper in woStatusHelpers)
			{
				Infragistics.Win.ValueListItem vli=StatusList.ValueListItems.Add(woStatusHelper.ID, woStatusHelper.Name);
				// Inactive statuses stay in the list so rows that already point at them still show
				// a name; grey marks them as not for new use.
				if(woStatusHelper.Active==false)
				{
					vli.Appearance.ForeColor=SystemColors.GrayText;
				}
			}
			// The list is sorted, so items do not stay in the order they were added.
			StatusList.SortStyle=Infragistics.Win.ValueListSortStyle.Ascending;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].ValueList=StatusList;
			// DropDownValidate accepts only values in the list, so a typed status must match an
			// entry.
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].Style=Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["WorkorderStatus"].AutoCompleteMode=Infragistics.Win.AutoCompleteMode.SuggestAppend;

			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].ValueList=null;
			Infragistics.Win.ValueList ReportList=new Infragistics.Win.ValueList();
			ReportList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
			// Uses the same report keys as the service report combo, but here every report is
			// listed, with inactive ones greyed.
			GARRATO.GarroNex.BLL.ReportPickList rpl2=GARRATO.GarroNex.BLL.ReportPickList.GetList(GARRATO.GarroNex.BLL.WorkorderServiceList.ReportKey, GARRATO.GarroNex.BLL.WorkorderServiceDetailedReportData.ReportKey, false);
			foreach(GARRATO.GarroNex.BLL.ReportPickList.ReportPickListInfo r2 in rpl2)
			{
				Infragistics.Win.ValueListItem v2=ReportList.ValueListItems.Add(r2.ID, r2.Name);
                if(!r2.Active)
                    v2.Appearance.ForeColor = SystemColors.GrayText;
			}
			ReportList.SortStyle=Infragistics.Win.ValueListSortStyle.Ascending;
			// Set only after the list is complete, which mirrors how the status column is done.
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].ValueList=ReportList;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].Style=Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			this.UltraWinGrid.DisplayLayout.Bands[0].Columns["ReportID"].AutoCompleteMode=Infragistics.Win.AutoCompleteMode.SuggestAppend;

            
		}

		private void UltraWinGrid_BeforeAutoSizeEdit(object sender, Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventArgs e)
		{
			// This assumes a cell is active whenever the grid starts an auto-size edit; the editor
			// is capped to the space between the cell's top-left corner and the grid's middle,
			// e.g. a 602 by 256 grid with the cell at (100, 30) gives width 301-5-100=196 and
			// height 128-20-30=78.
			Point p=this.UltraWinGrid.ActiveCell.GetUIElement().Rect.Location;
			e.StartWidth=(this.UltraWinGrid.Width/2) - 5 - p.X;
			e.StartHeight=(this.UltraWinGrid.Height/2) -20 - p.Y;
			// The maximum equals the start size, so the editor cannot grow beyond the first size
			// it is given.
			e.MaxHeight=e.StartHeight;
			e.MaxWidth=e.StartWidth;
		}

		private void UltraWinGrid_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
		{
			//Do our own but toss out the virtual
			this.Region.WoStatusNotifyItems.Add(this.Region);
			// Cancelling stops the grid from adding its own row; the row added to the region's
			// list on the line above appears through the data binding.
			e.Cancel=true;
		}
	

		//Size form controls based on form width but accounting for a few needed margins, this method is a bit cluttered but I always seem to need the pixel perfect placement for these things
		//so better to be clear instead of clever
		private void ResizeFormControlsLayout()
		{
			// Forty pixels are held back for the tab page border and the gap at each side, e.g. a
			// 610 wide tab control gives 570 wide fields.
			int ReflowTabWidth=this.tabControl1.Width - 40;
			// The designer widths, such as 837 and 1008, are wider than the 602-wide tab pages;
			// this pass resets them to the tab width. The grid is not listed because it is docked
			// to fill its page.
			this.ECheckEnabled.Width=ReflowTabWidth;
			this.ULBLNotifyTo.Width=ReflowTabWidth;
			this.EATBXNotifyTo.Width=ReflowTabWidth;
			this.ULBLHelpText.Width=ReflowTabWidth;
			this.EATBXHelpText.Width=ReflowTabWidth;
			this.ECheckConfirmSave.Width=ReflowTabWidth;
			this.ULBLConfirmSavedText.Width=ReflowTabWidth;
			this.EATBXConfirmSavedText.Width=ReflowTabWidth;
			this.ECheckError.Width=ReflowTabWidth;
			this.ULBLErrorFailed.Width=ReflowTabWidth;
			this.EATXTError.Width=ReflowTabWidth;
			this.ECheckMessage.Width=ReflowTabWidth;
			this.ULBLMessageText.Width=ReflowTabWidth;
			this.EATBXMessageText.Width=ReflowTabWidth;
			this.ECheckService.Width=ReflowTabWidth;
			this.ECheckServiceReport.Width=ReflowTabWidth;
			this.ECBXServiceReport.Width=ReflowTabWidth;
			this.ULBLServiceText.Width=ReflowTabWidth;
			this.EATBXServiceText.Width=ReflowTabWidth;
			this.EACheckNotify.Width=ReflowTabWidth;
			this.ULBLAutosaveText.Width=ReflowTabWidth;
			this.ULBLMinutes.Width=ReflowTabWidth;
			this.ENUDAutosaveMinutes.Width=ReflowTabWidth;
			this.EATBXAutosaveText.Width=ReflowTabWidth;
			this.ECHECKEnableNotification.Width=ReflowTabWidth;
			this.ULBLQuoteText.Width=ReflowTabWidth;
			this.EATBXQuoteText.Width=ReflowTabWidth;
			this.ULBLQuoteReport.Width=ReflowTabWidth;
			this.ECBXQuoteReport.Width=ReflowTabWidth;
			this.ULBLNotifyStatus.Width=ReflowTabWidth;
			this.ECBXNotifyStatus.Width=ReflowTabWidth;
		}
		private void RegionInfoForm_SizeChanged(object sender, System.EventArgs e)
		{
			// tabControl1 is anchored on all four sides, so it widens with the form; for example,
			// a form 100 pixels wider gives a 710 wide tab control and 670 wide fields.
			ResizeFormControlsLayout();		
		}

		
	}
}
