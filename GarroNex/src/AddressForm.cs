/*
 * A modal WinForms dialog that edits one Address business object. The caller sets AddressToEdit,
 * which begins an edit level, and may set CopyToAddressToEdit before showing the form. On Load the
 * pick lists are filled, the editors are data-bound to the address, and read-only mode is applied.
 * Toolbar clicks and the Closing event both go through TryDoOnClose or CancelEdit, so the edit is
 * applied or undone before the form goes away. Broken-rule changes on the address are shown
 * through the ErrorProvider.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.Misc;

namespace GarroNex
{
	/// <summary>
	/// AddressForm 的摘要说明。
	/// </summary>
	public class AddressForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox checkBox;
		private System.Windows.Forms.ErrorProvider errorProvider;
		/// <summary>
		/// Docks inside panel5. Its only toolbar is floating and set invisible, and its ToolClick
		/// handler has an empty body.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager windowsThemeManager;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea2;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea3;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea8;
		private System.Windows.Forms.Panel panel5;
		private Infragistics.Win.Misc.UltraLabel ultraLabel8;
		private Infragistics.Win.Misc.UltraLabel ultraLabel6;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkBox2;
		private Infragistics.Win.Misc.UltraLabel ultraLabel5;
		private Infragistics.Win.Misc.UltraLabel ultraLabel4;
		private Infragistics.Win.Misc.UltraLabel ultraLabel3;
		private Infragistics.Win.Misc.UltraLabel ultraLabel2;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor1;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
		private System.Windows.Forms.Panel panel1;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea7;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea6;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea5;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea4;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea9;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea10;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea11;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea ultraToolbarsDockArea12;
		/// <summary>
		/// Holds the main toolbar with the CopyAddress, History, Ok, Cancel and Mapping tools.
		/// Customizing, floating and hiding are turned off, and every click goes to
		/// ultraToolbarsManager1_ToolClick by tool key.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
		private Infragistics.Win.Misc.UltraButton zipIcon;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor2;
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor3;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor4;
		private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor1;
		private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboEditor2;
		private System.Windows.Forms.ComboBox addressStateTypeComboBox;
		private System.Windows.Forms.ComboBox addressRegionTypeComboBox;
		private System.Windows.Forms.ComboBox addressCountryTypeComboBox;
		private System.Windows.Forms.ComboBox addressCityTypeComboBox;
		/// <summary>
		/// Nothing in this class sets it back to false. Once set, any later close skips the save
		/// prompt.
		/// </summary>
		private bool formCloseEnforced;
		/// <summary>
		/// Assigned only through AddressToEdit. Most handlers dereference it directly.
		/// </summary>
		private Address _address;
		private Address _CopiedAddress;
		/// <summary>
		/// The constructor always overwrites this initial value.
		/// </summary>
		private bool _ReadOnly = true;
		/// <summary>
		/// Starts true and is never written in this class, so UnitHasAddress always returns true.
		/// checkBox2 is not bound to it.
		/// </summary>
		private bool _unitHasAddress = true;

		/// <summary>
		/// Physical shows the coordinates panel. IsUnit shows the unit-address checkbox. ReadOnly
		/// disables the editors in SetReadOnlyState.
		/// </summary>
		public AddressForm(Boolean Physical ,Boolean IsUnit ,Boolean ReadOnly)
		{
			//
			// Windows 窗体设计器支持所必需的
			//
			InitializeComponent();
			// InitializeComponent hides checkBox2, so it appears only for units.
			this.checkBox2.Visible = IsUnit;
			
			// This is only stored here. It takes effect when SetReadOnlyState runs during Load.
			_ReadOnly = ReadOnly;
			// panel5 holds the latitude, longitude and hemisphere editors. BindFields binds them
			// even when the panel is hidden.
			if(Physical) 
			{
				this.panel5.Visible = true;
			}
			else
			{
				this.panel5.Visible = false;
			}
		}

		/// <summary>
		/// 清理所有正在使用的资源。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// components owns the ErrorProvider and both toolbar managers, because they were
			// created with it as their container.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows 窗体设计器生成的代码
		/// <summary>
		/// 设计器支持所需的方法 - 不要使用代码编辑器修改
		/// 此方法的内容。
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = new Infragistics.Win.UltraWinToolbars.OptionSet("View_SelectedThemeOptionSet");
            Infragistics.Win.UltraWinToolbars.OptionSet optionSet2 = new Infragistics.Win.UltraWinToolbars.OptionSet("HistoryAction_SelectedHistoryActionOptionSet");
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MapToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool HistoryAction = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("HistoryAction");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool View = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("View");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("View");
            Infragistics.Win.UltraWinToolbars.StateButtonTool AnotherTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Office2003", "View_SelectedThemeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool Office2007Blue = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Office2007Blue", "View_SelectedThemeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool Office2007Blue1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Office2007Blue", "View_SelectedThemeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool Office2003 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Office2003", "View_SelectedThemeOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool HistoryHistory = new Infragistics.Win.UltraWinToolbars.StateButtonTool("History", "HistoryAction_SelectedHistoryActionOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool HistoryAction2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("HistoryAction", "HistoryAction_SelectedHistoryActionOptionSet");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("HistoryAction");
            Infragistics.Win.UltraWinToolbars.StateButtonTool ShowToolbarsOnTop2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("HistoryAction", "HistoryAction_SelectedHistoryActionOptionSet");
            Infragistics.Win.UltraWinToolbars.StateButtonTool History = new Infragistics.Win.UltraWinToolbars.StateButtonTool("History", "HistoryAction_SelectedHistoryActionOptionSet");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenuBar");
            Infragistics.Win.UltraWinToolbars.ButtonTool CopyAddress = new Infragistics.Win.UltraWinToolbars.ButtonTool("CopyAddress");
            Infragistics.Win.UltraWinToolbars.ButtonTool HistoryButton = new Infragistics.Win.UltraWinToolbars.ButtonTool("History");
            Infragistics.Win.UltraWinToolbars.ButtonTool Ok = new Infragistics.Win.UltraWinToolbars.ButtonTool("Ok");
            Infragistics.Win.UltraWinToolbars.ButtonTool Cancel = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool Mapping = new Infragistics.Win.UltraWinToolbars.ButtonTool("Mapping");
            Infragistics.Win.UltraWinToolbars.ButtonTool History1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("History");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Mapping");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool OkTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("Ok");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool CancelTool = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel");
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CopyAddress");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.checkBox = new System.Windows.Forms.CheckBox();
            this.windowsThemeManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.panel5 = new System.Windows.Forms.Panel();
            this.ultraComboEditor2 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraComboEditor1 = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ultraTextEditor4 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraTextEditor3 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel8 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraToolbarsDockArea7 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea6 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea5 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea4 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea2 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea3 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea8 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.panel1 = new System.Windows.Forms.Panel();
            this.addressRegionTypeComboBox = new System.Windows.Forms.ComboBox();
            this.addressCountryTypeComboBox = new System.Windows.Forms.ComboBox();
            this.addressCityTypeComboBox = new System.Windows.Forms.ComboBox();
            this.addressStateTypeComboBox = new System.Windows.Forms.ComboBox();
            this.ultraTextEditor2 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.zipIcon = new Infragistics.Win.Misc.UltraButton();
            this.checkBox2 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraTextEditor1 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.ultraToolbarsDockArea9 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea10 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea11 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsDockArea12 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.windowsThemeManager)).BeginInit();
            this.panel5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor3)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // checkBox
            // 
            this.checkBox.Location = new System.Drawing.Point(-422, 148);
            this.checkBox.Name = "checkBox";
            this.checkBox.Size = new System.Drawing.Size(56, 27);
            this.checkBox.TabIndex = 49;
            // 
            // windowsThemeManager
            // 
            this.windowsThemeManager.DesignerFlags = 1;
            this.windowsThemeManager.DockWithinContainer = this.panel5;
            this.windowsThemeManager.OptionSets.Add(optionSet1);
            this.windowsThemeManager.OptionSets.Add(optionSet2);
            this.windowsThemeManager.ShowFullMenusDelay = 500;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Floating;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.FloatingLocation = new System.Drawing.Point(877, 189);
            ultraToolbar1.FloatingSize = new System.Drawing.Size(122, 42);
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            HistoryAction,
            View});
            ultraToolbar1.Text = "MapToolbar";
            ultraToolbar1.Visible = false;
            this.windowsThemeManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            popupMenuTool2.SharedPropsInternal.Caption = "View";
            AnotherTool1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            Office2007Blue.Checked = true;
            Office2007Blue.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            popupMenuTool2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            AnotherTool1,
            Office2007Blue});
            Office2007Blue1.Checked = true;
            Office2007Blue1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            Office2007Blue1.OptionSetKey = "View_SelectedThemeOptionSet";
            Office2007Blue1.SharedPropsInternal.Caption = "Office2007Blue";
            Office2003.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            Office2003.OptionSetKey = "View_SelectedThemeOptionSet";
            Office2003.SharedPropsInternal.Caption = "Office2003";
            HistoryHistory.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            HistoryHistory.OptionSetKey = "HistoryAction_SelectedHistoryActionOptionSet";
            HistoryHistory.SharedPropsInternal.Caption = "History";
            HistoryAction2.Checked = true;
            HistoryAction2.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            HistoryAction2.OptionSetKey = "HistoryAction_SelectedHistoryActionOptionSet";
            HistoryAction2.SharedPropsInternal.Caption = "HistoryAction";
            popupMenuTool4.SharedPropsInternal.Caption = "HistoryAction";
            ShowToolbarsOnTop2.Checked = true;
            ShowToolbarsOnTop2.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            History.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayCheckmark;
            popupMenuTool4.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ShowToolbarsOnTop2,
            History});
            this.windowsThemeManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuTool2,
            Office2007Blue1,
            Office2003,
            HistoryHistory,
            HistoryAction2,
            popupMenuTool4});
            this.windowsThemeManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.windowsThemeManager_ToolClick);
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.ultraComboEditor2);
            this.panel5.Controls.Add(this.ultraComboEditor1);
            this.panel5.Controls.Add(this.ultraTextEditor4);
            this.panel5.Controls.Add(this.ultraTextEditor3);
            this.panel5.Controls.Add(this.ultraLabel8);
            this.panel5.Controls.Add(this.ultraLabel6);
            this.panel5.Controls.Add(this.ultraToolbarsDockArea7);
            this.panel5.Controls.Add(this.ultraToolbarsDockArea6);
            this.panel5.Controls.Add(this.ultraToolbarsDockArea4);
            this.panel5.Controls.Add(this.ultraToolbarsDockArea5);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel5.Location = new System.Drawing.Point(0, 494);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(504, 130);
            this.panel5.TabIndex = 143;
            // 
            // ultraComboEditor2
            // 
            this.ultraComboEditor2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaToolbarButton;
            this.ultraComboEditor2.LimitToList = true;
            this.ultraComboEditor2.Location = new System.Drawing.Point(317, 92);
            this.ultraComboEditor2.Name = "ultraComboEditor2";
            this.ultraComboEditor2.Size = new System.Drawing.Size(144, 24);
            this.ultraComboEditor2.TabIndex = 64;
            // 
            // ultraComboEditor1
            // 
            this.ultraComboEditor1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaToolbarButton;
            this.ultraComboEditor1.LimitToList = true;
            this.ultraComboEditor1.Location = new System.Drawing.Point(317, 37);
            this.ultraComboEditor1.Name = "ultraComboEditor1";
            this.ultraComboEditor1.Size = new System.Drawing.Size(144, 24);
            this.ultraComboEditor1.TabIndex = 63;
            // 
            // ultraTextEditor4
            // 
            this.ultraTextEditor4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTextEditor4.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            this.ultraTextEditor4.Location = new System.Drawing.Point(10, 92);
            this.ultraTextEditor4.Name = "ultraTextEditor4";
            this.ultraTextEditor4.Size = new System.Drawing.Size(308, 24);
            this.ultraTextEditor4.TabIndex = 58;
            // 
            // ultraTextEditor3
            // 
            this.ultraTextEditor3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTextEditor3.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            this.ultraTextEditor3.Location = new System.Drawing.Point(10, 37);
            this.ultraTextEditor3.Name = "ultraTextEditor3";
            this.ultraTextEditor3.Size = new System.Drawing.Size(308, 24);
            this.ultraTextEditor3.TabIndex = 57;
            // 
            // ultraLabel8
            // 
            this.ultraLabel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel8.Location = new System.Drawing.Point(10, 69);
            this.ultraLabel8.Name = "ultraLabel8";
            this.ultraLabel8.Size = new System.Drawing.Size(472, 19);
            this.ultraLabel8.TabIndex = 52;
            this.ultraLabel8.Tag = "";
            this.ultraLabel8.Text = "Longitude";
            // 
            // ultraLabel6
            // 
            this.ultraLabel6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel6.Location = new System.Drawing.Point(10, 14);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(472, 18);
            this.ultraLabel6.TabIndex = 51;
            this.ultraLabel6.Tag = "";
            this.ultraLabel6.Text = "Latitude";
            // 
            // ultraToolbarsDockArea7
            // 
            this.ultraToolbarsDockArea7.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea7.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea7.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea7.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea7.Name = "ultraToolbarsDockArea7";
            this.ultraToolbarsDockArea7.Size = new System.Drawing.Size(0, 130);
            this.ultraToolbarsDockArea7.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea6
            // 
            this.ultraToolbarsDockArea6.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea6.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea6.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea6.Location = new System.Drawing.Point(504, 0);
            this.ultraToolbarsDockArea6.Name = "ultraToolbarsDockArea6";
            this.ultraToolbarsDockArea6.Size = new System.Drawing.Size(0, 130);
            this.ultraToolbarsDockArea6.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea5
            // 
            this.ultraToolbarsDockArea5.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea5.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea5.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea5.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea5.Name = "ultraToolbarsDockArea5";
            this.ultraToolbarsDockArea5.Size = new System.Drawing.Size(504, 0);
            this.ultraToolbarsDockArea5.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea4
            // 
            this.ultraToolbarsDockArea4.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea4.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea4.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea4.Location = new System.Drawing.Point(0, 130);
            this.ultraToolbarsDockArea4.Name = "ultraToolbarsDockArea4";
            this.ultraToolbarsDockArea4.Size = new System.Drawing.Size(504, 0);
            this.ultraToolbarsDockArea4.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea1
            // 
            this.ultraToolbarsDockArea1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea1.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea1.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea1.Location = new System.Drawing.Point(0, 44);
            this.ultraToolbarsDockArea1.Name = "ultraToolbarsDockArea1";
            this.ultraToolbarsDockArea1.Size = new System.Drawing.Size(504, 0);
            this.ultraToolbarsDockArea1.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea2
            // 
            this.ultraToolbarsDockArea2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea2.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea2.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea2.Location = new System.Drawing.Point(0, 624);
            this.ultraToolbarsDockArea2.Name = "ultraToolbarsDockArea2";
            this.ultraToolbarsDockArea2.Size = new System.Drawing.Size(504, 0);
            this.ultraToolbarsDockArea2.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea3
            // 
            this.ultraToolbarsDockArea3.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea3.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea3.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea3.Location = new System.Drawing.Point(0, 44);
            this.ultraToolbarsDockArea3.Name = "ultraToolbarsDockArea3";
            this.ultraToolbarsDockArea3.Size = new System.Drawing.Size(0, 580);
            this.ultraToolbarsDockArea3.ToolbarsManager = this.windowsThemeManager;
            // 
            // ultraToolbarsDockArea8
            // 
            this.ultraToolbarsDockArea8.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea8.BackColor = System.Drawing.SystemColors.Control;
            this.ultraToolbarsDockArea8.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea8.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea8.Location = new System.Drawing.Point(504, 44);
            this.ultraToolbarsDockArea8.Name = "ultraToolbarsDockArea8";
            this.ultraToolbarsDockArea8.Size = new System.Drawing.Size(0, 580);
            this.ultraToolbarsDockArea8.ToolbarsManager = this.windowsThemeManager;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.addressRegionTypeComboBox);
            this.panel1.Controls.Add(this.addressCountryTypeComboBox);
            this.panel1.Controls.Add(this.addressCityTypeComboBox);
            this.panel1.Controls.Add(this.addressStateTypeComboBox);
            this.panel1.Controls.Add(this.ultraTextEditor2);
            this.panel1.Controls.Add(this.zipIcon);
            this.panel1.Controls.Add(this.checkBox2);
            this.panel1.Controls.Add(this.ultraLabel5);
            this.panel1.Controls.Add(this.ultraLabel4);
            this.panel1.Controls.Add(this.ultraLabel3);
            this.panel1.Controls.Add(this.ultraLabel2);
            this.panel1.Controls.Add(this.ultraTextEditor1);
            this.panel1.Controls.Add(this.ultraLabel1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 44);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(504, 450);
            this.panel1.TabIndex = 144;
            // 
            // addressRegionTypeComboBox
            // 
            this.addressRegionTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.addressRegionTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.addressRegionTypeComboBox.FormattingEnabled = true;
            this.addressRegionTypeComboBox.Location = new System.Drawing.Point(8, 348);
            this.addressRegionTypeComboBox.Name = "addressRegionTypeComboBox";
            this.addressRegionTypeComboBox.Size = new System.Drawing.Size(479, 24);
            this.addressRegionTypeComboBox.TabIndex = 153;
            // 
            // addressCountryTypeComboBox
            // 
            this.addressCountryTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.addressCountryTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.addressCountryTypeComboBox.FormattingEnabled = true;
            this.addressCountryTypeComboBox.Location = new System.Drawing.Point(10, 292);
            this.addressCountryTypeComboBox.Name = "addressCountryTypeComboBox";
            this.addressCountryTypeComboBox.Size = new System.Drawing.Size(478, 24);
            this.addressCountryTypeComboBox.TabIndex = 152;
            // 
            // addressCityTypeComboBox
            // 
            this.addressCityTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.addressCityTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.addressCityTypeComboBox.FormattingEnabled = true;
            this.addressCityTypeComboBox.Location = new System.Drawing.Point(10, 227);
            this.addressCityTypeComboBox.Name = "addressCityTypeComboBox";
            this.addressCityTypeComboBox.Size = new System.Drawing.Size(478, 24);
            this.addressCityTypeComboBox.TabIndex = 151;
            // 
            // addressStateTypeComboBox
            // 
            this.addressStateTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.addressStateTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.addressStateTypeComboBox.FormattingEnabled = true;
            this.addressStateTypeComboBox.Location = new System.Drawing.Point(10, 165);
            this.addressStateTypeComboBox.Name = "addressStateTypeComboBox";
            this.addressStateTypeComboBox.Size = new System.Drawing.Size(478, 24);
            this.addressStateTypeComboBox.TabIndex = 150;
            // 
            // ultraTextEditor2
            // 
            this.ultraTextEditor2.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            this.ultraTextEditor2.Location = new System.Drawing.Point(10, 415);
            this.ultraTextEditor2.MaxLength = 2;
            this.ultraTextEditor2.Name = "ultraTextEditor2";
            this.ultraTextEditor2.Size = new System.Drawing.Size(38, 24);
            this.ultraTextEditor2.TabIndex = 5;
            // 
            // zipIcon
            // 
            this.zipIcon.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.TextHAlignAsString = "Center";
            this.zipIcon.Appearance = appearance1;
            this.zipIcon.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
            this.zipIcon.Location = new System.Drawing.Point(10, 388);
            this.zipIcon.Name = "zipIcon";
            this.zipIcon.Size = new System.Drawing.Size(482, 24);
            this.zipIcon.TabIndex = 149;
            this.zipIcon.Tag = "";
            this.zipIcon.Text = "Button -> Zip search on the web";
            this.zipIcon.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
            this.zipIcon.WrapText = false;
            this.zipIcon.Click += new System.EventHandler(this.zipIcon_Click);
            // 
            // checkBox2
            // 
            this.checkBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.checkBox2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaToolbarButton;
            this.checkBox2.Checked = true;
            this.checkBox2.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox2.Location = new System.Drawing.Point(19, 18);
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.Size = new System.Drawing.Size(463, 28);
            this.checkBox2.TabIndex = 148;
            this.checkBox2.Tag = "";
            this.checkBox2.Text = "Unit has the street address";
            this.checkBox2.Visible = false;
            // 
            // ultraLabel5
            // 
            this.ultraLabel5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel5.Location = new System.Drawing.Point(10, 212);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(482, 19);
            this.ultraLabel5.TabIndex = 147;
            this.ultraLabel5.Tag = "";
            this.ultraLabel5.Text = "City";
            // 
            // ultraLabel4
            // 
            this.ultraLabel4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel4.Location = new System.Drawing.Point(10, 277);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(482, 18);
            this.ultraLabel4.TabIndex = 146;
            this.ultraLabel4.Tag = "";
            this.ultraLabel4.Text = "Country";
            // 
            // ultraLabel3
            // 
            this.ultraLabel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel3.Location = new System.Drawing.Point(10, 332);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(482, 19);
            this.ultraLabel3.TabIndex = 145;
            this.ultraLabel3.Tag = "";
            this.ultraLabel3.Text = "Region";
            // 
            // ultraLabel2
            // 
            this.ultraLabel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel2.Location = new System.Drawing.Point(10, 148);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(482, 18);
            this.ultraLabel2.TabIndex = 144;
            this.ultraLabel2.Tag = "";
            this.ultraLabel2.Text = "State";
            // 
            // ultraTextEditor1
            // 
            this.ultraTextEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraTextEditor1.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
            this.ultraTextEditor1.Location = new System.Drawing.Point(10, 74);
            this.ultraTextEditor1.Multiline = true;
            this.ultraTextEditor1.Name = "ultraTextEditor1";
            this.ultraTextEditor1.Size = new System.Drawing.Size(481, 64);
            this.ultraTextEditor1.TabIndex = 0;
            // 
            // ultraLabel1
            // 
            this.ultraLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraLabel1.Location = new System.Drawing.Point(10, 55);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(472, 19);
            this.ultraLabel1.TabIndex = 143;
            this.ultraLabel1.Tag = "";
            this.ultraLabel1.Text = "Address";
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
            this.ultraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2007;
            ultraToolbar2.DockedColumn = 0;
            ultraToolbar2.DockedRow = 0;
            ultraToolbar2.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            CopyAddress,
            HistoryButton,
            Ok,
            Cancel,
            Mapping});
            ultraToolbar2.Text = "MainMenuBar";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar2});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance6.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            History1.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance7.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            History1.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            History1.SharedPropsInternal.Caption = "History";
            appearance8.Image = global::GarroNex.Properties.Resources.Mapping32;
            ButtonTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
            appearance9.Image = global::GarroNex.Properties.Resources.Mapping16;
            ButtonTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance9;
            ButtonTool1.SharedPropsInternal.Caption = "Mapping";
            appearance10.Image = global::GarroNex.Properties.Resources.OK32;
            OkTool.SharedPropsInternal.AppearancesLarge.Appearance = appearance10;
            appearance11.Image = global::GarroNex.Properties.Resources.OK16;
            OkTool.SharedPropsInternal.AppearancesSmall.Appearance = appearance11;
            OkTool.SharedPropsInternal.Caption = "Ok";
            CancelTool.SharedPropsInternal.Caption = "Cancel";
            CancelTool.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus;
            appearance12.Image = global::GarroNex.Properties.Resources.CopyAddress32;
            ButtonTool2.SharedPropsInternal.AppearancesLarge.Appearance = appearance12;
            appearance13.Image = global::GarroNex.Properties.Resources.CopyAddress16;
            ButtonTool2.SharedPropsInternal.AppearancesSmall.Appearance = appearance13;
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            History1,
            ButtonTool1,
            OkTool,
            CancelTool,
            ButtonTool2});
            this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
            this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
            // 
            // ultraToolbarsDockArea9
            // 
            this.ultraToolbarsDockArea9.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(219)))), ((int)(((byte)(255)))));
            this.ultraToolbarsDockArea9.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.ultraToolbarsDockArea9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea9.Location = new System.Drawing.Point(0, 44);
            this.ultraToolbarsDockArea9.Name = "ultraToolbarsDockArea9";
            this.ultraToolbarsDockArea9.Size = new System.Drawing.Size(0, 580);
            this.ultraToolbarsDockArea9.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea10
            // 
            this.ultraToolbarsDockArea10.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(219)))), ((int)(((byte)(255)))));
            this.ultraToolbarsDockArea10.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.ultraToolbarsDockArea10.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea10.Location = new System.Drawing.Point(504, 44);
            this.ultraToolbarsDockArea10.Name = "ultraToolbarsDockArea10";
            this.ultraToolbarsDockArea10.Size = new System.Drawing.Size(0, 580);
            this.ultraToolbarsDockArea10.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea11
            // 
            this.ultraToolbarsDockArea11.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea11.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(219)))), ((int)(((byte)(255)))));
            this.ultraToolbarsDockArea11.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.ultraToolbarsDockArea11.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea11.Location = new System.Drawing.Point(0, 0);
            this.ultraToolbarsDockArea11.Name = "ultraToolbarsDockArea11";
            this.ultraToolbarsDockArea11.Size = new System.Drawing.Size(504, 44);
            this.ultraToolbarsDockArea11.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsDockArea12
            // 
            this.ultraToolbarsDockArea12.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.ultraToolbarsDockArea12.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(219)))), ((int)(((byte)(255)))));
            this.ultraToolbarsDockArea12.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.ultraToolbarsDockArea12.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ultraToolbarsDockArea12.Location = new System.Drawing.Point(0, 624);
            this.ultraToolbarsDockArea12.Name = "ultraToolbarsDockArea12";
            this.ultraToolbarsDockArea12.Size = new System.Drawing.Size(504, 0);
            this.ultraToolbarsDockArea12.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // AddressForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(504, 624);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.checkBox);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.ultraToolbarsDockArea3);
            this.Controls.Add(this.ultraToolbarsDockArea8);
            this.Controls.Add(this.ultraToolbarsDockArea9);
            this.Controls.Add(this.ultraToolbarsDockArea10);
            this.Controls.Add(this.ultraToolbarsDockArea2);
            this.Controls.Add(this.ultraToolbarsDockArea12);
            this.Controls.Add(this.ultraToolbarsDockArea1);
            this.Controls.Add(this.ultraToolbarsDockArea11);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximumSize = new System.Drawing.Size(510, 655);
            this.MinimumSize = new System.Drawing.Size(510, 655);
            this.Name = "AddressForm";
            this.ShowInTaskbar = false;
            this.Tag = "";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.view_Closing);
            this.Load += new System.EventHandler(this.address_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.windowsThemeManager)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraComboEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor3)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            this.ResumeLayout(false);

        }

		#endregion

        private void address_Load(object sender, System.EventArgs e)
        {
            // The form stays hidden while customization, localization and binding run, so the user
            // does not see it being built.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            this.Visible = false;
            // Customization is keyed by this.Name, which is "AddressForm". view_Closing saves it
            // under the same key.
            Util.LoadFormCustomization(this.Name, this, this.ultraToolbarsManager1, false);
            // The pick lists must have their data sources before BindFields binds their Text to
            // the address.
            InitializeComboBoxes();
            Util.LocalizeHelperInsertMenu(this.ultraToolbarsManager1, this);
            Util.Localize(this);
            //BindFields
            BindFields();
            SetReadOnlyState();

            // Only the CopyAddress caption depends on the target. A Postal target gets the
            // HandlePositionResource1.Text string, and any other type gets MapResource1.Text. This
            // replaces the text Localize set.
            if (_CopiedAddress != null)
            {
                if (_CopiedAddress.AddressType == AddressTypes.Postal)
                {
                    ultraToolbarsManager1.Tools["CopyAddress"].SharedProps.Caption = Util._ControlText.GetLocalizedText("HandlePositionResource1.Text");

                }
                else
                {
                    ultraToolbarsManager1.Tools["CopyAddress"].SharedProps.Caption = Util._ControlText.GetLocalizedText("MapResource1.Text");
                }
            }
            this.Visible = true;
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            
            int l = new UI(this).Apply(UI.Resources.Default);
        }
		#region

        private void view_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // formCloseEnforced is set by Cancel and by a successful save, which have already
            // settled the edit, so prompting again would act on a finished edit.
            if (!formCloseEnforced)
            {
                // A false result cancels the close and skips saving the layout.
                if (!this.TryDoOnClose(RecordActionType.PromptToSave))
                {
                    e.Cancel = true;
                    return;
                }
            }

            // Layout is saved only once the close is certain; a cancelled close returns before
            // this.
            Util.SaveFormCustomization(this.Name, this, this.ultraToolbarsManager1, false);
        }
        private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// The keys match the ButtonTool keys created in InitializeComponent. An unknown key
			// does nothing.
			switch(e.Tool.Key)
				
			{
				case "History":
					// Passes the address's audit fields (creator, modifier and both timestamps) to
					// the history dialog.
					RecordHistoryForm frm = new RecordHistoryForm(_address.Creator , _address.Modifier ,_address.Created ,_address.Modified);
					frm.ShowDialog();
					frm.Dispose();
					frm.Dispose();
					break;
				case "Mapping":
					// Opens the address's MapQuestURL through Util.OpenWebURL. This works even in
					// read-only mode.
					Util.OpenWebURL(_address.MapQuestURL);
					break;
                case "Ok":
                    // TryDoOnClose closes the form itself when it succeeds. The returned flag is
                    // not used here.
                    bool z = TryDoOnClose(RecordActionType.SaveAndExit);
					break;
				case "Cancel":
					// Undoes the edit before closing. The flag stops view_Closing from asking to
					// save changes that are already discarded.
					_address.CancelEdit();
					formCloseEnforced=true;
					this.Close();
					break;
				case "CopyAddress":
					// Copies only when the edited address passes its rules, so broken data is
					// never pushed into the target. An invalid address makes the click do nothing.
					if (_address.IsValid&&_CopiedAddress!=null)
					{
						Address.Copy(_address,_CopiedAddress);
					}
					break;
			}
		}
        #endregion

        /// <summary>
        /// Each Util.BindField call links a control property to an Address property named by
        /// string. Renaming an Address property therefore breaks only at run time.
        /// </summary>
        private void BindFields()
        {
			// Any change in the broken-rules list refreshes the error icons. The direct call at
			// the end of this method shows the rules that are already broken at load time.
			_address.GetBrokenRulesCollection().ListChanged+=new System.ComponentModel.ListChangedEventHandler(_Address_ListChanged);
            this.Text = Util._ControlText.GetLocalizedText("EditAddress");
            Util.BindField(this.ultraTextEditor1, "Text", _address, "DeliveryAddress");
            Util.BindField(this.addressStateTypeComboBox, "Text", _address, "StateProv");
            Util.BindField(this.addressCityTypeComboBox, "Text", _address, "City");
            Util.BindField(this.addressCountryTypeComboBox, "Text", _address, "Country");
            Util.BindField(this.ultraTextEditor2, "Text", _address, "Postal");
            Util.BindField(this.ultraTextEditor3, "Text", _address, "Latitude");
            Util.BindField(this.ultraTextEditor4, "Text", _address, "Longitude");
            // The hemisphere combos bind Value rather than Text, because InitializeComboBoxes
            // stores enum values as their item data.
            Util.BindField(this.ultraComboEditor1, "Value", _address, "LatHemisphere");
            Util.BindField(this.ultraComboEditor2, "Value", _address, "LongHemisphere");
            _Address_ListChanged(null,null);
        }
        /// <summary>
        /// BindFields also calls this directly with null arguments, so it must not use sender or e.
        /// </summary>
        private void _Address_ListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this,_address,this.errorProvider);
        }

        /// <summary>
        /// Only the editors and the copy tool change here. History, Mapping, Ok and Cancel stay
        /// usable in read-only mode.
        /// </summary>
        private void SetReadOnlyState()
        {
            // Each editor is disabled when _ReadOnly is true. With the default false, every one is
            // enabled.
            this.ultraTextEditor1.Enabled = !_ReadOnly;
            this.addressStateTypeComboBox.Enabled = !_ReadOnly;
            this.addressCityTypeComboBox.Enabled = !_ReadOnly;
            this.addressCountryTypeComboBox.Enabled = !_ReadOnly;
            this.addressRegionTypeComboBox.Enabled = !_ReadOnly;
            this.ultraTextEditor3.Enabled = !_ReadOnly;
            this.ultraTextEditor4.Enabled = !_ReadOnly;
            this.ultraTextEditor2.Enabled = !_ReadOnly;
            this.checkBox2.Enabled = !_ReadOnly;
            this.ultraComboEditor1.Enabled = !_ReadOnly;
            this.ultraComboEditor2.Enabled = !_ReadOnly;
            // CopyAddress appears only when a target is set and the form is editable. This runs
            // after Localize, so it decides the final visibility.
            ultraToolbarsManager1.Tools["CopyAddress"].SharedProps.Visible = _CopiedAddress != null && !_ReadOnly;
        }

        /// <summary>
        /// Hemisphere items store the enum value, and BindFields binds Value to them. The
        /// city, state, region and country lists show the Name member, but their Text stays free
        /// because they are not limited to the list.
        /// </summary>
        private void InitializeComboBoxes()
        {
            //地理座标，纬度半球及经度半球的值初始化
            ultraComboEditor1.Items.Add(LatitudeHemisphere.North, Util._ControlText.GetLocalizedText("NorthLatitudeHemisphere"));
            // Each Items.Add call takes the stored value first and the localized display text
            // second.
            ultraComboEditor1.Items.Add(LatitudeHemisphere.South, Util._ControlText.GetLocalizedText("SouthLatitudeHemisphere"));
            ValueListItem valueListItem1 = ultraComboEditor2.Items.Add(LongitudeHemisphere.East, Util._ControlText.GetLocalizedText("EastLongitudeHemisphere"));
            ValueListItem valueListItem2 = ultraComboEditor2.Items.Add(LongitudeHemisphere.West, Util._ControlText.GetLocalizedText("WestLongitudeHemisphere"));

            // DataSource must be set before DisplayMember "Name" can resolve against the list
            // items.
            this.addressStateTypeComboBox.DataSource = AddressFieldPickList.GetList(AddressFieldPickList.AddressField.State);
            this.addressStateTypeComboBox.DisplayMember = "Name";

            this.addressRegionTypeComboBox.DataSource = AddressFieldPickList.GetList(AddressFieldPickList.AddressField.Postal);
            this.addressRegionTypeComboBox.DisplayMember = "Name";

            this.addressCountryTypeComboBox.DataSource = AddressFieldPickList.GetList(AddressFieldPickList.AddressField.Country);
            this.addressCountryTypeComboBox.DisplayMember = "Name";

            this.addressCityTypeComboBox.DataSource = AddressFieldPickList.GetList(AddressFieldPickList.AddressField.City);
            this.addressCityTypeComboBox.DisplayMember = "Name";


        }

        #region Property
        /// <summary>
        /// Setting this starts an edit level on the address. It must be set before the form loads,
        /// since BindFields and the toolbar handlers use _address without a null check. Every close
        /// path ends that edit with ApplyEdit or CancelEdit.
        /// </summary>
        public Address AddressToEdit
        {
            get
            {
                return this._address;
            }
            // A null value throws at the BeginEdit call. Setting the property again on the same
            // form starts BeginEdit on the new object without ending the old edit.
            set
            {
                this._address = value;
                this._address.BeginEdit();
            }
        }

		/// <summary>
		/// Target for the CopyAddress tool. When null the tool is hidden, and address_Load leaves
		/// its caption unchanged.
		/// </summary>
		public Address CopyToAddressToEdit
		{
			get
			{
				return this._CopiedAddress;
			}
			// The value is only stored here. It is read in address_Load and SetReadOnlyState, so
			// it must be set before Show to affect the form.
			set
			{
				this._CopiedAddress = value;
			}
		}

		/// <summary>
		/// This property is read-only and, as noted on the field, it always reports true.
		/// </summary>
		public bool UnitHasAddress
		{
			get
			{
				return this._unitHasAddress;
			}
		}

        #endregion

        /// <summary>
        /// Shared close logic for Ok and for the Closing event. Returns true when the form may
        /// close; false keeps it open. Every path that returns true has either applied or cancelled
        /// the edit begun in AddressToEdit, so the address never stays mid-edit.
        /// </summary>
        private bool TryDoOnClose(RecordActionType Action)
        {
            //在这里控件强制进行字段验证
            bool useless = this.ultraLabel2.Focus();

            switch (Action)
            {
                // This branch calls Close itself. formCloseEnforced is set only after ApplyEdit,
                // so the other Close calls go back through view_Closing and its PromptToSave step,
                // which finds the address no longer dirty.
                case RecordActionType.SaveAndExit:
                    // ApplyEdit runs before formCloseEnforced is set, so the Close that follows
                    // skips the prompt.
                    if (this._address.IsSavable)
                    {
                        this._address.ApplyEdit();
                        formCloseEnforced = true;
                        this.Close();
                        return true;
                    }
                    else
                    {
                        // A clean but unsavable address still closes. view_Closing then runs
                        // PromptToSave, which sees no changes and cancels the edit.
                        if (this._address.IsDirty)
                        {
                            // Yes throws away the invalid changes and closes. Any other answer
                            // returns false, and the form stays open with the edits intact.
                            DialogResult result = Util.PromptForBrokenRulesCancelSave();
                            if (result == DialogResult.Yes)
                            {
                                this._address.CancelEdit();
                                this.Close();
                                return true;
                            }
                            else { return false; }
                        }
                        else
                        { this.Close(); return false; }
                    }
                // Reached from view_Closing. Yes saves if valid, No discards, Cancel keeps the
                // form open. An unchanged address closes with no prompt.
                case RecordActionType.PromptToSave:
                    // A dirty address gets a three-way prompt. Yes saves if the address is
                    // savable, No discards, and Cancel keeps the form open.
                    if (this._address.IsDirty)
                    {
                        DialogResult result = Util.PromptForSave();
                        if (result == DialogResult.Cancel)
                        {
                            return false;
                        }
                        else if (result == DialogResult.Yes)
                        {
                            // Trace: the user answers Yes with a broken rule. IsSavable is false,
                            // so the user is asked again, and only a second Yes cancels the edit
                            // and lets the form close.
                            if (this._address.IsSavable)
                            {

                                this._address.ApplyEdit();
                                return true;
                            }
                            else
                            {
                                if (this._address.IsDirty)
                                {
                                    DialogResult result2 = Util.PromptForBrokenRulesCancelSave();
                                    if (result2 == DialogResult.Yes)
                                    {
                                        this._address.CancelEdit();
                                        return true;
                                    }
                                    else { return false; }
                                } 
                                else return true;
                            }
                        }
                        else
                        {
                            // Answering No discards all changes made since BeginEdit.
                            this._address.CancelEdit();
                        }
                    }
                    else
                    {
                        // Nothing changed: the edit begun in AddressToEdit is ended all the same.
                        this._address.CancelEdit();
                    }
                    // This is reached after No or an unchanged address; each has already called
                    // CancelEdit.
                    return true;
                default:
                    // Any other action leaves the form open and the edit untouched.
                    return false;
            }
        }

		/// <summary>
		/// Clicks on windowsThemeManager tools such as View and HistoryAction end here and have no
		/// effect.
		/// </summary>
		private void windowsThemeManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{

		}

		private void zipIcon_Click(object sender, EventArgs e)
		{
			// Opens a fixed public ZIP lookup page. No field of the address is passed to it.
			Util.OpenWebURL("http://www.usps.com/ncsc/lookups/lookup_zip+4.html");
		}

    }
}
