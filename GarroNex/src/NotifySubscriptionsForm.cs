/*
 * Shows the current user's notification subscriptions in a read-only grid and opens them for
 * editing. OnFormLoad adds an unbound name column, binds the list through FillGrid, applies the
 * saved grid layout and then forces hidden columns, captions and read-only cells. OnInitializeRow
 * fills the name column of each bound row. Double-click and Enter open NotifySubscriptionInfoForm
 * for the row's ID. The toolbar creates a subscription, refreshes the grid or runs reports, and
 * each path that reloads does so through a BeginUpdate and FillGrid pair. OnFormClosing saves the
 * grid layout and window settings that OnFormLoad restores.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinGrid;


namespace GarroNex
{
	/// <summary>
	/// Lists the notification subscriptions of the current user.
	/// </summary>
    public class NotifySubscriptionsForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// FillGrid binds this grid to the subscription list. Adding, deleting and updating rows
        /// are switched off in InitializeComponent.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid thegrid;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _toolbarsInTopDockArea;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _toolbarsInLeftDockArea;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _toolbarsInRightDockArea;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _toolbarsInBottomDockArea;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
        private GARRATO.WinForm.Controls.GZDateTimePicker TheDateTime;
        /// <summary>
        /// OnFormLoad sets its help namespace from the base help URL and the subscription list help
        /// page.
        /// </summary>
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.ComponentModel.IContainer components;

        public NotifySubscriptionsForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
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

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar _9_Toolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("TOOLBAR.USER");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool toolPropdefaultableTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("DOWNLOADED_REPORTS");
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CREATE_NOTIFY_SUBSCRIPTION");
            Infragistics.Win.UltraWinToolbars.ButtonTool ButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("REFRESH");
            Infragistics.Win.UltraWinToolbars.ButtonTool Btn_REFRESH = new Infragistics.Win.UltraWinToolbars.ButtonTool("REFRESH");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ButtonTool Btn_CREATE_SUBSCRIPTION = new Infragistics.Win.UltraWinToolbars.ButtonTool("CREATE_NOTIFY_SUBSCRIPTION");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool Ltool_REPORTS = new Infragistics.Win.UltraWinToolbars.ListTool("LTOOL_REPORTS");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool toolPropsdefaultableTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("DOWNLOADED_REPORTS");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool ListTool1 = new Infragistics.Win.UltraWinToolbars.ListTool("LTOOL_REPORTS");
            this.thegrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._toolbarsInLeftDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._toolbarsInRightDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._toolbarsInTopDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._toolbarsInBottomDockArea = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.TheDateTime = new GARRATO.WinForm.Controls.GZDateTimePicker();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this.thegrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TheDateTime)).BeginInit();
            this.SuspendLayout();
            // 
            // thegrid
            // 
            this.thegrid.Cursor = System.Windows.Forms.Cursors.Default;
            this.thegrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.thegrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.thegrid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.thegrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.thegrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.thegrid.Location = new System.Drawing.Point(0, 26);
            this.thegrid.Name = "thegrid";
            this.thegrid.Size = new System.Drawing.Size(536, 499);
            this.thegrid.TabIndex = 1;
            this.thegrid.Text = "UltraGrid1";
            this.thegrid.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.OnInitializeRow);
            this.thegrid.DoubleClick += new System.EventHandler(this.the_grid_doubleClick);
            this.thegrid.KeyUp += new System.Windows.Forms.KeyEventHandler(this.the_grid_keyUp);
            this.thegrid.MouseDown += new System.Windows.Forms.MouseEventHandler(this.the_grid_MouseDown);
            // 
            // _toolbarsInLeftDockArea
            // 
            this._toolbarsInLeftDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._toolbarsInLeftDockArea.BackColor = System.Drawing.SystemColors.Control;
            this._toolbarsInLeftDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._toolbarsInLeftDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this._toolbarsInLeftDockArea.Location = new System.Drawing.Point(0, 26);
            this._toolbarsInLeftDockArea.Name = "_toolbarsInLeftDockArea";
            this._toolbarsInLeftDockArea.Size = new System.Drawing.Size(0, 499);
            this._toolbarsInLeftDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // ultraToolbarsManager1
            // 
            this.ultraToolbarsManager1.DesignerFlags = 1;
            this.ultraToolbarsManager1.DockWithinContainer = this;
            this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.ultraToolbarsManager1.MdiMergeable = false;
            this.ultraToolbarsManager1.ShowFullMenusDelay = 500;

            _9_Toolbar.DockedColumn = 0;
            _9_Toolbar.DockedRow = 0;
            _9_Toolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            toolPropdefaultableTool1,
            ButtonTool1,
            ButtonTool2});
            _9_Toolbar.Text = "TOOLBAR.USER";
            this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            _9_Toolbar});
            this.ultraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.ultraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;            
            this.ultraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;

            appearance6.Image = global::A.B.Refresh32;
            Btn_REFRESH.SharedPropsInternal.AppearancesLarge.Appearance = appearance6;
            appearance7.Image = global::A.B.Refresh16;
            Btn_REFRESH.SharedPropsInternal.AppearancesSmall.Appearance = appearance7;
            Btn_REFRESH.SharedPropsInternal.Caption = "REFRESH";
            Btn_REFRESH.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;

			appearance8.Image = global::A.B.NotificationSubscription32;
            Btn_CREATE_SUBSCRIPTION.SharedPropsInternal.AppearancesLarge.Appearance = appearance8;
            appearance5.Image = global::A.B.NotificationSubscription16;
            Btn_CREATE_SUBSCRIPTION.SharedPropsInternal.AppearancesSmall.Appearance = appearance5;
            Btn_CREATE_SUBSCRIPTION.SharedPropsInternal.Caption = "CREATE_NOTIFY_SUBSCRIPTION";
            Btn_CREATE_SUBSCRIPTION.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            
            Ltool_REPORTS.DisplayCheckmark = false;
            appearance3.Image = global::A.B.Print32;
            toolPropsdefaultableTool1.SharedPropsInternal.AppearancesLarge.Appearance = appearance3;
            appearance2.Image = global::A.B.Print16;
            toolPropsdefaultableTool1.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            toolPropsdefaultableTool1.SharedPropsInternal.Caption = "DOWNLOADED_REPORTS";
            toolPropsdefaultableTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
            toolPropsdefaultableTool1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            ListTool1});
            this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            Btn_REFRESH,
            Btn_CREATE_SUBSCRIPTION,
            Ltool_REPORTS,
            toolPropsdefaultableTool1});

			this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.OnToolbarToolClick);


            // 
			// _toolbarsInRightDockArea
            // 
            this._toolbarsInRightDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._toolbarsInRightDockArea.BackColor = System.Drawing.SystemColors.Control;
            this._toolbarsInRightDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._toolbarsInRightDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this._toolbarsInRightDockArea.Location = new System.Drawing.Point(536, 26);
            this._toolbarsInRightDockArea.Name = "_toolbarsInRightDockArea";
            this._toolbarsInRightDockArea.Size = new System.Drawing.Size(0, 499);
            this._toolbarsInRightDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _toolbarsInTopDockArea
            // 
            this._toolbarsInTopDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._toolbarsInTopDockArea.BackColor = System.Drawing.SystemColors.Control;
            this._toolbarsInTopDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._toolbarsInTopDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this._toolbarsInTopDockArea.Location = new System.Drawing.Point(0, 0);
            this._toolbarsInTopDockArea.Name = "_toolbarsInTopDockArea";
            this._toolbarsInTopDockArea.Size = new System.Drawing.Size(536, 26);
            this._toolbarsInTopDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // _toolbarsInBottomDockArea
            // 
            this._toolbarsInBottomDockArea.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._toolbarsInBottomDockArea.BackColor = System.Drawing.SystemColors.Control;
            this._toolbarsInBottomDockArea.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._toolbarsInBottomDockArea.ForeColor = System.Drawing.SystemColors.ControlText;
            this._toolbarsInBottomDockArea.Location = new System.Drawing.Point(0, 525);
            this._toolbarsInBottomDockArea.Name = "_toolbarsInBottomDockArea";
            this._toolbarsInBottomDockArea.Size = new System.Drawing.Size(536, 0);
            this._toolbarsInBottomDockArea.ToolbarsManager = this.ultraToolbarsManager1;
            // 
            // TheDateTime
            // 
            this.TheDateTime.GZEnabled = true;
            this.TheDateTime.GZReadOnly = false;
            this.TheDateTime.Location = new System.Drawing.Point(259, 291);
            this.TheDateTime.Name = "TheDateTime";
            this.TheDateTime.Size = new System.Drawing.Size(125, 24);
            this.TheDateTime.TabIndex = 152;
            this.TheDateTime.Visible = false;
            // 
            // NotifySubscriptionsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(536, 525);
            this.ControlBox = false;
            this.Controls.Add(this.thegrid);
            this.Controls.Add(this.TheDateTime);
            this.Controls.Add(this._toolbarsInLeftDockArea);
            this.Controls.Add(this._toolbarsInRightDockArea);
            this.Controls.Add(this._toolbarsInBottomDockArea);
            this.Controls.Add(this._toolbarsInTopDockArea);            
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.Name = "NotifySubscriptionListForm";
            this.helpProvider1.SetShowHelp(this, true);
            this.Text = "NotifySubscriptionListForm";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.OnFormClosing);
            this.Load += new System.EventHandler(this.OnFormLoad);            
            ((System.ComponentModel.ISupportInitialize)(this.thegrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TheDateTime)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private void OnFormLoad(object sender, System.EventArgs e)
        {            
            //Set help path
            helpProvider1.HelpNamespace = Util.BaseHelpUrl + Constants.NOTIFYSUBSCRIPTIONLISTHELPPAGE;
            //Restore toolbar and window size/positions from personal profile
            Util.LoadFormCustomization("NotifySubscriptionListForm", this, ultraToolbarsManager1,true);
            // The unbound name column must exist before FillGrid binds the data. OnInitializeRow
            // writes into that column for every row, so without it the row initialization would
            // have nowhere to put the text.
            if(!thegrid.DisplayLayout.Bands[0].Columns.Exists(Constants.nameVALUE))
            {
                // The column is added only when it is missing. If the band already has it, the
                // existing column is kept.
                thegrid.DisplayLayout.Bands[0].Columns.Add(Constants.nameVALUE);
            }            
            FillGrid();
            // The saved layout is applied after binding, so it matches the columns that are
            // actually bound. The hide, editor and caption settings that follow come after it, so
            // they win over whatever the user's saved layout holds.
            Util.FetchGridLayout(Constants.NOTIFYSUBSCRIPTIONGRIDLAYOUTNAME, "", thegrid);
            thegrid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
            // A header click sorts by that one column, replacing any sort set before.
            thegrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            // The ID column is hidden but stays bound, because double-click and Enter read the
            // subscription ID from it.
            thegrid.DisplayLayout.Bands[0].Columns["ID"].Hidden = true;
            // The modifier and event type columns are hidden but stay bound, because
            // OnInitializeRow reads both to build the name text.
            thegrid.DisplayLayout.Bands[0].Columns[Constants.FIELD_MODIFIERID].Hidden = true;
            thegrid.DisplayLayout.Bands[0].Columns[Constants.FIELD_EVENTTYPE].Hidden = true;
            // The date column uses the hidden date picker as its cell editor. The picker itself
            // stays invisible on the form.
            thegrid.DisplayLayout.Bands[0].Columns["LT_NotifySubscription_Label_Created"].EditorComponent = this.TheDateTime;
            // The unbound name column has no bound field to take a caption from, so it gets a
            // localized header here.
            thegrid.DisplayLayout.Bands[0].Columns[Constants.nameVALUE].Header.Caption = Util._ControlText.GetLocalizedText("FORM_NOTIFY_SUBSCRIPTION_VARIABLE_NAME");                                     
            // Row filtering is switched off after the saved layout is applied, so a saved layout
            // cannot turn it back on.
            this.thegrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            Util.Localize(this);
            // The grid is localized after the name caption is set.
            Util.LocalizeGrid(thegrid);
            // Set cell activation as Activation.NoEdit grid wide so each column has to make this decision
			thegrid.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;
            // Every column is made read-only here, after the layout load. Any column that should
            // be editable has to be re-enabled after this loop.
            foreach(Infragistics.Win.UltraWinGrid.UltraGridColumn column in this.thegrid.DisplayLayout.Bands[0].Columns)
            {
                column.CellActivation = Activation.NoEdit;
            }           
            // The reports menu is shown only at report right level 2 or higher.
            if(AyaBizUtils.Right("Object.Report") >= 2)
                this.ultraToolbarsManager1.Tools["DOWNLOADED_REPORTS"].SharedProps.Visible = true;
            else
                this.ultraToolbarsManager1.Tools["DOWNLOADED_REPORTS"].SharedProps.Visible = false;

            // The report list is filled only when the menu is visible, so users without report
            // rights trigger no report lookup.
            if(this.ultraToolbarsManager1.Tools["DOWNLOADED_REPORTS"].SharedProps.Visible)
		    	Util.ReportFillList(ultraToolbarsManager1.Tools["LTOOL_REPORTS"], NotifySubscriptionList.ReportKey, "");

        }
        
        private void OnFormClosing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            //Save window size/position/state and toolbars
            Util.SaveGridLayout(Constants.NOTIFYSUBSCRIPTIONGRIDLAYOUTNAME, "", "", thegrid);
            // The grid layout and the window and toolbar settings are stored under the same names
            // that OnFormLoad reads them back from.
            Util.SaveFormCustomization("NotifySubscriptionListForm", this, ultraToolbarsManager1,true);
        }

        private void FillGrid()
        {
          // The wait cursor covers fetching the subscriber and the list. It is reset only after
          // EndUpdate, once the grid has been rebound.
          System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
          // The current thread user's subscriber record is fetched first, and the list is built
          // for that subscriber.
          NotifySubscriber s = NotifySubscriber.GetItem(User.CurrentThreadUserID);
          // Setting DataSource rebinds the grid. This raises InitializeRow for each row and so
          // rebuilds the name column.
          this.thegrid.DataSource = NotifySubscriptionList.GetList(s);
          // Callers must call BeginUpdate on the grid before this method, because it ends with
          // EndUpdate. ShowInfoForm, Refresh and Create subscription all follow that pairing.
          this.thegrid.EndUpdate();
          System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        #region GRID ROW INITIALIZATION
        /// <summary>
        /// Fill the name column of each row from its event type
        /// </summary>
        private void OnInitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // The subscription-creation event type gets the fetched record name and the mail
            // suffix added to its name. Every other event type shows only its localized text. This
            // needs a Guid in the modifier column, or the unboxing cast fails.
            if((string)e.Row.Cells[Constants.FIELD_EVENTTYPE].Value == Constants.CREATESUBSCRIPTION)
            {
                // Example: a row whose event type equals CREATESUBSCRIPTION gets the localized
                // event text, then a space, then the record name that NameFetcher finds for the
                // row's modifier ID. MAILON is appended after that with no space.
                e.Row.Cells[Constants.nameVALUE].Value = Util._ControlText.GetLocalizedText((string)e.Row.Cells[Constants.FIELD_EVENTTYPE].Value) + " " + NameFetcher.GetItem(Constants.NAMEFETCHERTABLE, "name", (Guid)e.Row.Cells[Constants.FIELD_MODIFIERID].Value).RecordName + Constants.MAILON;
            }
            else
            {
                // Any other event type shows only the localized text for its event type key.
                e.Row.Cells[Constants.nameVALUE].Value = Util._ControlText.GetLocalizedText((string)e.Row.Cells[Constants.FIELD_EVENTTYPE].Value);
            }        
       }
        #endregion
#region RIGHT CLICK CONTEXT MENU AND DOUBLECLICK INFOFORM EVENT HANDLING
        /// <summary>
        /// This is set on every mouse press and read by the double-click handler, so a double-click
        /// acts on the row under the last press rather than on the active row.
        /// </summary>
        Infragistics.Win.UIElement lastElement;
        private void the_grid_MouseDown(object sender, MouseEventArgs e)
        {
            lastElement = thegrid.DisplayLayout.UIElement.ElementFromPoint(new Point(e.X, e.Y));
            if (MouseButtons.Right == e.Button)
            {
                // A right click on a name-value cell comes first. Its object menu is shown, and
                // the band check below is skipped.
                GridNameValueCellItem NameValueCell = Util.NameValueButtonRightClicked(thegrid, e);
                if (NameValueCell != null)
                {
                    Util.DisplayObjectContextMenu(NameValueCell.RootObjectType, NameValueCell.Value, this);
                    return;
                }

                // Otherwise, a right click on a band area opens the column picker for that band.
                UltraGridBand theBand = Util.BandRightClicked(thegrid,e);
                if (theBand != null)
                {
                    UtilGridColumnSelector GridSelectorColumns = new UtilGridColumnSelector();
                    // The event type column is kept out of the column picker, so the user cannot
                    // show it.
                    GridSelectorColumns.HideColumns.Add("EVENT_TYPE",0);
                    GridSelectorColumns.BandToEdit = theBand;
                    // The handler returns after the modal picker closes, whatever the picker
                    // returns.
                    DialogResult dr = GridSelectorColumns.ShowDialog(this);
                    return;
                }

            }        
        }
        private void the_grid_doubleClick(object sender, System.EventArgs e)
        {
            // GetContext returns the row that owns the pressed element. It returns null when the
            // press was outside any row, such as on a header or on empty space.
            UltraGridRow r = (UltraGridRow)lastElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridRow));
            if (r != null)
                ShowInfoForm((System.Guid)r.Cells["ID"].Value,r.Index);
        }
        /// <summary>
        /// Enter acts on the grid's active row, not on the row under the last mouse press. Other
        /// keys are ignored.
        /// </summary>
        private void the_grid_keyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Enter:
                    {
                        UltraGridRow r = this.thegrid.ActiveRow;
                        if (r != null)
                            ShowInfoForm((System.Guid)r.Cells["ID"].Value,r.Index);
                    }
                    break;
            }
        }
        /// <summary>
        /// rowindex is the row's position before the reload. After FillGrid it is used to pick the
        /// row at that position again.
        /// </summary>
        private void ShowInfoForm(Guid id, int rowindex)
        {
            // The subscription is fetched by ID rather than taken from the bound grid row.
            NotifySubscription i = NotifySubscription.GetItem(id);
            NotifySubscriptionInfoForm infoform = new NotifySubscriptionInfoForm();    
            infoform.NotifySubscriptionToEdit = i;
            DialogResult dRes = infoform.ShowDialog();
            // The grid is reloaded whatever the dialog returned, so changes made in the info form
            // show up. Example: row 5 was opened and the reload returns only 5 rows, numbered 0 to
            // 4, so no active row is restored.
            this.thegrid.BeginUpdate();
            FillGrid();            
            //Restore activerow
            if (rowindex < this.thegrid.Rows.Count)
                this.thegrid.ActiveRow = this.thegrid.Rows[rowindex];
        }

        #endregion
        #region TOOLBAR EVENTS
        /// <summary>
        /// The toolbar manager is localized again on every access, before it is returned to the
        /// caller.
        /// </summary>
        public Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ToolBar
        {
              get
              {
                Util.Localize(ultraToolbarsManager1);
                return ultraToolbarsManager1;
              }
        }

        private void OnToolbarToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "CREATE_NOTIFY_SUBSCRIPTION":
                    {
                        // The event selector chooses the root object type and the event type of
                        // the new subscription, and for work order status events also the status.
                        NotifyEventSelector es = new NotifyEventSelector();
                        DialogResult dr = es.ShowDialog();
                        if(dr == DialogResult.OK)
                        {
                            // A value of -1 means no event was chosen, even though the dialog
                            // returned OK.
                            if(es.SelectedEventType != -1)
                            {
                                NotifySubscriber s = NotifySubscriber.GetItem(User.CurrentThreadUserID);
                                // Add creates the new subscription inside the subscriber's own
                                // Subscriptions collection. It is then saved through s.Save below,
                                // not on its own.
                                NotifySubscription n = s.Subscriptions.Add(s);
                                n.RootObjectType = es.SelectedRootObjectType;
                                n.EventType = es.SelectedEventType;
                                // Only a work order status-changed subscription stores the
                                // selected status. Other event types leave GuidValue unset.
                                if(es.SelectedRootObjectType == RootObjectTypes.Workorder && es.SelectedEventType == (int)WorkorderEvent.Status)
                                    n.GuidValue = es.SelectedWorkorderStatus;
                                // The ID is read before Save, and the subscription is fetched
                                // again by that ID. This way the edit form receives a freshly
                                // loaded copy rather than the object held by the subscriber
                                // collection.
                                Guid id = n.ID;
                                s.Save();
                                NotifySubscriptionInfoForm infoform = new NotifySubscriptionInfoForm();  
                                infoform.NotifySubscriptionToEdit = NotifySubscription.GetItem(id);
                                infoform.ShowDialog();                                
                                // The grid is reloaded whatever the info form returned, because
                                // the subscription already exists once s.Save has run.
                                this.thegrid.BeginUpdate();
                                FillGrid();            
                            }
                        }
                    }break;
                case "REFRESH":
                      {
                          // Refresh reloads the list with the same BeginUpdate and FillGrid
                          // pairing that the other paths use.
                          this.thegrid.BeginUpdate();
                          FillGrid();            
                      }
                      break;
                case "LTOOL_REPORTS":{		           
					      	// The grid's current DataSource is passed as the report data. That is
					      	// the list bound by the most recent FillGrid.
					      	Util.ReportHandleToolClick(e.Tool, NotifySubscriptionList.ReportKey,thegrid.DataSource);
					      	// After a report is handled, the list is rebuilt so it reflects the
					      	// current set of reports.
					      	Util.ReportFillList(ultraToolbarsManager1.Tools["LTOOL_REPORTS"], NotifySubscriptionList.ReportKey, "");
				          }
                      break;
                // Any other key, including the DOWNLOADED_REPORTS popup itself, needs no action
                // here.
                default:
                      break;

            }
		}
		#endregion


    }
}
