namespace GarroNex
{
	partial class ClientServiceRequestInfoForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox m_ChangesPendingFlag;

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_and_Exit = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_and_Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Request_History = new Infragistics.Win.UltraWinToolbars.ButtonTool("Request_History");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_and_New = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_and_New");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_Changes = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_Changes");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Delete_and_Exit = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete_and_Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Exit = new Infragistics.Win.UltraWinToolbars.ButtonTool("Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Accept_to_new = new Infragistics.Win.UltraWinToolbars.ButtonTool("Accept_to_new");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Accept_to_existing = new Infragistics.Win.UltraWinToolbars.ButtonTool("Accept_to_existing");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Reject = new Infragistics.Win.UltraWinToolbars.ButtonTool("Reject");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_and_Exit_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_and_Exit");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Request_History_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Request_History");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_Changes_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_Changes");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Save_and_New_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save_and_New");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Exit_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool _Delete_and_Exit_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete_and_Exit");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Accept_to_new_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Accept_to_new");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Accept_to_existing_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Accept_to_existing");
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool _Reject_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Reject");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            this.m_ChangesPendingFlag = new System.Windows.Forms.CheckBox();
            this.m_Toolbars_Manager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.m_pnlBody = new System.Windows.Forms.Panel();
            this.uteSn = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulReportedBy = new Infragistics.Win.Misc.UltraLabel();
            this.ulHeadline = new Infragistics.Win.Misc.UltraLabel();
            this.ulStatementHeading = new Infragistics.Win.Misc.UltraLabel();
            this.ulInformation = new Infragistics.Win.Misc.UltraLabel();
            this.uteLocation = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulLocation = new Infragistics.Win.Misc.UltraLabel();
            this.gzuceUnit = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this.uteTitle = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ulTitle = new Infragistics.Win.Misc.UltraLabel();
            this.ulNotesLabel = new Infragistics.Win.Misc.UltraLabel();
            this.uteNotesReadOnly = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.m_ErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.m_HelpProvider = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.m_Toolbars_Manager)).BeginInit();
            this.m_pnlBody.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uteSn)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteLocation)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzuceUnit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteTitle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteNotesReadOnly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_ErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // m_ChangesPendingFlag
            // 
            this.m_ChangesPendingFlag.Location = new System.Drawing.Point(-336, 28);
            this.m_ChangesPendingFlag.Name = "m_ChangesPendingFlag";
            this.m_ChangesPendingFlag.Size = new System.Drawing.Size(187, 27);
            this.m_ChangesPendingFlag.TabIndex = 5;
            // 
            // m_Toolbars_Manager
            // 
            this.m_Toolbars_Manager.DesignerFlags = 1;
            this.m_Toolbars_Manager.DockWithinContainer = this;
            this.m_Toolbars_Manager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.m_Toolbars_Manager.ShowFullMenusDelay = 500;
            _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar.DockedColumn = 0;
            _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar.DockedRow = 0;
            _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _Save_and_Exit,
            _Request_History,
            _Save_and_New,
            _Save_Changes,
            _Delete_and_Exit,
            _Exit,
            _Accept_to_new,
            _Accept_to_existing,
            _Reject});
            _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar.Text = "ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left";
            this.m_Toolbars_Manager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left_Toolbar});
            this.m_Toolbars_Manager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.m_Toolbars_Manager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.m_Toolbars_Manager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            _Save_and_Exit_2.SharedPropsInternal.AccessibleDescription = "Committal tool";
            appearance1.Image = global::GarroNex.Properties.Resources.SaveExit32;
            _Save_and_Exit_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::GarroNex.Properties.Resources.SaveExit16;
            _Save_and_Exit_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            _Save_and_Exit_2.SharedPropsInternal.Caption = "Save_and_Exit";
            appearance3.Image = global::GarroNex.Properties.Resources.RecordHistory32;
            _Request_History_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::GarroNex.Properties.Resources.RecordHistory16;
            _Request_History_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance4;
            _Request_History_2.SharedPropsInternal.Caption = "Request_History";
            _Save_Changes_2.SharedPropsInternal.Caption = "Save_Changes";
            _Save_Changes_2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance5.Image = global::GarroNex.Properties.Resources.SaveNew32;
            _Save_and_New_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::GarroNex.Properties.Resources.SaveNew16;
            _Save_and_New_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance6;
            _Save_and_New_2.SharedPropsInternal.Caption = "Save_and_New";
            _Exit_2.SharedPropsInternal.Caption = "Exit";
            _Exit_2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            appearance7.Image = global::GarroNex.Properties.Resources.Delete32;
            _Delete_and_Exit_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance7;
            appearance8.Image = global::GarroNex.Properties.Resources.Delete16;
            _Delete_and_Exit_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance8;
            _Delete_and_Exit_2.SharedPropsInternal.Caption = "Delete_and_Exit";
            appearance9.Image = global::GarroNex.Properties.Resources.CSRAccceptedToNewWO32;
            _Accept_to_new_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance9;
            appearance10.Image = global::GarroNex.Properties.Resources.CSRAccceptedToNewWO16;
            _Accept_to_new_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance10;
            _Accept_to_new_2.SharedPropsInternal.Caption = "Accept_to_new";
            appearance11.Image = global::GarroNex.Properties.Resources.CSRAcceptedToExistingWO32;
            _Accept_to_existing_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance11;
            appearance12.Image = global::GarroNex.Properties.Resources.CSRAcceptedToExistingWO16;
            _Accept_to_existing_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance12;
            _Accept_to_existing_2.SharedPropsInternal.Caption = "Accept_to_existing";
            appearance13.Image = global::GarroNex.Properties.Resources.CSRrejected32;
            _Reject_2.SharedPropsInternal.AppearancesLarge.Appearance = appearance13;
            appearance14.Image = global::GarroNex.Properties.Resources.CSRrejected16;
            _Reject_2.SharedPropsInternal.AppearancesSmall.Appearance = appearance14;
            _Reject_2.SharedPropsInternal.Caption = "Reject";
            this.m_Toolbars_Manager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            _Save_and_Exit_2,
            _Request_History_2,
            _Save_Changes_2,
            _Save_and_New_2,
            _Exit_2,
            _Delete_and_Exit_2,
            _Accept_to_new_2,
            _Accept_to_existing_2,
            _Reject_2});
            this.m_Toolbars_Manager.UseLargeImagesOnToolbar = true;
            this.m_Toolbars_Manager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.m_Toolbars_Manager_ToolClick);
            // 
            // m_pnlBody
            // 
            this.m_pnlBody.Controls.Add(this.uteSn);
            this.m_pnlBody.Controls.Add(this.ulReportedBy);
            this.m_pnlBody.Controls.Add(this.ulHeadline);
            this.m_pnlBody.Controls.Add(this.ulStatementHeading);
            this.m_pnlBody.Controls.Add(this.ulInformation);
            this.m_pnlBody.Controls.Add(this.uteLocation);
            this.m_pnlBody.Controls.Add(this.ulLocation);
            this.m_pnlBody.Controls.Add(this.gzuceUnit);
            this.m_pnlBody.Controls.Add(this.uteTitle);
            this.m_pnlBody.Controls.Add(this.ulTitle);
            this.m_pnlBody.Controls.Add(this.ulNotesLabel);
            this.m_pnlBody.Controls.Add(this.uteNotesReadOnly);
            this.m_pnlBody.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_pnlBody.Location = new System.Drawing.Point(0, 43);
            this.m_pnlBody.Name = "m_pnlBody";
            this.m_pnlBody.Size = new System.Drawing.Size(632, 554);
            this.m_pnlBody.TabIndex = 0;
            // 
            // uteSn
            // 
            this.uteSn.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uteSn.Location = new System.Drawing.Point(14, 261);
            this.uteSn.Name = "uteSn";
            this.uteSn.ReadOnly = true;
            this.uteSn.Size = new System.Drawing.Size(592, 24);
            this.uteSn.TabIndex = 134;
            // 
            // ulReportedBy
            // 
            this.ulReportedBy.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulReportedBy.Location = new System.Drawing.Point(14, 242);
            this.ulReportedBy.Name = "ulReportedBy";
            this.ulReportedBy.Size = new System.Drawing.Size(592, 19);
            this.ulReportedBy.TabIndex = 135;
            this.ulReportedBy.Tag = "";
            this.ulReportedBy.Text = "Reported by";
            // 
            // ulHeadline
            // 
            this.ulHeadline.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulHeadline.Font = new System.Drawing.Font("Microsoft Sans Serif", 20.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulHeadline.Location = new System.Drawing.Point(14, 7);
            this.ulHeadline.Name = "ulHeadline";
            this.ulHeadline.Size = new System.Drawing.Size(592, 51);
            this.ulHeadline.TabIndex = 133;
            this.ulHeadline.Tag = "";
            this.ulHeadline.Text = "Title";
            // 
            // ulStatementHeading
            // 
            this.ulStatementHeading.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulStatementHeading.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulStatementHeading.Location = new System.Drawing.Point(14, 65);
            this.ulStatementHeading.Name = "ulStatementHeading";
            this.ulStatementHeading.Size = new System.Drawing.Size(592, 57);
            this.ulStatementHeading.TabIndex = 132;
            this.ulStatementHeading.Tag = "";
            // 
            // ulInformation
            // 
            this.ulInformation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulInformation.Location = new System.Drawing.Point(14, 298);
            this.ulInformation.Name = "ulInformation";
            this.ulInformation.Size = new System.Drawing.Size(592, 18);
            this.ulInformation.TabIndex = 3;
            this.ulInformation.Tag = "";
            this.ulInformation.Text = "Unit";
            // 
            // uteLocation
            // 
            this.uteLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uteLocation.Location = new System.Drawing.Point(14, 203);
            this.uteLocation.Name = "uteLocation";
            this.uteLocation.ReadOnly = true;
            this.uteLocation.Size = new System.Drawing.Size(592, 24);
            this.uteLocation.TabIndex = 1;
            // 
            // ulLocation
            // 
            this.ulLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulLocation.Location = new System.Drawing.Point(14, 185);
            this.ulLocation.Name = "ulLocation";
            this.ulLocation.Size = new System.Drawing.Size(592, 18);
            this.ulLocation.TabIndex = 131;
            this.ulLocation.Tag = "";
            this.ulLocation.Text = "Location";
            // 
            // gzuceUnit
            // 
            this.gzuceUnit.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gzuceUnit.Location = new System.Drawing.Point(14, 323);
            this.gzuceUnit.Name = "gzuceUnit";
            this.gzuceUnit.ReadOnly = true;
            this.gzuceUnit.Size = new System.Drawing.Size(592, 24);
            this.gzuceUnit.TabIndex = 2;
            // 
            // uteTitle
            // 
            this.uteTitle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uteTitle.Location = new System.Drawing.Point(14, 148);
            this.uteTitle.Name = "uteTitle";
            this.uteTitle.ReadOnly = true;
            this.uteTitle.Size = new System.Drawing.Size(592, 24);
            this.uteTitle.TabIndex = 0;
            // 
            // ulTitle
            // 
            this.ulTitle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulTitle.Location = new System.Drawing.Point(14, 129);
            this.ulTitle.Name = "ulTitle";
            this.ulTitle.Size = new System.Drawing.Size(592, 19);
            this.ulTitle.TabIndex = 92;
            this.ulTitle.Tag = "";
            this.ulTitle.Text = "Title";
            // 
            // ulNotesLabel
            // 
            this.ulNotesLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ulNotesLabel.Location = new System.Drawing.Point(14, 354);
            this.ulNotesLabel.Name = "ulNotesLabel";
            this.ulNotesLabel.Size = new System.Drawing.Size(592, 19);
            this.ulNotesLabel.TabIndex = 127;
            this.ulNotesLabel.Tag = "";
            this.ulNotesLabel.Text = "Notes";
            // 
            // uteNotesReadOnly
            // 
            this.uteNotesReadOnly.AcceptsReturn = true;
            this.uteNotesReadOnly.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.uteNotesReadOnly.Location = new System.Drawing.Point(14, 380);
            this.uteNotesReadOnly.Multiline = true;
            this.uteNotesReadOnly.Name = "uteNotesReadOnly";
            this.uteNotesReadOnly.ReadOnly = true;
            this.uteNotesReadOnly.Size = new System.Drawing.Size(592, 149);
            this.uteNotesReadOnly.TabIndex = 5;
            // 
            // m_ErrorProvider
            // 
            this.m_ErrorProvider.ContainerControl = this;
            // 
            // _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left
            // 
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 43);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.Name = "_ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left";
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 554);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left.ToolbarsManager = this.m_Toolbars_Manager;
            // 
            // _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right
            // 
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(632, 43);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.Name = "_ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right";
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 554);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right.ToolbarsManager = this.m_Toolbars_Manager;
            // 
            // _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top
            // 
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.Name = "_ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top";
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(632, 43);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top.ToolbarsManager = this.m_Toolbars_Manager;
            // 
            // _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom
            // 
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 597);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.Name = "_ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom";
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(632, 0);
            this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = this.m_Toolbars_Manager;
            // 
            // ClientServiceRequestInfoForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(632, 597);
            this.Controls.Add(this.m_pnlBody);
            this.Controls.Add(this.m_ChangesPendingFlag);
            this.Controls.Add(this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top);
            this.m_HelpProvider.SetHelpKeyword(this, "");
            this.m_HelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.MinimumSize = new System.Drawing.Size(614, 563);
            this.Name = "ClientServiceRequestInfoForm";
            this.m_HelpProvider.SetShowHelp(this, true);
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ClientServiceRequestInfoForm_Closing);
            this.Load += new System.EventHandler(this.ClientServiceRequestInfoForm_Load);
            this.SizeChanged += new System.EventHandler(this.ClientServiceRequestInfoForm_SizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.m_Toolbars_Manager)).EndInit();
            this.m_pnlBody.ResumeLayout(false);
            this.m_pnlBody.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uteSn)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteLocation)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gzuceUnit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteTitle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uteNotesReadOnly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_ErrorProvider)).EndInit();
            this.ResumeLayout(false);

		}
		internal Infragistics.Win.UltraWinToolbars.UltraToolbarsManager m_Toolbars_Manager;
		internal System.Windows.Forms.Panel m_pnlBody;
		internal System.Windows.Forms.ErrorProvider m_ErrorProvider;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor uteTitle;
        private Infragistics.Win.Misc.UltraLabel ulReportedBy;
        private Infragistics.Win.Misc.UltraLabel ulTitle;
        private GARRATO.WinForm.Controls.GZUltraComboEditor gzuceUnit;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor uteLocation;
        private Infragistics.Win.Misc.UltraLabel ulLocation;
        internal Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Left;
        internal Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Right;
        internal Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Bottom;
        internal Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _ClientServiceRequestInfoForm_Toolbars_Dock_Area_Top;
        private Infragistics.Win.Misc.UltraLabel ulInformation;
        private System.Windows.Forms.HelpProvider m_HelpProvider;
        private Infragistics.Win.Misc.UltraLabel ulStatementHeading;
        private Infragistics.Win.Misc.UltraLabel ulHeadline;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor uteNotesReadOnly;
        private Infragistics.Win.Misc.UltraLabel ulNotesLabel;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor uteSn;
	}
}
