/*
 * Edits or views one purchase order receipt: a two-band grid of received items with their serial
 * numbers beneath, plus a received date, supplier name and invoice number. The caller builds the
 * form with a view-only flag and sets PurchaseOrderReceiptToEdit before showing it, because OnLoad
 * reads that object straight away. OnLoad checks rights, adds blank serial records for
 * serial-tracked parts, binds, configures the grid, then applies permission rules through
 * SetupUIForPassedInObject. OnBeforeCellUpdate keeps each item's serial count equal to its
 * quantity received. RecordActionHandler runs every save path and sets the flags that OnClosing
 * and ChangesMade read.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	/// <remarks>
	/// Summary description for PurchaseOrderReceiptInfoForm.
	/// </remarks>
	public class PurchaseOrderReceiptInfoForm : System.Windows.Forms.Form
	{
		





		#region Standard Methods and Declarations



		#region Required Designer Generated Member Declarations








    /// <summary>
    /// One tooltip instance, reused by OnMouseEnterElement to show broken-rule text for whatever
    /// grid element is under the mouse.
    /// </summary>
    ToolTip _MyToolTip = new ToolTip();
		/// <summary>
		/// The receipt is not passed here; PurchaseOrderReceiptToEdit must be assigned after
		/// construction and before the form loads.
		/// </summary>
		public PurchaseOrderReceiptInfoForm(bool ViewOnlyMode)
		{
			// Stored before InitializeComponent so the flag is set before any designer-wired event
			// can fire.
			_ViewOnlyMode = ViewOnlyMode;
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();   
		}
		 

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      // The designer container is disposed only on an explicit Dispose, not during finalization.
      if (disposing)
      {
        if (components != null)
          components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      Infragistics.Win.UltraWinToolbars.UltraToolbar _Form_Toolbars_Dock_Area_Top_Toolbar0 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("_Form_Toolbars_Dock_Area_Top");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool poptlFile = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("poptlFile");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSaveAndExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolSaveAndExit");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolHistory = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolHistory");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSave = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolSave");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolExit = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolExit");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSaveAndExit2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolSaveAndExit");
      Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolHistory2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolHistory");
      Infragistics.Win.Appearance appearance77 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance92 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolSave2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolSave");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolExit2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolExit");
      Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolTotalResult = new Infragistics.Win.UltraWinToolbars.ButtonTool("buttonToolTotalResult");
      Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerToolTotalResult = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("controlContainerToolTotalResult");
      Infragistics.Win.UltraWinToolbars.ListTool listToolReports = new Infragistics.Win.UltraWinToolbars.ListTool("listToolReports");
      Infragistics.Win.UltraWinToolbars.PopupMenuTool poptlFile2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("poptlFile");
      Infragistics.Win.Appearance appearance291 = new Infragistics.Win.Appearance();
      Infragistics.Win.Appearance appearance292 = new Infragistics.Win.Appearance();
      Infragistics.Win.UltraWinToolbars.ListTool listToolReports2 = new Infragistics.Win.UltraWinToolbars.ListTool("listToolReports");
      this.checkDispatched = new System.Windows.Forms.CheckBox();
      this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
      this.panel2 = new System.Windows.Forms.Panel();
      this.ultraGZDateTimePickerDateReceived = new GARRATO.WinForm.Controls.GZDateTimePicker();
      this.ultraLabelDateReceived = new Infragistics.Win.Misc.UltraLabel();
      this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
      this.panel1 = new System.Windows.Forms.Panel();
      this.ultraTextEditorSupplierName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.ultraLabelSupplierName = new Infragistics.Win.Misc.UltraLabel();
      this.ultraTextEditorInvoiceNumber = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
      this.ultraLabelInvoiceNumber = new Infragistics.Win.Misc.UltraLabel();
      this.panel3 = new System.Windows.Forms.Panel();
      this.ultraGridItems = new Infragistics.Win.UltraWinGrid.UltraGrid();
      this.splitterGrid = new System.Windows.Forms.Splitter();
      this._Form_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._Form_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._Form_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this._Form_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
      this.helpProvider = new System.Windows.Forms.HelpProvider();
      ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
      this.panel2.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGZDateTimePickerDateReceived)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
      this.panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorSupplierName)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorInvoiceNumber)).BeginInit();
      this.panel3.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGridItems)).BeginInit();
      this.SuspendLayout();
      // 
      // checkDispatched
      // 
      this.checkDispatched.Location = new System.Drawing.Point(-336, 28);
      this.checkDispatched.Name = "checkDispatched";
      this.checkDispatched.Size = new System.Drawing.Size(205, 27);
      this.checkDispatched.TabIndex = 5;
      // 
      // ultraToolbarsManager1
      // 
      this.ultraToolbarsManager1.DesignerFlags = 1;
      this.ultraToolbarsManager1.DockWithinContainer = this;
      this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
      this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
      _Form_Toolbars_Dock_Area_Top_Toolbar0.DockedColumn = 0;
      _Form_Toolbars_Dock_Area_Top_Toolbar0.DockedRow = 0;
      _Form_Toolbars_Dock_Area_Top_Toolbar0.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            poptlFile,
            buttonToolSaveAndExit,
            buttonToolHistory,
            buttonToolSave,
            buttonToolExit});
      _Form_Toolbars_Dock_Area_Top_Toolbar0.Text = "_Form_Toolbars_Dock_Area_Top";
      this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _Form_Toolbars_Dock_Area_Top_Toolbar0});
      this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
      this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
      this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
      buttonToolSaveAndExit2.SharedPropsInternal.AccessibleDescription = "Save and exit";
      appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
      buttonToolSaveAndExit2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
      appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
      buttonToolSaveAndExit2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
      buttonToolSaveAndExit2.SharedPropsInternal.Caption = "buttonToolSaveAndExit";
      appearance77.Image = global::GarroNex.Properties.Resources.RecordHistory32;
      buttonToolHistory2.SharedPropsInternal.AppearancesLarge.Appearance = appearance77;
      appearance92.Image = global::GarroNex.Properties.Resources.RecordHistory16;
      buttonToolHistory2.SharedPropsInternal.AppearancesSmall.Appearance = appearance92;
      buttonToolHistory2.SharedPropsInternal.Caption = "buttonToolHistory";
      buttonToolSave2.SharedPropsInternal.Caption = "buttonToolSave";
      buttonToolSave2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
      buttonToolExit2.SharedPropsInternal.Caption = "buttonToolExit";
      buttonToolExit2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
      buttonToolTotalResult.SharedPropsInternal.Caption = "buttonToolTotalResult";
      buttonToolTotalResult.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
      controlContainerToolTotalResult.SharedPropsInternal.Caption = "controlContainerToolTotalResult";
      controlContainerToolTotalResult.SharedPropsInternal.Width = 150;
      listToolReports.DisplayCheckmark = false;
      appearance291.Image = global::GarroNex.Properties.Resources.Print32;
      poptlFile2.SharedPropsInternal.AppearancesLarge.Appearance = appearance291;
      appearance292.Image = global::GarroNex.Properties.Resources.Print16;
      poptlFile2.SharedPropsInternal.AppearancesSmall.Appearance = appearance292;
      poptlFile2.SharedPropsInternal.Caption = "poptlFile";
      poptlFile2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
      poptlFile2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listToolReports2});
      this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolSaveAndExit2,
            buttonToolHistory2,
            buttonToolSave2,
            buttonToolExit2,
            buttonToolTotalResult,
            controlContainerToolTotalResult,
            listToolReports,
            poptlFile2});
      this.ultraToolbarsManager1.UseLargeImagesOnToolbar = true;
      this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolClick);
      // 
      // panel2
      // 
      this.panel2.Controls.Add(this.ultraGZDateTimePickerDateReceived);
      this.panel2.Controls.Add(this.ultraLabelDateReceived);
      this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
      this.panel2.Location = new System.Drawing.Point(0, 43);
      this.panel2.Name = "panel2";
      this.panel2.Size = new System.Drawing.Size(300, 38);
      this.panel2.TabIndex = 96;
      // 
      // ultraGZDateTimePickerDateReceived
      // 
      this.ultraGZDateTimePickerDateReceived.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.ultraGZDateTimePickerDateReceived.GZEnabled = true;
      this.ultraGZDateTimePickerDateReceived.GZReadOnly = false;
      this.ultraGZDateTimePickerDateReceived.Location = new System.Drawing.Point(10, 28);
      this.ultraGZDateTimePickerDateReceived.Name = "ultraGZDateTimePickerDateReceived";
      this.ultraGZDateTimePickerDateReceived.Size = new System.Drawing.Size(201, 24);
      this.ultraGZDateTimePickerDateReceived.TabIndex = 164;
      // 
      // ultraLabelDateReceived
      // 
      this.ultraLabelDateReceived.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.ultraLabelDateReceived.Location = new System.Drawing.Point(10, 9);
      this.ultraLabelDateReceived.Name = "ultraLabelDateReceived";
      this.ultraLabelDateReceived.Size = new System.Drawing.Size(259, 19);
      this.ultraLabelDateReceived.TabIndex = 163;
      this.ultraLabelDateReceived.Tag = "";
      this.ultraLabelDateReceived.Text = "Date received";
      // 
      // errorProvider1
      // 
      this.errorProvider1.ContainerControl = this;
      // 
      // panel1
      // 
      this.panel1.Controls.Add(this.ultraTextEditorSupplierName);
      this.panel1.Controls.Add(this.ultraLabelSupplierName);
      this.panel1.Controls.Add(this.ultraTextEditorInvoiceNumber);
      this.panel1.Controls.Add(this.ultraLabelInvoiceNumber);
      this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
      this.panel1.Location = new System.Drawing.Point(300, 43);
      this.panel1.Name = "panel1";
      this.panel1.Size = new System.Drawing.Size(300, 38);
      this.panel1.TabIndex = 101;
      // 
      // ultraTextEditorSupplierName
      // 
      this.ultraTextEditorSupplierName.Location = new System.Drawing.Point(188, 44);
      this.ultraTextEditorSupplierName.MaxLength = 255;
      this.ultraTextEditorSupplierName.Name = "ultraTextEditorSupplierName";
      this.ultraTextEditorSupplierName.Size = new System.Drawing.Size(106, 24);
      this.ultraTextEditorSupplierName.TabIndex = 141;
      // 
      // ultraLabelSupplierName
      // 
      this.ultraLabelSupplierName.Location = new System.Drawing.Point(7, 48);
      this.ultraLabelSupplierName.Name = "ultraLabelSupplierName";
      this.ultraLabelSupplierName.Size = new System.Drawing.Size(106, 19);
      this.ultraLabelSupplierName.TabIndex = 142;
      this.ultraLabelSupplierName.Tag = "";
      this.ultraLabelSupplierName.Text = "Supplier name";
      this.ultraLabelSupplierName.WrapText = false;
      // 
      // ultraTextEditorInvoiceNumber
      // 
      this.ultraTextEditorInvoiceNumber.Location = new System.Drawing.Point(188, 14);
      this.ultraTextEditorInvoiceNumber.MaxLength = 255;
      this.ultraTextEditorInvoiceNumber.Name = "ultraTextEditorInvoiceNumber";
      this.ultraTextEditorInvoiceNumber.Size = new System.Drawing.Size(106, 24);
      this.ultraTextEditorInvoiceNumber.TabIndex = 139;
      // 
      // ultraLabelInvoiceNumber
      // 
      this.ultraLabelInvoiceNumber.Location = new System.Drawing.Point(7, 18);
      this.ultraLabelInvoiceNumber.Name = "ultraLabelInvoiceNumber";
      this.ultraLabelInvoiceNumber.Size = new System.Drawing.Size(106, 19);
      this.ultraLabelInvoiceNumber.TabIndex = 140;
      this.ultraLabelInvoiceNumber.Tag = "";
      this.ultraLabelInvoiceNumber.Text = "Invoice number";
      this.ultraLabelInvoiceNumber.WrapText = false;
      // 
      // panel3
      // 
      this.panel3.Controls.Add(this.ultraGridItems);
      this.panel3.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.panel3.Location = new System.Drawing.Point(0, 92);
      this.panel3.Name = "panel3";
      this.panel3.Size = new System.Drawing.Size(602, 434);
      this.panel3.TabIndex = 102;
      // 
      // ultraGridItems
      // 
      this.ultraGridItems.Cursor = System.Windows.Forms.Cursors.Default;
      this.ultraGridItems.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;
      this.ultraGridItems.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
      this.ultraGridItems.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
      this.ultraGridItems.Dock = System.Windows.Forms.DockStyle.Fill;
      this.ultraGridItems.Location = new System.Drawing.Point(0, 0);
      this.ultraGridItems.Name = "ultraGridItems";
      this.ultraGridItems.Size = new System.Drawing.Size(602, 434);
      this.ultraGridItems.TabIndex = 116;
      this.ultraGridItems.Tag = "";
      this.ultraGridItems.Text = "ultraGrid1";
      this.ultraGridItems.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.OnInitializeRow);
      this.ultraGridItems.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnClickCellButton);
      this.ultraGridItems.BeforeCellUpdate += new Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventHandler(this.OnBeforeCellUpdate);
      this.ultraGridItems.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.OnMouseEnterElement);
      this.ultraGridItems.KeyUp += new System.Windows.Forms.KeyEventHandler(this.OnKeyUp);
      // 
      // splitterGrid
      // 
      this.splitterGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.splitterGrid.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.splitterGrid.Location = new System.Drawing.Point(0, 81);
      this.splitterGrid.Name = "splitterGrid";
      this.splitterGrid.Size = new System.Drawing.Size(602, 11);
      this.splitterGrid.TabIndex = 103;
      this.splitterGrid.TabStop = false;
      // 
      // _Form_Toolbars_Dock_Area_Left
      // 
      this._Form_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._Form_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
      this._Form_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
      this._Form_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
      this._Form_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
      this._Form_Toolbars_Dock_Area_Left.Name = "_Form_Toolbars_Dock_Area_Left";
      this._Form_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 483);
      this._Form_Toolbars_Dock_Area_Left.ToolbarsManager = this.ultraToolbarsManager1;
      // 
      // _Form_Toolbars_Dock_Area_Right
      // 
      this._Form_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._Form_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
      this._Form_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
      this._Form_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
      this._Form_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(602, 43);
      this._Form_Toolbars_Dock_Area_Right.Name = "_Form_Toolbars_Dock_Area_Right";
      this._Form_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 483);
      this._Form_Toolbars_Dock_Area_Right.ToolbarsManager = this.ultraToolbarsManager1;
      // 
      // _Form_Toolbars_Dock_Area_Top
      // 
      this._Form_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._Form_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
      this._Form_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
      this._Form_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
      this._Form_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
      this._Form_Toolbars_Dock_Area_Top.Name = "_Form_Toolbars_Dock_Area_Top";
      this._Form_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(602, 43);
      this._Form_Toolbars_Dock_Area_Top.ToolbarsManager = this.ultraToolbarsManager1;
      // 
      // _Form_Toolbars_Dock_Area_Bottom
      // 
      this._Form_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
      this._Form_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
      this._Form_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
      this._Form_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
      this._Form_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 526);
      this._Form_Toolbars_Dock_Area_Bottom.Name = "_Form_Toolbars_Dock_Area_Bottom";
      this._Form_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(602, 0);
      this._Form_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.ultraToolbarsManager1;
      // 
      // PurchaseOrderReceiptInfoForm
      // 
      this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
      this.ClientSize = new System.Drawing.Size(602, 526);
      this.Controls.Add(this.panel1);
      this.Controls.Add(this.panel2);
      this.Controls.Add(this.splitterGrid);
      this.Controls.Add(this.panel3);
      this.Controls.Add(this.checkDispatched);
      this.Controls.Add(this._Form_Toolbars_Dock_Area_Left);
      this.Controls.Add(this._Form_Toolbars_Dock_Area_Right);
      this.Controls.Add(this._Form_Toolbars_Dock_Area_Bottom);
      this.Controls.Add(this._Form_Toolbars_Dock_Area_Top);
      this.helpProvider.SetHelpKeyword(this, "");
      this.helpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
      this.MinimumSize = new System.Drawing.Size(614, 563);
      this.Name = "PurchaseOrderReceiptInfoForm";
      this.helpProvider.SetShowHelp(this, true);
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.Closing += new System.ComponentModel.CancelEventHandler(this.OnClosing);
      this.Load += new System.EventHandler(this.OnLoad);
      this.SizeChanged += new System.EventHandler(this.ReSizeWindow);
      ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
      this.panel2.ResumeLayout(false);
      this.panel2.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraGZDateTimePickerDateReceived)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
      this.panel1.ResumeLayout(false);
      this.panel1.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorSupplierName)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorInvoiceNumber)).EndInit();
      this.panel3.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ultraGridItems)).EndInit();
      this.ResumeLayout(false);

    }
		#endregion



    #endregion

    #region Form Events
    /// <summary>
    /// The order of steps matters: binding has to come before grid setup, and grid setup before the
    /// permission rules, because each later step overrides settings made by the one before it.
    /// </summary>
    private void OnLoad(object sender, System.EventArgs e)
    {
      // Shift is read once at load time; SetupGrid later uses this flag to leave the warehouse
      // column fully editable.
      if((Control.ModifierKeys & Keys.Shift) != 0)
        _ShiftKeyDownOnLoad = true;
		
      //Set help file 
      helpProvider.HelpNamespace = Util.BaseHelpUrl + "REGpurchaseorderreceipts.htm";

      //Display the wait cursor 
      Cursor.Current = Cursors.WaitCursor;

      //Turn off controls
      this.Visible = false;

      //Set icon
      this.Icon = global::GarroNex.Properties.Resources.PurchaseOrderReceipt16icon;

      //Security
      if(AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrder)<2)
      {
        // A right level below 2 means the record may not be opened, so the form closes and the
        // rest of the load is skipped.
        DialogResult Res =  MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("Permission error on {0} - you do not have rights to open this record"), Util._ControlText.GetLocalizedText("Purchase orders")));
        Close();
        return;
      }
      // In editable mode each serial-tracked item gets one blank PartSerial per unit received. The
      // loop compares an int with a decimal, so QuantityReceived 3 adds 3 records and 2.5 adds 3
      // records (nu = 0, 1, 2).
      if(!_ViewOnlyMode)
      {
        //Add a serial number record for each part received that tracks serial numbers
        foreach(PurchaseOrderReceiptItem poi in this._PurchaseOrderReceiptToEdit.Items)
        {
          Part p = Part.GetItem(poi.PartID);
          if(p.TrackSerialNumber)
          {
            int nu = 0;
            for(; nu < poi.QuantityReceived; nu++)
            {
              PartSerial s = poi.SerialNumbers.Add(GARRATO.GarroNex.BLL.RootObjectTypes.PartSerial);
              s.PurchaseOrderReceiptItemID = poi.ID;
              s.PartID = poi.PartID;
              s.PartWarehouseID = poi.PartWarehouseID;
            }
          }//track serial

        }
      }

      // Binding creates the grid bands, including the serial-number child band, that SetupGrid
      // then configures by index.
      BindForm();
      SetupGrid();

      if(!_ViewOnlyMode)
      {
        // QuantityOutstanding is filled from the starting QuantityReceived, so it becomes the
        // upper limit that OnBeforeCellUpdate enforces later. QuantityDetailFieldsEnabled is true
        // only for rows that have serial children.
        foreach(UltraGridRow row in this.ultraGridItems.Rows)
        {
          row.Cells["QuantityOutstanding"].Value = row.Cells["QuantityReceived"].Value;
          if(row.ChildBands[0].Rows.Count > 0)
            row.Cells["QuantityDetailFieldsEnabled"].Value = true;
          else
            row.Cells["QuantityDetailFieldsEnabled"].Value = false;
        }
        // Commits the values written into the unbound columns before the grid is used further.
        this.ultraGridItems.UpdateData();
      }//not view only

      // pos receives the saved splitter position by ref from the stored form customization.
      int pos = 0;
      Util.LoadFormCustomization("PurchaseOrderReceiptInfo", this, ultraToolbarsManager1, false, ref pos);
      splitterGrid.SplitPosition = pos;

      // Adds plugin menu entries that are given the receipt being edited.
      Util.PluginInsertMenu(ultraToolbarsManager1, new Util.PluginMenuOptionData(true, GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrderReceipt, _PurchaseOrderReceiptToEdit, null));

      // The print menu is shown for rights above 1 and hidden otherwise.
      if(AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrder)>1)
      {
        this.ultraToolbarsManager1.Tools["poptlFile"].SharedProps.Visible = true;
        Util.ReportFillList((ListTool)this.ultraToolbarsManager1.Tools["listToolReports"], GARRATO.GarroNex.BLL.PurchaseOrderReceiptList.ReportKey, GARRATO.GarroNex.BLL.PurchaseOrderReceiptDetailedReportData.ReportKey);
      }
      else
      {
        this.ultraToolbarsManager1.Tools["poptlFile"].SharedProps.Visible = false;
      }

      Util.LocalizeHelperInsertMenu(ultraToolbarsManager1, this);
      Util.Localize(this);

      //Display the original cursor 
      Cursor.Current = Cursors.Default;

      // Removed again in OnClosing; while the form is open it calls SetButtonState on every idle
      // cycle.
      Application.Idle += new EventHandler(this.OnIdle);

      Util.LocalizeGrid(ultraGridItems);

      // Runs after SetupGrid because SetupGrid forces AllowAddNew to No, and this call resets add,
      // update and delete according to rights.
      SetupUIForPassedInObject();

      this.ultraGridItems.DisplayLayout.Override.ExpansionIndicator =
        Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.CheckOnExpand;

      //Update rows
      RefreshGrid();

      // Shows the form again; it was hidden at the start of the load.
      Visible = true;

    }
    /// <summary>
    /// An editable receipt that has not been closed through a save path is offered a save first. If
    /// RecordActionHandler returns false, the close is cancelled and neither the layout nor the
    /// customization is saved.
    /// </summary>
    private void OnClosing(object sender, System.ComponentModel.CancelEventArgs e)
    {
	//if editable, prompt to save changes
      if(!_ViewOnlyMode && !_ChangesSavedAlready)
      {
        if(!this.RecordActionHandler(RecordActionType.PromptToSave))
        {
          e.Cancel = true;
          return;
        }
      }

      // Delegates compare by target and method, so this removes the handler that OnLoad added.
      Application.Idle -= new System.EventHandler(OnIdle);			

      // Saves the grid layout under the same key that SetupGrid uses with FetchGridLayout.
      Util.SaveGridLayout("PurchaseOrderReceiptItems", "", "", this.ultraGridItems);

      Util.SaveFormCustomization("PurchaseOrderReceiptInfo", this, ultraToolbarsManager1, false, splitterGrid.SplitPosition);

    }

    /// <summary>
    /// Top panels take half the width, and the grid panel takes two thirds of the height, using
    /// integer division. For a 602x483 display area: w=301, h=161*2=322, panel height 161-40=121,
    /// label width 100, wleft=301-100-16=185, and the editors start at x=108.
    /// </summary>
    private void ReSizeWindow(object sender, System.EventArgs e)
    {
      int w = 0, h, width, wleft;
      h = this.DisplayRectangle.Height / 3 * 2;
      w = this.DisplayRectangle.Width / 2;

      this.panel2.Width = w;
      this.panel1.Width = w;

      this.panel2.Height = this.DisplayRectangle.Height / 3 - 40;
      this.panel1.Height = this.DisplayRectangle.Height / 3 - 40;
      this.panel3.Height = h;

      width = this.panel2.Width / 3;
      wleft = this.panel2.Width - width;
      wleft = wleft - 16;
      this.ultraLabelSupplierName.Width = width;



      this.ultraTextEditorSupplierName.Left = width + 8;
      this.ultraTextEditorSupplierName.Width = wleft;


      this.ultraLabelInvoiceNumber.Width = width;



      this.ultraTextEditorInvoiceNumber.Left = width + 8;
      this.ultraTextEditorInvoiceNumber.Width = wleft;

    }
    #endregion

    #region Events
    /// <summary>
    /// Dispatches toolbar clicks on the tool key; unknown keys do nothing.
    /// </summary>
    private void OnToolClick(object sender, ToolClickEventArgs e)
    {
      switch(e.Tool.Key)
      {
        case "buttonToolSaveAndExit":
          RecordActionHandler(RecordActionType.SaveAndExit);
          break;

        case "buttonToolHistory":
          // Shows who created and last changed the receipt, and when; the dialog is modal and
          // disposed once it closes.
          RecordHistoryForm f = new RecordHistoryForm(_PurchaseOrderReceiptToEdit.Creator, _PurchaseOrderReceiptToEdit.Modifier, _PurchaseOrderReceiptToEdit.Created, _PurchaseOrderReceiptToEdit.Modified);
          DialogResult dRes = f.ShowDialog();
          f.Dispose();
          break;

        case "buttonToolSave":
          RecordActionHandler(RecordActionType.SaveOnly);
          break;

        case "buttonToolExit":
          Close();
          break;

        // Offers to save before printing, and printing goes ahead whichever way the prompt is
        // answered.
        case "listToolReports":
          //Save if necessary before printing
          bool bRes = RecordActionHandler(RecordActionType.PromptToSave);
          
          //Check for detailed report too
          if(Util.ReportHandleToolClickIsSummary(e.Tool))
          {
            // A summary report uses a one-row receipt list; any other report uses the detailed
            // report data fetched by receipt ID.
            Util.ReportHandleToolClick(e.Tool, GARRATO.GarroNex.BLL.PurchaseOrderReceiptList.ReportKey, GARRATO.GarroNex.BLL.PurchaseOrderReceiptList.GetListForSingleItem(_PurchaseOrderReceiptToEdit.ID));
            
          }else
            {
              Util.ReportHandleToolClick(e.Tool, GARRATO.GarroNex.BLL.PurchaseOrderReceiptDetailedReportData.ReportKey, GARRATO.GarroNex.BLL.PurchaseOrderReceiptDetailedReportData.GetItem(_PurchaseOrderReceiptToEdit.ID));
            }
          
          //Note: After printing we need to refresh the list of reports in the print menu in case the user added/deleted a report
          Util.ReportFillList((ListTool)this.ultraToolbarsManager1.Tools["listToolReports"], GARRATO.GarroNex.BLL.PurchaseOrderReceiptList.ReportKey, GARRATO.GarroNex.BLL.PurchaseOrderReceiptDetailedReportData.ReportKey);

          break;
      }//switch

    }
    /// <summary>
    /// Rereads each top-level row's values from its bound item; child serial rows are not walked
    /// here.
    /// </summary>
    private void RefreshGrid()
    {
      int cnt = this.ultraGridItems.Rows.Count;
      if(cnt > 0)
      {
        // Refresh each row.
        foreach(UltraGridRow row in this.ultraGridItems.Rows)
        {
          row.Refresh(RefreshRow.ReloadData);

        }
      }

    }

    /// <summary>
    /// History is enabled only in view-only mode. Because this runs on every idle cycle, it picks
    /// up the switch to view-only made after a SaveOnly.
    /// </summary>
    private void SetButtonState()
    {
      this.ultraToolbarsManager1.Tools["buttonToolHistory"].SharedProps.Enabled = _ViewOnlyMode;
    }


    private void OnIdle(object sender, EventArgs e)
    {
      SetButtonState();
    }

    #endregion
    #region Internal utility functions
    /// <summary>
    /// General enable/disable logic for all controls - call first THEN overrides can be done afterwards
    /// </summary>
    private void SetupUIForPassedInObject()
    {
      // Right level 4 allows deleting rows, and a level below 3 makes everything read-only.
      // View-only mode forces read-only with no delete, whatever the rights.
      bool bAllowDelete = AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrder) == 4;
      bool bReadOnly = AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.PurchaseOrder) < 3;
      if(this._ViewOnlyMode)
      {
        bReadOnly = true;
        bAllowDelete = false;
      }



      if(bAllowDelete)
        this.ultraGridItems.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
      else
        this.ultraGridItems.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;

      if(bReadOnly)
      {
        this.ultraGridItems.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
        this.ultraGridItems.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
      }
      else
      {
        this.ultraGridItems.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
        this.ultraGridItems.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
      }

      this.ultraToolbarsManager1.Tools["buttonToolSaveAndExit"].SharedProps.Visible = !bReadOnly;
      this.ultraToolbarsManager1.Tools["buttonToolSave"].SharedProps.Visible = !bReadOnly;
      // The Exit tool is always hidden; the form closes through the window, Save and Exit, or the
      // close hotkey.
      this.ultraToolbarsManager1.Tools["buttonToolExit"].SharedProps.Visible = false;

      // The header fields follow the same read-only rule as the grid.
      this.ultraGZDateTimePickerDateReceived.Enabled = !bReadOnly;
      this.ultraTextEditorInvoiceNumber.Enabled = !bReadOnly;
      this.ultraTextEditorSupplierName.Enabled = !bReadOnly;
    }
    /// <summary>
    /// Cell click actions are turned off while the data source is replaced, then turned back on.
    /// This is called again after each save, because Save returns a new receipt object that has to
    /// be rebound.
    /// </summary>
    private void BindForm()
    {
      ultraGridItems.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellClickAction, false);
      Util.BindField(this.ultraGridItems, "DataSource", _PurchaseOrderReceiptToEdit, "Items");
      Util.BindField(ultraGZDateTimePickerDateReceived, "Value", _PurchaseOrderReceiptToEdit, "ReceivedDate");
      ultraGridItems.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellClickAction, true);

    }
    /// <summary>
    /// Shows the broken-rule text for the hovered grid element in the shared tooltip.
    /// </summary>
    private void OnMouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
    {
      Util.GridShowBrokenRulesToolTip(e , _MyToolTip);

    }
    #endregion
    #region public properties

    /// <summary>
    /// Setting the receipt also loads the full part pick list, which OnInitializeRow uses to build
    /// part display names, so this must be set before the grid binds.
    /// </summary>
    public PurchaseOrderReceipt PurchaseOrderReceiptToEdit
    {
      get { return _PurchaseOrderReceiptToEdit; }
      set
      {
        _PurchaseOrderReceiptToEdit = value;
        _Parts = PartPickList.GetAllParts();
      }
    }
    /// <summary>
    /// True once any save path has saved the receipt; callers can check it after the form closes.
    /// </summary>
    public bool ChangesMade
    {
      get { return _ChangesMade; }
    }
    #endregion
    #region private properties

    /// <summary>
    /// Returns true when the caller may go ahead (close or print) and false to stop. Focus is moved
    /// off the grid and UpdateData commits any pending cell edit, so the receipt's IsDirty and
    /// IsSavable reflect the latest input.
    /// </summary>
    private bool RecordActionHandler(RecordActionType ActionType)
    {
      //Get rid of the cursor in the grid because once saved the controls go away and whatnot and it crashes.

      this.ultraLabelDateReceived.Focus();
      ultraGridItems.UpdateData();

      DialogResult dRes;
      switch(ActionType)
      {
        // Save and exit always asks for confirmation first. A savable receipt is saved and the
        // form closes, with _ChangesSavedAlready set so OnClosing does not prompt again.
        case RecordActionType.SaveAndExit:
          //Save and exit
          dRes = Util.PromptYesNoCancelFromLocaleKey("ReallySave");
          if(dRes != DialogResult.Yes)
            return false;
          if(_PurchaseOrderReceiptToEdit.IsSavable)
          {
            _PurchaseOrderReceiptToEdit.ApplyEdit();
            _PurchaseOrderReceiptToEdit.Save();
            _ChangesSavedAlready = true;
            _ChangesMade = true;
            Close();
            return true;
          }
          else
          {
            //validation error
            if(_PurchaseOrderReceiptToEdit.IsDirty)
            {
              //Ensure that broken rulesitems are visible
              this.ultraGridItems.Rows.ExpandAll(false);
              //Display broken rules
              dRes = Util.PromptForBrokenRulesCancelSave();
              // Yes on the broken-rules prompt discards the changes and closes; any other answer
              // keeps the form open.
              if(dRes == DialogResult.Yes)
              {
                _ChangesSavedAlready = true;
                Close();
                return true;
              }
              else
                return false;

            }
            else
            {
              //Nothing to save, close anyway
              _ChangesSavedAlready = true;
              // A receipt that is neither savable nor dirty has nothing to save, so the form just
              // closes.
              Close();
              return true;
            }
          }// IsSavable

        // After saving, the form rebinds to the object that Save returned and switches to
        // view-only. An unsavable receipt returns true without saving or showing a message.
        case RecordActionType.SaveOnly:
          // Save (item may be new OR exisiting)
          if(_PurchaseOrderReceiptToEdit.IsSavable)
          {
            dRes = Util.PromptYesNoCancelFromLocaleKey("ReallySave");
            if(dRes != DialogResult.Yes)
              return false;
            _PurchaseOrderReceiptToEdit.ApplyEdit();
            _PurchaseOrderReceiptToEdit = (PurchaseOrderReceipt)_PurchaseOrderReceiptToEdit.Save();
            BindForm();
            _ChangesMade = true;
            _ViewOnlyMode = true;
            SetupUIForPassedInObject();
            return true;
          }
          else
          {
            //Cant save due business rule
            return true;
          }

        // A clean receipt returns true at once. Cancel stops the caller, and No falls through to
        // return true without saving. Yes needs a second confirmation, then saves, or shows the
        // broken-rules prompt if the receipt cannot be saved.
        case RecordActionType.PromptToSave:
          //Prompt to save
          if(_PurchaseOrderReceiptToEdit.IsDirty)
          {
            dRes = Util.PromptForSave();
            if(dRes == DialogResult.Cancel)
              return false;
            if(dRes == DialogResult.Yes)
            {
              if(Util.PromptYesNoCancelFromLocaleKey("ReallySave") != DialogResult.Yes)
                return false;
              //Save it
              if(_PurchaseOrderReceiptToEdit.IsSavable)
              {
                _PurchaseOrderReceiptToEdit.ApplyEdit();
                _PurchaseOrderReceiptToEdit = (PurchaseOrderReceipt)_PurchaseOrderReceiptToEdit.Save();
                BindForm();
                _ChangesMade = true;
                return true;
              }
              else
              {
                //Show broken rules dialog
                if(_PurchaseOrderReceiptToEdit.IsDirty)
                {
                  //Ensure that broken rulesitems are visible
                  this.ultraGridItems.Rows.ExpandAll(false);
                  dRes = Util.PromptForBrokenRulesCancelSave();
                  if(dRes == DialogResult.Yes)
                    return true;
                  else
                    return false;
                }
              }
            }
          }
          return true;
        // SaveAndNew has no action here and ends with the false return below.
        case RecordActionType.SaveAndNew:
          break;

      }//switch
      return false;
    }
    /// <summary>
    /// Replaces the receipt with a new empty one and rebinds; any exception is shown in a message
    /// box instead of being thrown.
    /// </summary>
    private void ClearForm()
    {
      //Blank out the form
      try
      {
        _PurchaseOrderReceiptToEdit = PurchaseOrderReceipt.NewItem();
        BindForm();
      }
      catch(Exception exc)
      {
        DialogResult Res = MessageBox.Show(exc.Message + ": " + exc.Source);
      }
    }
    /// <summary>
    /// Only top-band item rows get highlighting and a part name; the broken-rule icons at the end
    /// apply to rows of every band.
    /// </summary>
    private void OnInitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
    {
      if(e.Row.Band.Index == 0)
      {

        //Set cell appearance for outstanding column
        if((decimal)e.Row.Cells["QuantityAndPartsOutstanding"].Value < 1.0M)
        {
          //Highlight
          e.Row.Cells["QuantityAndPartsOutstanding"].Appearance.ForeColor = SystemColors.HighlightText;
          // An outstanding value below 1 is highlighted: 0.5 is highlighted, while 1 or 2 show
          // normally.
          e.Row.Cells["QuantityAndPartsOutstanding"].Appearance.BackColor = SystemColors.Highlight;
        }
        else
        {
          //Normal
          e.Row.Cells["QuantityAndPartsOutstanding"].Appearance.ForeColor = SystemColors.WindowText;
          e.Row.Cells["QuantityAndPartsOutstanding"].Appearance.BackColor = SystemColors.Window;
        }
        if(e.Row.Cells["PartDisplayValue"].Value == null)
        {
          // The part name is built once per row, from PartID looked up in _Parts, using the global
          // part display format. The cell holds a GridNameValueCellItem, so its button can open
          // the part record.
          Guid g = (Guid)e.Row.Cells["PartID"].Value;
          PartPickList.PartPickListInfo pp = _Parts[g];
          string s = pp.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat);
          e.Row.Cells["PartDisplayValue"].Value = new GARRATO.GarroNex.BLL.GridNameValueCellItem((Guid)e.Row.Cells["PartID"].Value, s, GARRATO.GarroNex.BLL.RootObjectTypes.Part);
        }

      }//band 0
      //perform general grid init - include broken rule checks
      Util.GridShowBrokenRulesErrorIcons(e);

    }

    /// <summary>
    /// Only QuantityReceived edits are checked. A negative value, or one above QuantityOutstanding,
    /// is cancelled with a message. On rows that track serials, serial records are then added or
    /// removed from the end until the count matches. Example: outstanding 5 with 3 serials;
    /// entering 5 adds 2 serials, and entering 1 removes the last 2.
    /// </summary>
    private void OnBeforeCellUpdate(object sender, Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs e)
    {
      //When updating the quantity received we need to check to ensure that they have not received more than outstanding
      //AND on quantity changed we need to ensure there are an equal number of serial numbers for the item as parts received !!!
      if(e.Cell.Column.Key == "QuantityReceived")
      {
        //check to ensure they are not receiving more than outstanding
        if((decimal)e.NewValue < 0)
          e.Cancel = true;
        if((decimal)e.NewValue > (decimal)e.Cell.Row.Cells["QuantityOutstanding"].Value)
          e.Cancel = true;
        //Reject the update operation for the cell.
        if(e.Cancel == true)
        {
          DialogResult dRes = MessageBox.Show(Util._ControlText.GetLocalizedText("Invalid Number"));
          return;
        }
        else
        {
          if(!(bool)e.Cell.Row.Cells["QuantityDetailFieldsEnabled"].Value)
            return;

          // The receipt item is found by its ID converted to a string.
          PurchaseOrderReceiptItem poi = _PurchaseOrderReceiptToEdit.Items[((Guid)e.Cell.Row.Cells["ID"].Value).ToString()];

          if(poi.SerialNumbers.Count == (decimal)e.NewValue)
            return;

          if(poi.SerialNumbers.Count < (decimal)e.NewValue)
          {
            decimal d = ((decimal)e.NewValue) - poi.SerialNumbers.Count;
            // d can be fractional; with 2 serials and a new value of 3.5, d is 1.5, so z runs 0
            // and 1 and adds 2 records.
            for(int z = 0; z < d; z++)
            {
              PartSerial s = poi.SerialNumbers.Add(GARRATO.GarroNex.BLL.RootObjectTypes.PartSerial);
              s.PurchaseOrderReceiptItemID = poi.ID;
              s.PartID = poi.PartID;
              s.PartWarehouseID = poi.PartWarehouseID;
            }
            return;
          }

          if(poi.SerialNumbers.Count > (decimal)e.NewValue)
          {
            decimal d = poi.SerialNumbers.Count - ((decimal)e.NewValue);
            for(int z = 0; z < d; z++)
            {
              // Removes from the end, so the serials entered first are kept.
              poi.SerialNumbers.RemoveAt(poi.SerialNumbers.Count - 1);
            }
            return;
          }
        }//cancel
      }//value changed

    }
    /// <summary>
    /// Builds the summary display format as "Total=" followed by the source column's format and "
    /// Tax extra".
    /// </summary>
    private void OnSummaryValueChanged(object sender, Infragistics.Win.UltraWinGrid.SummaryValueChangedEventArgs e)
    {
      e.SummaryValue.SummarySettings.DisplayFormat = "Total=" + e.SummaryValue.SummarySettings.SourceColumn.Format + " Tax extra";

    }
    private void OnClickCellButton(object sender, CellEventArgs e)
    {
      // The cell value is cast to GridNameValueCellItem; LaunchPartOrWareHouseForm ignores null or
      // empty values.
      LaunchPartOrWareHouseForm((GridNameValueCellItem)e.Cell.Value, e.Cell.Row.Index);
    }
    private void OnKeyUp(object sender, KeyEventArgs e)
    {
      //Handle editing of part or warehouse when user presses enter or spacebar
      if((e.KeyCode == Keys.Space) || (e.KeyCode == Keys.Return))
      {
        // Space or Enter on the active cell opens the linked record, the same action as clicking
        // the cell button.
        Infragistics.Win.UltraWinGrid.UltraGridCell cell = this.ultraGridItems.ActiveCell;
        if(cell != null && cell.Value != null)
        {
          if(cell.Value.GetType().ToString() == "GridNameValueCellItem")
          {
            e.Handled = true;
            LaunchPartOrWareHouseForm((GridNameValueCellItem)cell.Value, cell.Row.Index);
          }
        }
      }


    }
    /// <summary>
    /// Nothing opens for a missing item or an empty Guid; otherwise the record's editor opens for
    /// its root object type.
    /// </summary>
    private void LaunchPartOrWareHouseForm(GridNameValueCellItem ci, int RowIndex)
    {
      if(ci == null)
        return;
      if(ci.Value == Guid.Empty)
        return;
      //Enter into the PO item
      bool bRes = Util.EditRecord(ci.RootObjectType,ci.Value);

    }

    #region grid  stuff
    /// <summary>
    /// This assumes two bands: items (0) and serial numbers (1). Internal ID columns are hidden,
    /// and the unbound helper columns are added only if they do not already exist, so the restored
    /// layout and repeated setup never produce duplicates.
    /// </summary>
    private void SetupGrid()
    {
      ultraGridItems.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellClickAction, false);
      //Single column sorting
      this.ultraGridItems.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;

      this.ultraGridItems.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;

      //pre-localize
      Util.GridPreLocalize("PurchaseOrderReceiptItem", this.ultraGridItems.DisplayLayout.Bands[0]);
      // Both bands are pre-localized before the saved layout is applied.
      Util.GridPreLocalize("PurchaseOrderReceiptItem", this.ultraGridItems.DisplayLayout.Bands[1]);

      Util.FetchGridLayout("PurchaseOrderReceiptItems", "", ultraGridItems);

      Util.GridHideEditableBizObjectInternalFields(this.ultraGridItems);
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PurchaseOrderReceiptID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PurchaseOrderItemID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PurchaseOrderID"].Hidden = true;

      //Detail columns
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["PurchaseOrderReceiptItemID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["PartWarehouseID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["WorkorderItemPartID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["PartID"].Hidden = true;

      //column value overrides
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["QuantityReceived"].Format = "g29";
      (this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartWarehouseID"].Header).Caption = Util._ControlText.GetLocalizedText("Warehouse");
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["AdjustmentID"].Hidden = true;
      this.ultraGridItems.DisplayLayout.Bands[1].Columns["DateConsumed"].Hidden = true;

      //add the part display column
      if(this.ultraGridItems.DisplayLayout.Bands[0].Columns.Exists("PartDisplayValue"))
        (this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartDisplayValue"].Header).Caption = Util._ControlText.GetLocalizedText("Part");
      else
        this.ultraGridItems.DisplayLayout.Bands[0].Columns.Add("PartDisplayValue", Util._ControlText.GetLocalizedText("Part"));

      // Button style lets OnClickCellButton open the part through the GridNameValueCellItem set in
      // OnInitializeRow.
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartDisplayValue"].DataType = typeof(GARRATO.GarroNex.BLL.GridNameValueCellItem);
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartDisplayValue"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;

      //hide internal column
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartID"].Hidden = true;

      //decimal
      if(!this.ultraGridItems.DisplayLayout.Bands[0].Columns.Exists("QuantityOutstanding"))
        this.ultraGridItems.DisplayLayout.Bands[0].Columns.Add("QuantityOutstanding");
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["QuantityOutstanding"].DataType = typeof(decimal);
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["QuantityOutstanding"].Hidden = true;

      //bool
      if(!this.ultraGridItems.DisplayLayout.Bands[0].Columns.Exists("QuantityDetailFieldsEnabled"))
        this.ultraGridItems.DisplayLayout.Bands[0].Columns.Add("QuantityDetailFieldsEnabled");
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["QuantityDetailFieldsEnabled"].DataType = typeof(bool);
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["QuantityDetailFieldsEnabled"].Hidden = true;

      // The warehouse value list is built before text columns are made nullable and before the
      // activation rule below.
      FillWarehouseValueList();
      Util.SetTextColumnsNullable(ultraGridItems);
      //warehouse value can only be activated unless shift was held down on load
      if(!_ShiftKeyDownOnLoad)
        ultraGridItems.DisplayLayout.Bands[0].Columns["PartWarehouseID"].CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;

      ultraGridItems.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellClickAction, true);
    }


    private void FillWarehouseValueList()
    {
      // Existing value lists are cleared first, so calling this again rebuilds one list instead of
      // adding a duplicate.
      this.ultraGridItems.DisplayLayout.ValueLists.Clear();
      Infragistics.Win.ValueList vl = this.ultraGridItems.DisplayLayout.ValueLists.Add("PartWarehouses");
      // Guid.Empty comes first as the no-selection entry.
      vl.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
      // Fetches active warehouses plus those already chosen on this receipt; inactive ones that
      // appear because of that are shown greyed.
      PartWarehousePickList pl = PartWarehousePickList.GetActiveOnlyListWithExceptions(_PurchaseOrderReceiptToEdit.ListOfPartWarehousesSelected());
      foreach(PartWarehousePickList.PartWarehousePickListInfo i in pl)
      {
        if(i.Active)
          vl.ValueListItems.Add(i.ID, i.Name);
        else
        {
          //inactive warehouses are greyed out
          Infragistics.Win.ValueListItem vi = vl.ValueListItems.Add(i.ID, i.Name);
          vi.Appearance.ForeColor = SystemColors.GrayText;
        }
      }
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartWarehouseID"].ValueList = this.ultraGridItems.DisplayLayout.ValueLists["PartWarehouses"];
      // DropDownValidate limits entries to items in the list, while SuggestAppend completes typed
      // text from it.
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartWarehouseID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
      this.ultraGridItems.DisplayLayout.Bands[0].Columns["PartWarehouseID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
    }
    #endregion

    /// <summary>
    /// Hotkeys are checked only while a modifier key is held. A match for CloseForm closes the form
    /// and consumes the key; everything else goes to the base handler.
    /// </summary>
    protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
    {
      if(Control.ModifierKeys != Keys.None)
      {
        if(Util.HotKeys(keyData) == HotKeyAction.CloseForm)
        {
          Close();
          return true;
        }
      }
      return base.ProcessCmdKey(ref msg, keyData);
    }
    #region private form level variables

    //Stateful
    private PartPickList _Parts;

    /// <summary>
    /// Set by the constructor, and switched to true after a SaveOnly save, which makes the form
    /// read-only from then on.
    /// </summary>
    private bool _ViewOnlyMode;
    private bool _ShiftKeyDownOnLoad = false;
    private bool _ChangesMade = false;
    /// <summary>
    /// Set on every path that closes from RecordActionHandler, so OnClosing skips its save prompt.
    /// </summary>
    private bool _ChangesSavedAlready = false;
    /// <summary>
    /// Replaced with the object returned by Save on SaveOnly and PromptToSave, and by a new receipt
    /// in ClearForm.
    /// </summary>
    private PurchaseOrderReceipt _PurchaseOrderReceiptToEdit;

    #endregion

    #endregion

    /// <summary>
    /// Placed at x -336, outside the visible client area.
    /// </summary>
    private CheckBox checkDispatched;
    private ErrorProvider errorProvider1;
    private Panel panel1;
    private Panel panel2;
    private Panel panel3;
    private Splitter splitterGrid;
    private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
    private UltraToolbarsDockArea _Form_Toolbars_Dock_Area_Left;
    private UltraToolbarsDockArea _Form_Toolbars_Dock_Area_Right;
    private UltraToolbarsDockArea _Form_Toolbars_Dock_Area_Top;
    private UltraToolbarsDockArea _Form_Toolbars_Dock_Area_Bottom;
    private Infragistics.Win.Misc.UltraLabel ultraLabelDateReceived;
    private UltraGrid ultraGridItems;
    private GARRATO.WinForm.Controls.GZDateTimePicker ultraGZDateTimePickerDateReceived;
    private System.Windows.Forms.HelpProvider helpProvider;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditorSupplierName;
    private Infragistics.Win.Misc.UltraLabel ultraLabelSupplierName;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditorInvoiceNumber;
    private Infragistics.Win.Misc.UltraLabel ultraLabelInvoiceNumber;
    private System.ComponentModel.IContainer components;



    #endregion
  }
}
