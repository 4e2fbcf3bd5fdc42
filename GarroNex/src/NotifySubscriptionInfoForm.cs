/*
 * Shows and edits one NotifySubscription: a read-only event description, an optional time span
 * with its unit, an optional work order status filter, and a grid of delivery methods bound to the
 * subscription's Deliveries. The caller must set NotifySubscriptionToEdit before the form loads.
 * OnFormLoad checks the user's notification right, then fills the combos, binds fields, prepares
 * the grid and hides the panels this event type doesn't use. Toolbar actions and form closing go
 * through checkandpromptChanged, which saves, deletes or prompts, and uses _closePermitted so a
 * Close it starts skips the save prompt. _dataChanged records a save or delete and reaches the
 * caller through ChangesMade.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Remoting;
using CSLA;
using CSLA.Core;
using CSLA.Security;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    #region NotifySubscriptionInfoForm
    public class NotifySubscriptionInfoForm : System.Windows.Forms.Form
    {
        #region controls and data
        private System.Windows.Forms.CheckBox _CboxAutoEnabled; //Note: used for DataBinding only, not visible
        private System.Windows.Forms.ErrorProvider _ErrorProvider;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _UTBMmanager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UTBMdockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UTBMdockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UTBMdockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _UTBMdockAreaBottom;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor _UltraTextEditorName;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor _NumFrequency;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor _ComboItem;
        private Infragistics.Win.Misc.UltraLabel _ULabelName;
        private System.Windows.Forms.Panel _PanelName;
        private Infragistics.Win.UltraWinGrid.UltraGrid _GridDetail;
        private Infragistics.Win.Misc.UltraLabel _ULabelMiddleTip;
        private System.Windows.Forms.Panel _PanelMiddleTip;
        private Infragistics.Win.Misc.UltraLabel _ULabelFrequency;
        private System.Windows.Forms.Panel _PanelStatus;
        private GARRATO.WinForm.Controls.GZUltraComboEditor _ComboStatus;
        private System.Windows.Forms.Panel _PanelGrid;

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Set to true just before an intended Close from a save or delete path, so OnFormClosing
        /// does not ask again whether to save.
        /// </summary>
        private bool _closePermitted;
        /// <summary>
        /// Supplied by the caller through NotifySubscriptionToEdit and read throughout loading, so
        /// it must be non-null before Load. SaveOnly replaces it with the object that Save returns.
        /// </summary>
        private NotifySubscription _subscriptionToEdit;
        /// <summary>
        /// Becomes true only after a successful save or delete. Callers read it through ChangesMade
        /// to decide whether to refresh their own view.
        /// </summary>
        private bool _dataChanged;
        /// <summary>
        /// Holds the grid element under the last mouse-down, so the double-click handler can tell
        /// whether the click hit a data row.
        /// </summary>
        private UIElement _activeElement = null;
        #endregion


        //Required by the designer
        public NotifySubscriptionInfoForm()
            : base()
        {
            //This call is required by the Win Form Designer.
            InitializeComponent();
        }

        //Clean up any resources being used.
        protected override void Dispose(bool disposing)
        {
            // The components container owns the toolbar manager and error provider, so disposing
            // it releases them. This only happens on the disposing path, where managed objects may
            // still be touched.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ToolbarsManager_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("SaveToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_0 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RecordHistory");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteAndExit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveAndExit");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("RecordHistory");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SaveOnly");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Exit");
            Infragistics.Win.UltraWinToolbars.ButtonTool ToolbarsManager_Toolbar_Tool_10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteAndExit");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            this._CboxAutoEnabled = new System.Windows.Forms.CheckBox();
            this._UTBMmanager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._ErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this._UTBMdockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UTBMdockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UTBMdockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._UTBMdockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._PanelName = new System.Windows.Forms.Panel();
            this._ULabelName = new Infragistics.Win.Misc.UltraLabel();
            this._UltraTextEditorName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this._PanelMiddleTip = new System.Windows.Forms.Panel();
            this._NumFrequency = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this._ComboItem = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this._ULabelMiddleTip = new Infragistics.Win.Misc.UltraLabel();
            this._GridDetail = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._PanelStatus = new System.Windows.Forms.Panel();
            this._ComboStatus = new GARRATO.WinForm.Controls.GZUltraComboEditor();
            this._ULabelFrequency = new Infragistics.Win.Misc.UltraLabel();
            this._PanelGrid = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this._UTBMmanager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._ErrorProvider)).BeginInit();
            this._PanelName.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._UltraTextEditorName)).BeginInit();
            this._PanelMiddleTip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._NumFrequency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._ComboItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._GridDetail)).BeginInit();
            this._PanelStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._ComboStatus)).BeginInit();
            this._PanelGrid.SuspendLayout();
            this.SuspendLayout();
            // 
            // _CboxAutoEnabled
            // 
            this._CboxAutoEnabled.Location = new System.Drawing.Point(-336, 28);
            this._CboxAutoEnabled.Name = "_CboxAutoEnabled";
            this._CboxAutoEnabled.Size = new System.Drawing.Size(198, 27);
            this._CboxAutoEnabled.TabIndex = 5;
            // 
            // _UTBMmanager
            // 
            this._UTBMmanager.DesignerFlags = 1;
            this._UTBMmanager.DockWithinContainer = this;
            this._UTBMmanager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this._UTBMmanager.ShowFullMenusDelay = 500;
            ToolbarsManager_Toolbar.DockedColumn = 0;
            ToolbarsManager_Toolbar.DockedRow = 0;
            ToolbarsManager_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ToolbarsManager_Toolbar_Tool_0,
            ToolbarsManager_Toolbar_Tool_1,
            ToolbarsManager_Toolbar_Tool_2,
            ToolbarsManager_Toolbar_Tool_3,
            ToolbarsManager_Toolbar_Tool_5});
            ToolbarsManager_Toolbar.Text = "SaveToolbar";
            this._UTBMmanager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ToolbarsManager_Toolbar});
            this._UTBMmanager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this._UTBMmanager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this._UTBMmanager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            appearance1.Image = global::A.B.SaveExit32;
            ToolbarsManager_Toolbar_Tool_6.SharedProps.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = global::A.B.SaveExit16;
            ToolbarsManager_Toolbar_Tool_6.SharedProps.AppearancesSmall.Appearance = appearance2;
            ToolbarsManager_Toolbar_Tool_6.SharedProps.Caption = "SaveAndExit";
            ToolbarsManager_Toolbar_Tool_6.SharedProps.AccessibleDescription = "Control_gridToolBar_saveandexit";
            appearance3.Image = global::A.B.RecordHistory32;
            ToolbarsManager_Toolbar_Tool_7.SharedProps.AppearancesLarge.Appearance = appearance3;
            appearance4.Image = global::A.B.RecordHistory16;
            ToolbarsManager_Toolbar_Tool_7.SharedProps.AppearancesSmall.Appearance = appearance4;
            ToolbarsManager_Toolbar_Tool_7.SharedProps.Caption = "RecordHistory";
            ToolbarsManager_Toolbar_Tool_8.SharedProps.Caption = "SaveOnly";
            ToolbarsManager_Toolbar_Tool_8.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            ToolbarsManager_Toolbar_Tool_9.SharedProps.Caption = "Exit";
            ToolbarsManager_Toolbar_Tool_9.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            appearance5.Image = global::A.B.Delete32;
            ToolbarsManager_Toolbar_Tool_10.SharedProps.AppearancesLarge.Appearance = appearance5;
            appearance6.Image = global::A.B.Delete16;
            ToolbarsManager_Toolbar_Tool_10.SharedProps.AppearancesSmall.Appearance = appearance6;
            ToolbarsManager_Toolbar_Tool_10.SharedProps.Caption = "DeleteAndExit";
            this._UTBMmanager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ToolbarsManager_Toolbar_Tool_6,
            ToolbarsManager_Toolbar_Tool_7,
            ToolbarsManager_Toolbar_Tool_8,
            ToolbarsManager_Toolbar_Tool_9,
            ToolbarsManager_Toolbar_Tool_10});
            this._UTBMmanager.UseLargeImagesOnToolbar = true;
            this._UTBMmanager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._ToolbarsManager_ToolClick);
            // 
            // _ErrorProvider
            // 
            this._ErrorProvider.ContainerControl = this;
            // 
            // _UTBMdockAreaLeft
            // 
            this._UTBMdockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UTBMdockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this._UTBMdockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._UTBMdockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UTBMdockAreaLeft.Location = new System.Drawing.Point(0, 43);
            this._UTBMdockAreaLeft.Name = "_UTBMdockAreaLeft";
            this._UTBMdockAreaLeft.Size = new System.Drawing.Size(0, 483);
            this._UTBMdockAreaLeft.ToolbarsManager = this._UTBMmanager;
            // 
            // _UTBMdockAreaRight
            // 
            this._UTBMdockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UTBMdockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this._UTBMdockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._UTBMdockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UTBMdockAreaRight.Location = new System.Drawing.Point(574, 43);
            this._UTBMdockAreaRight.Name = "_UTBMdockAreaRight";
            this._UTBMdockAreaRight.Size = new System.Drawing.Size(0, 483);
            this._UTBMdockAreaRight.ToolbarsManager = this._UTBMmanager;
            // 
            // _UTBMdockAreaTop
            // 
            this._UTBMdockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UTBMdockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this._UTBMdockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._UTBMdockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UTBMdockAreaTop.Location = new System.Drawing.Point(0, 0);
            this._UTBMdockAreaTop.Name = "_UTBMdockAreaTop";
            this._UTBMdockAreaTop.Size = new System.Drawing.Size(574, 43);
            this._UTBMdockAreaTop.ToolbarsManager = this._UTBMmanager;
            // 
            // _UTBMdockAreaBottom
            // 
            this._UTBMdockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._UTBMdockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this._UTBMdockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._UTBMdockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._UTBMdockAreaBottom.Location = new System.Drawing.Point(0, 526);
            this._UTBMdockAreaBottom.Name = "_UTBMdockAreaBottom";
            this._UTBMdockAreaBottom.Size = new System.Drawing.Size(574, 0);
            this._UTBMdockAreaBottom.ToolbarsManager = this._UTBMmanager;
            // 
            // _PanelName
            // 
            this._PanelName.Controls.Add(this._ULabelName);
            this._PanelName.Controls.Add(this._UltraTextEditorName);
            this._PanelName.Dock = System.Windows.Forms.DockStyle.Top;
            this._PanelName.Location = new System.Drawing.Point(0, 43);
            this._PanelName.Name = "_PanelName";
            this._PanelName.Size = new System.Drawing.Size(574, 73);
            this._PanelName.TabIndex = 101;
            // 
            // _ULabelName
            // 
            this._ULabelName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._ULabelName.Location = new System.Drawing.Point(10, 0);
            this._ULabelName.Name = "_ULabelName";
            this._ULabelName.Size = new System.Drawing.Size(564, 18);
            this._ULabelName.TabIndex = 155;
            this._ULabelName.Tag = "";
            this._ULabelName.Text = "Event description";
            this._ULabelName.WrapText = false;
            // 
            // _UltraTextEditorName
            // 
            this._UltraTextEditorName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._UltraTextEditorName.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft;
            this._UltraTextEditorName.Font = new System.Drawing.Font("Verdana", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this._UltraTextEditorName.Location = new System.Drawing.Point(10, 18);
            this._UltraTextEditorName.Multiline = true;
            this._UltraTextEditorName.Name = "_UltraTextEditorName";
            this._UltraTextEditorName.ReadOnly = true;
            this._UltraTextEditorName.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this._UltraTextEditorName.Size = new System.Drawing.Size(554, 47);
            this._UltraTextEditorName.TabIndex = 149;
            // 
            // _PanelMiddleTip
            // 
            this._PanelMiddleTip.Controls.Add(this._NumFrequency);
            this._PanelMiddleTip.Controls.Add(this._ComboItem);
            this._PanelMiddleTip.Controls.Add(this._ULabelMiddleTip);
            this._PanelMiddleTip.Dock = System.Windows.Forms.DockStyle.Top;
            this._PanelMiddleTip.Location = new System.Drawing.Point(0, 163);
            this._PanelMiddleTip.Name = "_PanelMiddleTip";
            this._PanelMiddleTip.Size = new System.Drawing.Size(574, 73);
            this._PanelMiddleTip.TabIndex = 154;
            // 
            // _NumFrequency
            // 
            this._NumFrequency.Location = new System.Drawing.Point(10, 28);
            this._NumFrequency.MinValue = 0;
            this._NumFrequency.Name = "_NumFrequency";
            this._NumFrequency.PromptChar = ' ';
            this._NumFrequency.Size = new System.Drawing.Size(86, 24);
            this._NumFrequency.TabIndex = 151;
            // 
            // _ComboItem
            // 
            this._ComboItem.Location = new System.Drawing.Point(106, 28);
            this._ComboItem.Name = "_ComboItem";
            this._ComboItem.Size = new System.Drawing.Size(172, 24);
            this._ComboItem.TabIndex = 153;
            // 
            // _ULabelMiddleTip
            // 
            this._ULabelMiddleTip.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._ULabelMiddleTip.Location = new System.Drawing.Point(0, 0);
            this._ULabelMiddleTip.Name = "_ULabelMiddleTip";
            this._ULabelMiddleTip.Size = new System.Drawing.Size(564, 18);
            this._ULabelMiddleTip.TabIndex = 150;
            this._ULabelMiddleTip.Tag = "";
            this._ULabelMiddleTip.Text = "Send notifications if this subscription was last sent more than this amount of ti" +
                "me ago";
            this._ULabelMiddleTip.WrapText = false;
            // 
            // _GridDetail
            // 
            this._GridDetail.Cursor = System.Windows.Forms.Cursors.Hand;
            this._GridDetail.DisplayLayout.AddNewBox.Hidden = false;
            this._GridDetail.DisplayLayout.CaptionAppearance = appearance7;
            this._GridDetail.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this._GridDetail.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this._GridDetail.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this._GridDetail.Dock = System.Windows.Forms.DockStyle.Fill;
            this._GridDetail.Location = new System.Drawing.Point(0, 0);
            this._GridDetail.Name = "_GridDetail";
            this._GridDetail.Size = new System.Drawing.Size(574, 290);
            this._GridDetail.TabIndex = 103;
            this._GridDetail.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.GridDetailBeforeRowInsert);
            this._GridDetail.DoubleClick += new System.EventHandler(this.GridDetailDoubleClick);
            this._GridDetail.KeyUp += new System.Windows.Forms.KeyEventHandler(this.GridDetail_KeyUp);
            this._GridDetail.MouseDown += new System.Windows.Forms.MouseEventHandler(this.GridDetailMouseDown);
            // 
            // _PanelStatus
            // 
            this._PanelStatus.Controls.Add(this._ComboStatus);
            this._PanelStatus.Controls.Add(this._ULabelFrequency);
            this._PanelStatus.Dock = System.Windows.Forms.DockStyle.Top;
            this._PanelStatus.Location = new System.Drawing.Point(0, 116);
            this._PanelStatus.Name = "_PanelStatus";
            this._PanelStatus.Size = new System.Drawing.Size(574, 47);
            this._PanelStatus.TabIndex = 155;
            // 
            // _ComboStatus
            // 
            this._ComboStatus.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            this._ComboStatus.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Never;
            this._ComboStatus.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            appearance8.BackColor = System.Drawing.SystemColors.GrayText;
            valueListItem6.Appearance = appearance8;
            valueListItem6.DataValue = new System.Guid("4f0ed52a-2072-46c9-b385-30a3fa0cf2ac");
            valueListItem6.DisplayText = "";
            this._ComboStatus.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem6});
            this._ComboStatus.LimitToList = true;
            this._ComboStatus.Location = new System.Drawing.Point(10, 18);
            this._ComboStatus.Name = "_ComboStatus";
            this._ComboStatus.ReadOnly = true;
            this._ComboStatus.Size = new System.Drawing.Size(566, 25);
            this._ComboStatus.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
            this._ComboStatus.TabIndex = 152;
            // 
            // _ULabelFrequency
            // 
            this._ULabelFrequency.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this._ULabelFrequency.Location = new System.Drawing.Point(10, 0);
            this._ULabelFrequency.Name = "_ULabelFrequency";
            this._ULabelFrequency.Size = new System.Drawing.Size(554, 18);
            this._ULabelFrequency.TabIndex = 151;
            this._ULabelFrequency.Tag = "";
            this._ULabelFrequency.Text = "but only send if the quote/workorder is:";
            this._ULabelFrequency.WrapText = false;
            // 
            // _PanelGrid
            // 
            this._PanelGrid.Controls.Add(this._GridDetail);
            this._PanelGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this._PanelGrid.Location = new System.Drawing.Point(0, 236);
            this._PanelGrid.Name = "_PanelGrid";
            this._PanelGrid.Size = new System.Drawing.Size(574, 290);
            this._PanelGrid.TabIndex = 156;
            // 
            // NotifySubscriptionInfoForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(574, 526);
            this.Controls.Add(this._PanelGrid);
            this.Controls.Add(this._PanelMiddleTip);
            this.Controls.Add(this._PanelStatus);
            this.Controls.Add(this._PanelName);
            this.Controls.Add(this._CboxAutoEnabled);
            this.Controls.Add(this._UTBMdockAreaLeft);
            this.Controls.Add(this._UTBMdockAreaRight);
            this.Controls.Add(this._UTBMdockAreaBottom);
            this.Controls.Add(this._UTBMdockAreaTop);
            this.MinimumSize = new System.Drawing.Size(586, 563);
            this.Name = "NotifySubscriptionInfoForm";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.Text = "NotifySubscriptionInfoForm";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.OnFormClosing);
            this.Load += new System.EventHandler(this.OnFormLoad);
            ((System.ComponentModel.ISupportInitialize)(this._UTBMmanager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._ErrorProvider)).EndInit();
            this._PanelName.ResumeLayout(false);
            this._PanelName.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._UltraTextEditorName)).EndInit();
            this._PanelMiddleTip.ResumeLayout(false);
            this._PanelMiddleTip.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._NumFrequency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._ComboItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._GridDetail)).EndInit();
            this._PanelStatus.ResumeLayout(false);
            this._PanelStatus.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._ComboStatus)).EndInit();
            this._PanelGrid.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Runs once when the form first loads. The order matters: combo items are added before
        /// bindings are set, and the grid is bound before SetupGrid reads its band columns.
        /// </summary>
        private void OnFormLoad(object sender, System.EventArgs e)
        {
            //Turn on Hourglass cursor
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            //Make this form hidden until it's fully loaded
            this.Visible = false;

            Icon = A.B.NotificationDeliveryMethod16icon;

            // Any right below ReadOnly means the user may not even view subscriptions, so the form
            // reports this and closes before touching the subscription.
            if (AyaBizUtils.Right("Object.Notification") < (int)SecurityLevelTypes.ReadOnly)
            {
                System.Windows.Forms.MessageBox.Show(string.Format(Util._ControlText.GetLocalizedText("TextMsg_Error_NoRightsForAction"), Util._ControlText.GetLocalizedText("RootObjectType_" + RootObjectTypes.NotifySubscription.ToString() + "_plural")));
                Close();
                return;
            }

            //Init controls
            SetupComboBoxes();

            //Set up databinding
            SetupDataBindings();

            //Set up the delivery grid
            SetupGrid();

            //Set event description
            _UltraTextEditorName.Text = Util._ControlText.GetLocalizedText(_subscriptionToEdit.EventDescriptionLocalizedTextKey);

            //Setup permissions and states
            AdjustStateAndPermissions();

            //Restore the state of interface components and add plugin menu
            Util.LoadFormCustomization("NotifySubscriptionInfoForm", this, _UTBMmanager, false);
            // The plugin menu receives the live subscription object, so plugins act on the same
            // instance the form edits.
            Util.PluginInsertMenu(_UTBMmanager, new Util.PluginMenuOptionData(true, RootObjectTypes.NotifySubscription, _subscriptionToEdit, null));

            //Framework Localize
            Util.Localize(this);

            // These two visibility checks use the same flags that SetupDataBindings uses to decide
            // which bindings to make. A hidden panel therefore never holds a bound control.
            if (!_subscriptionToEdit.IsUserTimeFrameSelectableEvent)
            {
                _PanelMiddleTip.Visible = false;
            }
            if (!_subscriptionToEdit.IsWorkorderStatusEvent)
            {
                _PanelStatus.Visible = false;
            }

            //Restore hourglass cursor
            System.Windows.Forms.Cursor.Current = Cursors.Default;

            //Allow idle event for balloon help is possible
            Application.Idle += new System.EventHandler(AppEventMgrIdleEvent);

            //Show the form now that it is fully loaded
            this.Visible = true;
        }
        /// <summary>
        /// Cancels closing only when the close was not pre-approved and the save prompt returns
        /// false. That happens when the user picks Cancel, or declines to discard changes that
        /// break the rules.
        /// </summary>
        private void OnFormClosing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // When closing goes ahead, the idle handler is removed. A new delegate to the same
            // method compares equal to the one added in OnFormLoad, so the removal matches.
            if ((!_closePermitted) && (!checkandpromptChanged(RecordActionType.PromptToSave)))
                e.Cancel = true;
            else
            {
                //Deactivate idle task
                Application.Idle -= new System.EventHandler(AppEventMgrIdleEvent);

                //save the state of interface components
                Util.SaveFormCustomization("NotifySubscriptionInfoForm", this, _UTBMmanager, false);
            }
        }

        /// <summary>
        /// Dispatches on the tool key strings set in InitializeComponent. Keys not listed here do
        /// nothing.
        /// </summary>
        private void _ToolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            RecordHistoryForm RecordHistoryForm;
            switch (e.Tool.Key)
            {
                case "SaveAndExit":
                    checkandpromptChanged(RecordActionType.SaveAndExit);
                    break;
                case "RecordHistory":
                    // The history dialog gets only the audit fields of the subscription. It is
                    // disposed right after it returns, and its result is not used.
                    RecordHistoryForm = new RecordHistoryForm(_subscriptionToEdit.Creator, _subscriptionToEdit.Modifier, _subscriptionToEdit.Created, _subscriptionToEdit.Modified);
                    System.Windows.Forms.DialogResult dlgResRecordHistory = RecordHistoryForm.ShowDialog();
                    RecordHistoryForm.Dispose();
                    break;
                case "SaveOnly":
                    checkandpromptChanged(RecordActionType.SaveOnly);
                    break;
                case "Exit":
                    // Plain Exit does not set _closePermitted, so OnFormClosing still prompts if
                    // the subscription is dirty.
                    Close();
                    break;
                case "DeleteAndExit":
                    checkandpromptChanged(RecordActionType.DeleteAndExit);
                    break;
            }
        }

        #region Public Properties and misc

        #region PUBLIC PROPERTIES
        public NotifySubscription NotifySubscriptionToEdit
        {
            get { return _subscriptionToEdit; }
            set { _subscriptionToEdit = value; }
        }

        /// <summary>
        /// Read-only; it reports whether this form saved or deleted the subscription.
        /// </summary>
        public bool ChangesMade
        {
            get { return _dataChanged; }
        }

        #endregion
        #endregion

        //form footer/global functions
        #region form footer/global functions
        private bool checkandpromptChanged(RecordActionType act)
        {
            //Steal focus from any control bound to a field so it updates it's datasource and command object
            _ULabelMiddleTip.Focus();

            // Return value: true means the action finished or the form may close; false means stay
            // open. OnFormClosing relies on this meaning for PromptToSave.
            switch (act)
            {
                case RecordActionType.DeleteAndExit:
                    // Deletion uses the ID only. On a database error the form reports it and stays
                    // open, with _closePermitted left unchanged.
                    System.Windows.Forms.DialogResult drdresdel = Util.PromptForDelete();
                    if (drdresdel == System.Windows.Forms.DialogResult.Yes)
                    {
                        try
                        {
                            NotifySubscription.DeleteItem(_subscriptionToEdit.ID);
                        }
                        catch (Exception ex)
                        {
                            Util.ReportSQLError(ex);
                            return false;
                        }
                        _closePermitted = true;
                        Close();
                        _dataChanged = true;
                        return true;
                    }
                    return false;
                // Three outcomes. A savable object is saved and closed with _dataChanged set. A
                // dirty but unsavable object (broken rules) closes only if the user agrees to drop
                // the changes. A clean object just closes.
                case RecordActionType.SaveAndExit:
                    if (_subscriptionToEdit.IsSavable)
                    {
                        _subscriptionToEdit.ApplyEdit();
                        // The return value of Save is ignored here because the form is closing and
                        // won't use the object again.
                        _subscriptionToEdit.Save();
                        _closePermitted = true;
                        _dataChanged = true;
                        Close();
                        return true;
                    }
                    if (_subscriptionToEdit.IsDirty)
                    {
                        if (Util.PromptForBrokenRulesCancelSave() == System.Windows.Forms.DialogResult.Yes)
                        {
                            _closePermitted = true;
                            Close();
                            //no dataChanged here
                            return true;
                        }
                        return false;
                    }
                    _closePermitted = true;
                    Close();
                    //no datachanged
                    return true;
                // Save returns a new instance, so it is kept and the bindings are rebuilt against
                // it. Otherwise the controls would keep editing the stale copy. A non-savable
                // object returns true without any prompt.
                case RecordActionType.SaveOnly:
                    if (_subscriptionToEdit.IsSavable)
                    {
                        _subscriptionToEdit.ApplyEdit();
                        _subscriptionToEdit = (NotifySubscription)_subscriptionToEdit.Save();
                        // Calling SetupDataBindings again also hooks OnListChanged to the new
                        // object's broken-rules list.
                        SetupDataBindings();
                        _dataChanged = true;
                        return true;
                    }
                    return true;
                // Prompts only when there are unsaved edits. No saves if savable and otherwise
                // falls through to true. If Yes is chosen on an object with broken rules, the user
                // is asked whether to discard.
                case RecordActionType.PromptToSave:
                    if (_subscriptionToEdit.IsDirty)
                    {
                        System.Windows.Forms.DialogResult dlgres = Util.PromptForSave();
                        if (dlgres == System.Windows.Forms.DialogResult.Cancel)
                            return false; //Allow focus to be set back to the control but don't close the form
                        if (dlgres == System.Windows.Forms.DialogResult.Yes)
                        {
                            if (_subscriptionToEdit.IsSavable)
                            {
                                _subscriptionToEdit.ApplyEdit();
                                _subscriptionToEdit.Save();
                                _dataChanged = true;
                                return true;
                            }
                            else
                            {
                                if (_subscriptionToEdit.IsDirty)
                                {
                                    System.Windows.Forms.DialogResult dlgresbreak = Util.PromptForBrokenRulesCancelSave();
                                    if (dlgresbreak == System.Windows.Forms.DialogResult.Yes)
                                        return true;
                                    else
                                        return false;
                                }
                            }
                        }
                    }
                    return true;
                // This form does not offer SaveAndNew, and any action not handled above also
                // returns false.
                case RecordActionType.SaveAndNew:  //Not supported
                    return false;
            }

            return false;
        }

        /// <summary>
        /// Fills the unit combo in the order Days, Hours, Minutes, Months, Weeks, each with
        /// localized text. The status combo is filled only for work order status events, with the
        /// subscription's GuidValue passed in.
        /// </summary>
        private void SetupComboBoxes()
        {
            //Days/hours/minutes/months/weeks for the frequency selector
            Infragistics.Win.ValueListItem vli =_ComboItem.Items.Add(AyaUnitsOfTime.Days, Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_UnitsOfTimeDays"));
            _ComboItem.Items.Add(AyaUnitsOfTime.Hours, Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_UnitsOfTimeHours"));
            _ComboItem.Items.Add(AyaUnitsOfTime.Minutes, Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_UnitsOfTimeMinutes"));
            Infragistics.Win.ValueListItem vliMonths = _ComboItem.Items.Add(AyaUnitsOfTime.Months, Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_UnitsOfTimeMonths"));
            Infragistics.Win.ValueListItem vliWeeks = _ComboItem.Items.Add(AyaUnitsOfTime.Weeks, Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_UnitsOfTimeWeeks"));
            if (_subscriptionToEdit.IsWorkorderStatusEvent)
            {
                Util.FillGZComboBoxWithNameIDList("WorkOrderStatus",_ComboStatus, true, _subscriptionToEdit.GuidValue, false);
            }
        }

        #region datagrid DELETE functions
        //variables to keep track of when they DBL click row (tell one from the add new row)
        private void GridDetailMouseDown(object sender, MouseEventArgs e)
        {
            // Mouse-down comes before double-click, so this captures the element that the
            // double-click will ask about.
            _activeElement = _GridDetail.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
        }

        private void GridDetailDoubleClick(object sender, EventArgs e)
        {
            // GetContext returns null when the element is not inside a row, for example a header
            // or the add-new box, so those double-clicks are ignored.
            UltraGridRow row = (UltraGridRow)_activeElement.GetContext(typeof(UltraGridRow));
            if (row != null)
                LaunchNotifyDeliverySettingsForm();
        }

        private void GridDetail_KeyUp(object sender, KeyEventArgs e)
        {
            // Enter on an active row does the same as double-clicking a row.
            if (e.KeyCode == System.Windows.Forms.Keys.Return)
            {
                UltraGridRow aRow = _GridDetail.ActiveRow;
                if (aRow != null)
                {
                    LaunchNotifyDeliverySettingsForm();
                }
            }
        }

        /// <summary>
        /// After the settings dialog closes, the grid's value list is rebuilt so that added or
        /// renamed delivery settings show up. The dialog result is not used.
        /// </summary>
        private void LaunchNotifyDeliverySettingsForm()
        {
            NotifyDeliverySettingsForm nfsf = new NotifyDeliverySettingsForm();
            System.Windows.Forms.DialogResult dlgfr = nfsf.ShowDialog();
            RefreshDeliverGrid();
        }

        private void GridDetailBeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            // The grid's own row insert is always cancelled. New rows come only from the selector
            // dialog, which adds them through the business collection.
            e.Cancel = true;

            NotifySubscriptionDeliverySelector nds = new NotifySubscriptionDeliverySelector();
            nds.Subscription = _subscriptionToEdit;
            System.Windows.Forms.DialogResult dlgfr = nds.ShowDialog();

            // The selector may have changed the available delivery settings, so the value list is
            // rebuilt before any new row is added.
            if(nds.ListChanged)
                RefreshDeliverGrid();

            // An empty Guid means the user picked nothing, so no delivery is added.
            if (nds.SelectedNotifySubscriptionDeliveryID == System.Guid.Empty)
                return;

            // Adds the subscription ID and the chosen delivery setting ID to Deliveries. The bound
            // grid then shows the new row.
            NotifySubscriptionDelivery nsd = _subscriptionToEdit.Deliveries.Add(_subscriptionToEdit.ID, nds.SelectedNotifySubscriptionDeliveryID);
        }
        #endregion

        #region AppIdle event
        /// <summary>
        /// Attached in OnFormLoad and detached in OnFormClosing.
        /// </summary>
        private void AppEventMgrIdleEvent(object sender, System.EventArgs e)
        {
        }


        #endregion
        #endregion

        #region PAGE SPECIFIC GENERIC FUNCTIONS
        /// <summary>
        /// Tool visibility is always updated. The time-span editors are locked only when the event
        /// uses a time frame and the user's right is exactly ReadOnly.
        /// </summary>
        private void AdjustStateAndPermissions()
        {
            UpdateTools();

            if (_subscriptionToEdit.IsUserTimeFrameSelectableEvent)
            {
                _NumFrequency.ReadOnly = (AyaBizUtils.Right("Object.Notification") == (int)SecurityLevelTypes.ReadOnly);
                _ComboItem.ReadOnly = (AyaBizUtils.Right("Object.Notification") == (int)SecurityLevelTypes.ReadOnly);
            }
        }

        /// <summary>
        /// Worked cases: at ReadOnly, SaveAndExit, SaveOnly and DeleteAndExit are all hidden. At
        /// ReadWriteDelete all three are shown. At any other level the save tools show and delete
        /// stays hidden.
        /// </summary>
        private void UpdateTools()
        {
            //Control security
            _UTBMmanager.Tools["DeleteAndExit"].SharedProps.Visible = (AyaBizUtils.Right("Object.Notification") == (int)SecurityLevelTypes.ReadWriteDelete);
            bool ready_only = AyaBizUtils.Right("Object.Notification") == (int)SecurityLevelTypes.ReadOnly;
            _UTBMmanager.Tools["SaveAndExit"].SharedProps.Visible = !ready_only;
            // Combines the delete check with the read-only check, so delete shows only when both
            // allow it.
            _UTBMmanager.Tools["DeleteAndExit"].SharedProps.Visible &= !ready_only;
            _UTBMmanager.Tools["SaveOnly"].SharedProps.Visible = !ready_only;
        }

        //Set up and activate databindings
        private void SetupDataBindings()
        {
            // Each broken-rules change refreshes the error icons through OnListChanged.
            _subscriptionToEdit.GetBrokenRulesCollection().ListChanged += new System.ComponentModel.ListChangedEventHandler(OnListChanged);

            //Time frame number and unit binding
            if (_subscriptionToEdit.IsUserTimeFrameSelectableEvent)
            {
                // PendingSpan and PendingSpanUnit are bound only for events with a user-selectable
                // time frame, matching the panel that OnFormLoad hides otherwise.
                Util.BindField(_NumFrequency, "Value", _subscriptionToEdit, "PendingSpan");
                Util.BindField(_ComboItem, "Value", _subscriptionToEdit, "PendingSpanUnit");
            }

            //Status binding only for WO events
            if (_subscriptionToEdit.IsWorkorderStatusEvent)
            {
                // GuidValue is bound only for work order status events.
                Util.BindField(_ComboStatus, "Value", _subscriptionToEdit, "GuidValue");
            }

            //Grid binding
            Util.BindField(_GridDetail, "DataSource", _subscriptionToEdit, "Deliveries");
            

            //Activate databinding
            OnListChanged(null, null);
        }
        /// <summary>
        /// Ignores its arguments. It redraws the broken-rule feedback for the whole form, which is
        /// why SetupDataBindings can call it with nulls.
        /// </summary>
        private void OnListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
        {
            Util.BrokenRuleFeedback(this, _subscriptionToEdit, _ErrorProvider);
        }

        #endregion

        #region DATA GRID RELATED
        /// <summary>
        /// Needs the grid already bound to Deliveries, because it reads band 0 and its
        /// NotifyDeliveryMethodID column.
        /// </summary>
        private void SetupGrid()
        {
            Util.GridPreLocalize("NotifySubscriptionInfoForm_GridDetail", _GridDetail.DisplayLayout.Bands[0]);
            Util.FetchGridLayout("NotifySubscriptionInfoForm_GridDetail", "", _GridDetail);

            Util.GridHideEditableBizObjectInternalFields(_GridDetail);
            // The caption, add-button text and add-box style are set after the stored layout is
            // applied, so these values are the ones in effect.
            _GridDetail.DisplayLayout.Bands[0].Columns["NotifyDeliveryMethodID"].Header.Caption = Util._ControlText.GetLocalizedText("O.NotifyDeliverySetting");
            _GridDetail.DisplayLayout.Bands[0].AddButtonCaption = Util._ControlText.GetLocalizedText("NotifySubscriptionInfoForm_NewDeliveryMethodToolTip");
            _GridDetail.DisplayLayout.AddNewBox.Style = Infragistics.Win.UltraWinGrid.AddNewBoxStyle.Compact;

            // Also populates the NotifyDeliveryMethodID value list. The column would otherwise
            // show raw IDs.
            RefreshDeliverGrid();
        }

        //Pulled out because it is called when grid contents change which we need to update
        private void RefreshDeliverGrid()
        {
            // Clears all value lists first, so repeated calls don't fail on a duplicate "Delivery"
            // key or leave stale entries.
            _GridDetail.DisplayLayout.ValueLists.Clear();
            ValueList list= _GridDetail.DisplayLayout.ValueLists.Add("Delivery");

            //Fill delivery column with list of objects
            NotifyDeliverySettingPickList vlist = NotifyDeliverySettingPickList.GetList(User.CurrentThreadUserID);
            // With no delivery settings, the user may add one now. If they decline, the form
            // closes. If the settings dialog makes no change, the form also closes. Otherwise this
            // method calls itself to reload, repeating until settings exist or the user gives up.
            if (vlist.Count == 0)
            {
                //Notice to user that they have no delivery settings
                DialogResult dlgres = Util.PromptYesNoFromLocaleKey("NotifySubscriptionInfoForm_PromptNoDeliverySettingsPresentToAdd");
                // After Close on this branch, execution continues with an empty list, so the
                // column still gets its value list and style.
                if (dlgres != DialogResult.Yes)
                {
                    //close this window
                    Close();
                }
                else
                {
                    //otherwise do add then we can refresh this form from scratch
                    NotifyDeliverySettingsForm nds = new NotifyDeliverySettingsForm();
                    nds.ShowDialog();
                    if (!nds.ChangesMade)
                    {
                        //The user changed their mind
                        Close();
                        return;
                    }
                    //Re-load and refresh this form
                    RefreshDeliverGrid();
                    return;
                }
            }

            // Each entry maps a setting ID to its name, so the column shows names instead of raw
            // IDs.
            foreach (NotifyDeliverySettingPickList.NotifyDeliverySettingPickListInfo item in vlist)
            {
                Infragistics.Win.ValueListItem vli = list.ValueListItems.Add(item.ID, item.Name);
            }
            _GridDetail.DisplayLayout.Bands[0].Columns["NotifyDeliveryMethodID"].ValueList = _GridDetail.DisplayLayout.ValueLists["Delivery"];
            // DropDownValidate limits cell values to entries in the Delivery list.
            // AutoCompleteMode completes typed text from those names.
            _GridDetail.DisplayLayout.Bands[0].Columns["NotifyDeliveryMethodID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            _GridDetail.DisplayLayout.Bands[0].Columns["NotifyDeliveryMethodID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }
        #endregion

        #region HotKeyProcessor
        /// <summary>
        /// Key presses with no modifier keys keep the default handling. With a modifier,
        /// Util.HotKeys maps the combination to an action, and only CloseForm is handled here; a
        /// Close started this way still goes through the save prompt in OnFormClosing.
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            if (System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.None)
                return base.ProcessCmdKey(ref msg, keyData);

            HotKeyAction hka = Util.HotKeys(keyData);
            switch (hka)
            {
                case HotKeyAction.CloseForm:
                    Close();
                    return true;

                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }
        }
        #endregion
    }
    #endregion
}
