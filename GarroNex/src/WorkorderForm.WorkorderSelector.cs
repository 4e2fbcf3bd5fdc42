/*
 * Holds two parts of the workorder UI. The first adds handlers to the partial WorkorderForm for
 * grid row sizing, broken-rule icons and tooltips, deleting a row from a cell click, and a hot key
 * that closes the form. The second is the WorkorderSelector dialog, which fills a combo with the
 * workorders of one client, and optionally that client's quotes, leaving out one excluded ID.
 * Picking an entry stores its ID and shows its summary. Select closes the dialog with OK and
 * Cancel closes it with Cancel. ClientID, DoNotShowWorkorderID and IncludeQuotes must be set
 * before the form loads, because loading reads them.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	public partial class WorkorderForm : System.Windows.Forms.Form
	{
        //--------------------------------------------------------------
		private void AfterUltraGridRowSizingStart(object sender, Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventArgs e)
		{
			// The row-sizing editor's start and maximum size are both tied to panelLoans's size, minus 5
			// in width and 20 in height. For example, if panelLoans is 400 by 300, the editor starts at
			// 395 by 280 and can grow no larger.
			e.StartWidth = panelLoans.Width-5;
			e.StartHeight = panelLoans.Height-20;
            e.MaxHeight = panelLoans.Height - 20;
            e.MaxWidth = panelLoans.Width - 5;
		}
        //--------------------------------------------------------------
		private void E_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			//Broken rules handling
			Util.GridShowBrokenRulesErrorIcons(e);
		}
		//------------------------------------
		private void E_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
		{
			// toolTip1 is the tooltip used to show the broken rules for the cell under the mouse.
			Util.GridShowBrokenRulesToolTip(e, toolTip1);
		}
		//------------------------------------
		private void E_ClickCell(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			//delete row clicked?
			if(e.Cell.Column.Key == global::A.W.A(37621))
				this.gridLoans.DisplayLayout.ActiveRow.Delete();
		}
        //--------------------------------------------------------------
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            // With no modifier key held, the hot key lookup is skipped and the key goes straight
            // to normal handling.
            if (System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.None) return base.ProcessCmdKey(ref msg, keyData);

            // Util.HotKeys maps the key combination to an action. Only CloseForm is acted on here,
            // and every other result falls through to the base handling.
            switch (Util.HotKeys(keyData))
            {
                case HotKeyAction.CloseForm:
                    this.Close();
                    return true;
                //-----------
                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }//eoswitch
        }//-------------------------
	}
}

namespace GarroNex
{
	/// <summary>
	/// Select a workorder 
	/// </summary>
	public class WorkorderSelector : System.Windows.Forms.Form
	{
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private System.Windows.Forms.Panel panelMain;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor ultraComboClient;
        private Infragistics.Win.Misc.UltraLabel ultraLabelClient;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditorTallDescription;
        private Infragistics.Win.Misc.UltraLabel ultraLabelTallDesc;
        private System.ComponentModel.IContainer components;

		/// <summary>
		/// Empty means nothing is chosen. The idle handler disables the select button while this is
		/// empty, and Closing turns an empty value into DialogResult.Cancel.
		/// </summary>
		private Guid selectedWorkorderID = System.Guid.Empty;
		/// <summary>
		/// Read by LoadData to fetch the pick lists, so it must be set before Load or before a
		/// refresh.
		/// </summary>
		private Guid clientID = System.Guid.Empty;
		/// <summary>
		/// Entries whose ID equals this are left out of both the quote list and the workorder list.
		/// </summary>
		private Guid doNotShowWorkorderID = System.Guid.Empty;
        /// <summary>
        /// Kept after loading so that SelectionChanged can look up the Summary of the chosen ID.
        /// </summary>
        private GARRATO.GarroNex.BLL.WorkorderPickList workorderList;
        /// <summary>
        /// Assigned only when includeQuotes is true during LoadData, and otherwise stays null.
        /// </summary>
        private GARRATO.GarroNex.BLL.WorkorderQuotePickList quoteList;
        private bool includeQuotes;

		public WorkorderSelector()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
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
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(A.W.A(100260));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1523));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1556));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(19583));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1556));
			Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(1523));
			Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool(A.W.A(19583));
			Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance68 = new Infragistics.Win.Appearance();
			this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.panelMain = new System.Windows.Forms.Panel();
			this.ultraTextEditorTallDescription = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ultraLabelTallDesc = new Infragistics.Win.Misc.UltraLabel();
			this.ultraLabelClient = new Infragistics.Win.Misc.UltraLabel();
			this.ultraComboClient = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
			this.panelMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorTallDescription)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraComboClient)).BeginInit();
			this.SuspendLayout();
			// 
			// toolbarsManager
			// 
			this.toolbarsManager.DesignerFlags = 1;
			this.toolbarsManager.DockWithinContainer = this;
			this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			//
			//Toolbar
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(
                                      new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool9});

			ultraToolbar1.Text = A.W.A(144725);
			this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
			this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;

			appearance36.Image = A.B.Cancel32;
			buttonTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance36;

			appearance37.Image = A.B.Cancel16;
			buttonTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance37;
			buttonTool8.SharedPropsInternal.Caption = A.W.A(1556);


			appearance38.Image = A.B.OK32;
			buttonTool11.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;

			appearance39.Image = A.B.OK16;
			buttonTool11.SharedPropsInternal.AppearancesSmall.Appearance = appearance39;
			buttonTool11.SharedPropsInternal.Caption = A.W.A(1523);


			appearance40.Image = A.B.Refresh32;
			buttonTool10.SharedPropsInternal.AppearancesLarge.Appearance = appearance40;

			appearance41.Image = A.B.Refresh16;
			buttonTool10.SharedPropsInternal.AppearancesSmall.Appearance = appearance41;
			buttonTool10.SharedPropsInternal.Caption = A.W.A(19583);

			this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool8,
            buttonTool11,
            buttonTool10});
			this.toolbarsManager.UseLargeImagesOnToolbar = true;
			this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
			// 
			// panelMain
			//
			this.panelMain.Controls.Add(this.ultraTextEditorTallDescription);
			this.panelMain.Controls.Add(this.ultraLabelTallDesc);
			this.panelMain.Controls.Add(this.ultraLabelClient);
			this.panelMain.Controls.Add(this.ultraComboClient);
			this.panelMain.Cursor = System.Windows.Forms.Cursors.Default;
			this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelMain.Location = new System.Drawing.Point(0, 43);
			this.panelMain.Name = A.W.A(183532);
			this.panelMain.Size = new System.Drawing.Size(520, 114);
			this.panelMain.TabIndex = 0;
			// 
			// ultraTextEditorTallDescription
			// 
			this.ultraTextEditorTallDescription.Anchor = AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right;
			appearance68.BackGradientStyle = Infragistics.Win.GradientStyle.None;
			this.ultraTextEditorTallDescription.Appearance = appearance68;
			this.ultraTextEditorTallDescription.Enabled = false;
			this.ultraTextEditorTallDescription.Location = new System.Drawing.Point(3, 74);
			this.ultraTextEditorTallDescription.Name = A.W.A(33200);
			this.ultraTextEditorTallDescription.Size = new System.Drawing.Size(515, 24);
			this.ultraTextEditorTallDescription.TabIndex = 154;
			// 
			// ultraLabelTallDesc
			// 
			this.ultraLabelTallDesc.Anchor = AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right;
			this.ultraLabelTallDesc.Location = new System.Drawing.Point(3, 55);
			this.ultraLabelTallDesc.Name = A.W.A(33219);
			this.ultraLabelTallDesc.Size = new System.Drawing.Size(515, 19);
			this.ultraLabelTallDesc.TabIndex = 155;
			this.ultraLabelTallDesc.Tag = A.W.A(10430);
			this.ultraLabelTallDesc.Text = A.W.A(33240);
			// 
			// ultraLabelClient
			// 
			this.ultraLabelClient.Anchor = AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right;
			this.ultraLabelClient.Location = new System.Drawing.Point(3, 0);
			this.ultraLabelClient.Name = A.W.A(12071);
			this.ultraLabelClient.Size = new System.Drawing.Size(505, 18);
			this.ultraLabelClient.TabIndex = 150;
			this.ultraLabelClient.Text = A.W.A(19554);
			// 
			// ultraComboClient
			// 
			this.ultraComboClient.Anchor = AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right;
			this.ultraComboClient.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			this.ultraComboClient.LimitToList = true;
			this.ultraComboClient.Location = new System.Drawing.Point(3, 18);
			this.ultraComboClient.MaxDropDownItems = 24;
			this.ultraComboClient.Name = A.W.A(183589);
			this.ultraComboClient.Size = new System.Drawing.Size(515, 24);
			this.ultraComboClient.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
			this.ultraComboClient.TabIndex = 149;
			this.ultraComboClient.ValueChanged += new System.EventHandler(this.ultraComboClient_ValueChanged);
			this.ultraComboClient.SelectionChanged += new System.EventHandler(this.ultraComboClient_SelectionChanged);
			// 
			// dockAreaLeft
			// 
			this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaLeft.Location = new System.Drawing.Point(0, 43);
			this.dockAreaLeft.Name = A.W.A(183616);
			this.dockAreaLeft.Size = new System.Drawing.Size(0, 114);
			this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaRight
			// 
			this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaRight.Location = new System.Drawing.Point(520, 43);
			this.dockAreaRight.Name = A.W.A(183701);
			this.dockAreaRight.Size = new System.Drawing.Size(0, 114);
			this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaTop
			// 
			this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
			this.dockAreaTop.Name = A.W.A(183788);
			this.dockAreaTop.Size = new System.Drawing.Size(520, 43);
			this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
			// 
			// dockAreaBottom
			// 
			this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
			this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this.dockAreaBottom.Location = new System.Drawing.Point(0, 157);
			this.dockAreaBottom.Name = A.W.A(183871);
			this.dockAreaBottom.Size = new System.Drawing.Size(520, 0);
			this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
			// 
			// GenericSelector
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(520, 157);
			this.Controls.Add(this.panelMain);
			this.Controls.Add(this.dockAreaLeft);
			this.Controls.Add(this.dockAreaRight);
			this.Controls.Add(this.dockAreaBottom);
			this.Controls.Add(this.dockAreaTop);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = A.W.A(183960);
			this.ShowInTaskbar = false;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.GenericSelector_Closing);
			this.Load += new System.EventHandler(this.GenericSelector_Load);
			((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorTallDescription)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraComboClient)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

        //--------------------------------------
        public Guid SelectedWorkorderID
		{
			// Read-only for callers. It is set by combo selection and cleared by Cancel.
			get{return selectedWorkorderID;}
		}
		//--------------------------------------
        public Guid ClientID
		{
			get{return clientID;}
			set{clientID = value;}
		}
		//--------------------------------------
		public Guid DoNotShowWorkorderID
		{
			get{return doNotShowWorkorderID;}
			set{doNotShowWorkorderID = value;}
		}
		//--------------------------------------
		public bool IncludeQuotes
		{
			get{return includeQuotes;}
			set{includeQuotes = value;}
		}
		//--------------------------------------
		private void GenericSelector_Load(object sender, System.EventArgs e)
		{
			//forms position and size etc..
            Util.LoadFormCustomization(A.W.A(183960), this, toolbarsManager, true);
			//localize
			this.Icon = A.B.ServiceWorkorder16icon;
			// Localizes after the icon is set. LoadData then fills the combo from the properties
			// set by the caller. The Idle handler added next is removed in Closing with an equal
			// delegate, so it stops running once the form closes.
			Util.Localize(this);
			//load list
			LoadData();
			//add to the application idle event
			Application.Idle += new EventHandler(UpdateCommandPanelState);
		}
		//--------------------------------------
		private void GenericSelector_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			//remove from application idle event
			Application.Idle -= new EventHandler(UpdateCommandPanelState);
			//check to set drop result
			if(selectedWorkorderID == System.Guid.Empty)
				DialogResult = DialogResult.Cancel;
            //Save form position and size etc..
            Util.SaveFormCustomization(A.W.A(183960), this, toolbarsManager, true);
		}
		//--------------------------
		private void UpdateCommandPanelState(object sender, EventArgs e)
		{
			//select button state
			toolbarsManager.Tools[A.W.A(1523)].SharedProps.Enabled = (selectedWorkorderID != System.Guid.Empty);
		}
		//--------------------------------------
		private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			string key = e.Tool.Key;
			// Cancel clears the selection so that SelectedWorkorderID reads empty after the dialog
			// closes.
			if (key == A.W.A(1556))   //cancel
			{
				selectedWorkorderID = System.Guid.Empty; //sign as cancelled
				DialogResult = DialogResult.Cancel;
				Close();
			}
			//-----------------
			else if (key == A.W.A(1523))   //SELECT (close after setting the result)
			{
				// Closing still overrides this to Cancel if selectedWorkorderID is empty.
				DialogResult = DialogResult.OK;
				Close();
			}
			//-----------
			else if (key == A.W.A(19583))   //refresh
			{
				// Refresh rebuilds the combo from fresh lists for the same client.
				LoadData();
			}
			//-----------
		}//---------------
        //--------------------------
		private void LoadData()
		{
			// Clearing first keeps a refresh from adding duplicate entries.
			ultraComboClient.Items.Clear();

			// Quotes are added before workorders. Their text starts with a localized decorator so
			// they can be told apart in the combo.
			if(includeQuotes)
			{
				string quoteDecorator = Util._ControlText.GetLocalizedText(A.W.A(36467));
				this.quoteList = GARRATO.GarroNex.BLL.WorkorderQuotePickList.GetListByClient(clientID);
				foreach(GARRATO.GarroNex.BLL.WorkorderQuotePickList.WorkorderQuotePickListInfo info in this.quoteList)
				{
					if(info.ID != doNotShowWorkorderID) //these are sets that can be exluded so we don't show them in the pick list
						this.ultraComboClient.Items.Add(info.ID, (quoteDecorator + A.W.A(13449) + info.QuoteNumber + A.W.A(9762) + info.RequestedDate.ToString()));
				}
			}

			// Workorders are always loaded, whatever includeQuotes is.
			this.workorderList = GARRATO.GarroNex.BLL.WorkorderPickList.GetListByClient(this.clientID);
			foreach(GARRATO.GarroNex.BLL.WorkorderPickList.WorkorderPickListInfo info2 in this.workorderList)
			{
                if (info2.ID != doNotShowWorkorderID) //these are sets that can be exluded so we don't show them in the pick list
                    this.ultraComboClient.Items.Add(info2.ID, info2.ServiceNumber + A.W.A(9762) + info2.ServiceDate.ToString());
			}
        }
        //----------------------
		private void ultraComboClient_ValueChanged(object sender, EventArgs e)
		{

        }
        //------------------------------
        private void ultraComboClient_SelectionChanged(object sender, EventArgs e)
        {
            // With no item selected the ID goes back to empty, which disables the select button on
            // the next idle.
            if (ultraComboClient.SelectedItem == null)
            {
                selectedWorkorderID = System.Guid.Empty;
                return;
            }
            // DataValue holds the Guid passed as the item value in LoadData.
            selectedWorkorderID = (Guid)ultraComboClient.SelectedItem.DataValue;

            // Linear scan for the matching workorder summary. If no entry matches, the description
            // keeps its previous text.
            foreach (GARRATO.GarroNex.BLL.WorkorderPickList.WorkorderPickListInfo info2 in this.workorderList)
            {
                if (info2.ID == selectedWorkorderID)
                    this.ultraTextEditorTallDescription.Text = info2.Summary;
            }
            // The quote list is searched after the workorder list, so if an ID appears in both,
            // the quote summary is the one shown.
            if (includeQuotes)
            {
                foreach (GARRATO.GarroNex.BLL.WorkorderQuotePickList.WorkorderQuotePickListInfo info in this.quoteList)
                {
                    if (info.ID == selectedWorkorderID)
                        ultraTextEditorTallDescription.Text = info.Summary;
                }
            }
        }//---------------------------
	}//eoc
}//eons
