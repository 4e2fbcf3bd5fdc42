/*
 * Shows and edits one client's notes in an Infragistics grid bound to a ClientNotes collection.
 * The caller sets ClientID, and optionally ClientNoteIdToDisplay, before the form loads. Load
 * fetches that client's notes, binds them, and configures the grid through SetupUI and
 * SetupValueLists. It also shows or hides printing by the client right and can put a chosen note
 * into edit mode. Closing commits grid edits, saves when possible, and may keep the form open.
 * Toolbar clicks either open the note-type list form and then rebuild the type dropdown, or run a
 * report on the selected notes or on all of them.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win;
using GARRATO.GarroNex.BLL;
using System.Collections.Generic;
namespace GarroNex
{
    public class ClientNotesForm : System.Windows.Forms.Form
    {
        private Infragistics.Win.UltraWinGrid.UltraGrid gridNotes;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager toolbarsManager;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaLeft;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaRight;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaTop;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea dockAreaBottom;
        /// <summary>
        /// Kept hidden on the form; it is hosted by containerEditor as the cell editor for the
        /// NoteDate column.
        /// </summary>
        private GARRATO.WinForm.Controls.GZDateTimePicker datePicker;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Bound to the grid in Load and replaced in Closing by the object that Save returns.
        /// </summary>
        private ClientNotes clientNotes;
        /// <summary>
        /// Created in Load rather than in InitializeComponent, and assigned to the NoteDate column
        /// in SetupUI.
        /// </summary>
        private Infragistics.Win.ControlContainerEditor containerEditor;
        /// <summary>
        /// Shared by every MouseEnterElement call to show broken-rule text for the element under
        /// the mouse.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTip = new System.Windows.Forms.ToolTip();

        public ClientNotesForm()
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The toolbar holds tool instances keyed "Print" and "PrintForm", which take their
        /// captions and images from the root tools with the same keys added to
        /// toolbarsManager.Tools. Clicks therefore reach ToolClick with those keys.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("GridToolbar");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuToolPrintInstance = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Print");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolOK = new Infragistics.Win.UltraWinToolbars.ButtonTool("PrintForm");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonToolPrint = new Infragistics.Win.UltraWinToolbars.ButtonTool("PrintForm");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuToolPrint = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Print");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.ListTool listToolPrintReport = new Infragistics.Win.UltraWinToolbars.ListTool("RptPrintReport");
            Infragistics.Win.UltraWinToolbars.ListTool listToolPrintReportRoot = new Infragistics.Win.UltraWinToolbars.ListTool("RptPrintReport");
            this.gridNotes = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.toolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this.dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this.datePicker = new GARRATO.WinForm.Controls.GZDateTimePicker();
            ((System.ComponentModel.ISupportInitialize)(this.gridNotes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.datePicker)).BeginInit();
            this.SuspendLayout();
            // 
            // gridNotes
            // 
            this.gridNotes.Cursor = System.Windows.Forms.Cursors.Default;
            this.gridNotes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridNotes.Location = new System.Drawing.Point(0, 26);
            this.gridNotes.Name = "dw";
            this.gridNotes.Size = new System.Drawing.Size(520, 339);
            this.gridNotes.TabIndex = 0;
            this.gridNotes.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.gridNotes_InitializeRow);
            this.gridNotes.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gridNotes_CellChange);
            this.gridNotes.BeforeAutoSizeEdit += new Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventHandler(this.gridNotes_BeforeAutoSizeEdit);
            this.gridNotes.BeforeRowInsert += new Infragistics.Win.UltraWinGrid.BeforeRowInsertEventHandler(this.gridNotes_BeforeRowInsert);
            this.gridNotes.MouseEnterElement += new Infragistics.Win.UIElementEventHandler(this.gridNotes_MouseEnterElement);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // dockAreaLeft
            // 
            this.dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaLeft.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this.dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaLeft.Location = new System.Drawing.Point(0, 26);
            this.dockAreaLeft.Name = "_CLientNotesForm_Toolbars_Dock_Area_Left";
            this.dockAreaLeft.Size = new System.Drawing.Size(0, 339);
            this.dockAreaLeft.ToolbarsManager = this.toolbarsManager;
            // 
            // toolbarsManager
            // 
            this.toolbarsManager.DesignerFlags = 1;
            this.toolbarsManager.DockWithinContainer = this;
            this.toolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
            this.toolbarsManager.ShowFullMenusDelay = 500;
            this.toolbarsManager.ShowQuickCustomizeButton = false;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            popupMenuToolPrintInstance,
            buttonToolOK});
            ultraToolbar1.Text = "GridToolbar";
            this.toolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            this.toolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
            this.toolbarsManager.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
            buttonToolPrint.SharedPropsInternal.Caption = "PrintForm";
            buttonToolPrint.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText;
            appearance1.Image = Resource1.Print32;
            popupMenuToolPrint.SharedPropsInternal.AppearancesLarge.Appearance = appearance1;
            appearance2.Image = Resource1.Print16;
            popupMenuToolPrint.SharedPropsInternal.AppearancesSmall.Appearance = appearance2;
            popupMenuToolPrint.SharedPropsInternal.Caption = "Print";
            popupMenuToolPrint.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndTextOnText;
            popupMenuToolPrint.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            listToolPrintReport});
            listToolPrintReportRoot.SharedPropsInternal.Caption = "RptPrintReport";
            this.toolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonToolPrint,
            popupMenuToolPrint,
            listToolPrintReportRoot});
            this.toolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.toolbarsManager_ToolClick);
            // 
            // dockAreaRight
            // 
            this.dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaRight.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this.dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaRight.Location = new System.Drawing.Point(520, 26);
            this.dockAreaRight.Name = "_CLientNotesForm_Toolbars_Dock_Area_Right";
            this.dockAreaRight.Size = new System.Drawing.Size(0, 339);
            this.dockAreaRight.ToolbarsManager = this.toolbarsManager;
            // 
            // dockAreaTop
            // 
            this.dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaTop.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this.dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaTop.Location = new System.Drawing.Point(0, 0);
            this.dockAreaTop.Name = "_CLientNotesForm_Toolbars_Dock_Area_Top";
            this.dockAreaTop.Size = new System.Drawing.Size(520, 26);
            this.dockAreaTop.ToolbarsManager = this.toolbarsManager;
            // 
            // dockAreaBottom
            // 
            this.dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this.dockAreaBottom.BackColor = System.Drawing.SystemColors.Control;
            this.dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this.dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this.dockAreaBottom.Location = new System.Drawing.Point(0, 365);
            this.dockAreaBottom.Name = "_CLientNotesForm_Toolbars_Dock_Area_Bottom";
            this.dockAreaBottom.Size = new System.Drawing.Size(520, 0);
            this.dockAreaBottom.ToolbarsManager = this.toolbarsManager;
            // 
            // datePicker
            // 
            this.datePicker.GZEnabled = true;
            this.datePicker.GZReadOnly = false;
            this.datePicker.Location = new System.Drawing.Point(250, 198);
            this.datePicker.Name = "ec";
            this.datePicker.Size = new System.Drawing.Size(124, 24);
            this.datePicker.TabIndex = 154;
            this.datePicker.Visible = false;
            // 
            // ClientNotesForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.ClientSize = new System.Drawing.Size(520, 365);
            this.Controls.Add(this.gridNotes);
            this.Controls.Add(this.datePicker);
            this.Controls.Add(this.dockAreaLeft);
            this.Controls.Add(this.dockAreaRight);
            this.Controls.Add(this.dockAreaBottom);
            this.Controls.Add(this.dockAreaTop);
            this.Name = "ClientNotesForm";
            this.ShowInTaskbar = false;
            this.Tag = "";
            this.Text = "ClientNotesForm";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.ClientNotesForm_Closing);
            this.Load += new System.EventHandler(this.ClientNotesForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gridNotes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.toolbarsManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.datePicker)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private void ClientNotesForm_Load(object sender, System.EventArgs e)
        {
            this.Icon = Resource1.ClientNotes16icon;
            gridNotes.Text = "";
            containerEditor = new Infragistics.Win.ControlContainerEditor();
            containerEditor.EditingControl = datePicker;
            this.Text = Util._ControlText.GetLocalizedText("Client notes");
            // Fetches by clientId, so ClientID must be set before the form loads.
            clientNotes = ClientNotes.GetItems(clientId);
            gridNotes.DataSource = clientNotes;

            // Runs after DataSource is set, because SetupUI looks up band columns such as "Notes"
            // and "ClientID" by key.
            SetupUI();
            //Retrieve user grid and form visual preferences
            Util.LoadFormCustomization("ClientNotesForm", this, null, false);
            //Inhibit print menu for low rights users
            if (AyaBizUtils.Right("Object.Client") < (int)AyaBizUtils.RightsLevels.ReadOnly)
            {
                // Users below ReadOnly on clients lose the Print popup, so the report list is
                // never filled for them.
                toolbarsManager.Tools["Print"].SharedProps.Visible = false;
            }
            else
            {
                toolbarsManager.Tools["Print"].SharedProps.Visible = true;
                //Fill Reports print menu
                Util.ReportFillList(toolbarsManager.Tools["RptPrintReport"], ClientNotesReportList.ReportKey, "");
            }

            Util.LocalizeHelperInsertMenu(toolbarsManager, this);
            Util.Localize(this);
            // The title is rebuilt with the client's name appended, for example "Client notes
            // [name]".
            this.Text = Util._ControlText.GetLocalizedText("Client notes") + " [" + AyaBizUtils.GetBizObjectName("GarroNex.BLL.Clients", clientId) + "]";

            // Finds the first row whose ID equals the requested note and skips rows whose ID cell
            // is null.
            if (clientNoteIdToDisplay != Guid.Empty)
            {
                UltraGridRow gr = null;
                foreach (UltraGridRow gri in gridNotes.Rows)
                {
                    object o = gri.Cells["ID"].Value;
                    if (o != null)
                    {
                        if ((Guid)o == clientNoteIdToDisplay)
                        {
                            gr = gri;
                            break;
                        }
                    }
                }
                if (gr != null)
                {
                    MethodInvoker mi = null;
                    UltraGridCell ArrivedCell = gr.Cells["Notes"];
                    if (ArrivedCell != null)
                    {
                        if (ArrivedCell.CanEnterEditMode)
                        {
                            if (mi == null)
                                mi = delegate()
                                {
                                    ArrivedCell.Activate();
                                    gridNotes.PerformAction(UltraGridAction.EnterEditMode);
                                };
                            // BeginInvoke queues the activation to run on the message loop after
                            // this Load handler returns.
                            this.BeginInvoke(mi);
                        }
                        else
                        {
                            // When the Notes cell cannot be edited, as happens when AllowUpdate is
                            // off, the row is only activated and selected.
                            gr.Activate();
                            gr.Selected = true;
                        }
                    }
                }
            }
        }

        private void ClientNotesForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Commits any pending cell edit to the bound object, so IsSavable and IsDirty reflect
            // it.
            gridNotes.UpdateData();
            if (clientNotes.IsSavable)
            {
                // ChangesMade becomes true whenever a save is attempted, even if nothing else
                // changes afterwards.
                _ChangesMade = true;
                clientNotes = (ClientNotes)clientNotes.Save();
            }
            if (clientNotes.IsDirty)
            {
                // A collection that is still dirty could not be saved. Any answer but Yes cancels
                // the close and skips saving the layout, while Yes closes without saving.
                if (Util.PromptForBrokenRulesCancelSave() != System.Windows.Forms.DialogResult.Yes)
                {
                    e.Cancel = true;
                    return;
                }
            }
            //save grid and form visual preferences
            Util.SaveGridLayout("ClientNotesForm", "", "", gridNotes);
            Util.SaveFormCustomization("ClientNotesForm", this, null, false);
        }

        ///<summary>
        ///SetupUI() - set datasets, customized move/hide fields
        ///plus customized formatting options, add valuelists
        ///programmatically etc.
        ///</summary>
        private void SetupUI()
        {
            //Editing allowed options for grid
            gridNotes.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            // Adding, deleting and editing are all controlled together by the client right, which
            // ClientNote checks.
            if (AyaBizUtils.Right("Object.Client") < (int)AyaBizUtils.RightsLevels.ReadWrite)
            {
                // Users below ReadWrite get a read-only grid with no add, delete or update.
                gridNotes.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                gridNotes.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
                gridNotes.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;

            }
            else
            {
                // The template row at the bottom starts inserts, which gridNotes_BeforeRowInsert
                // redirects into the collection.
                gridNotes.DisplayLayout.Override.AllowAddNew = AllowAddNew.TemplateOnBottom;
                gridNotes.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
                gridNotes.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            }
            //Formatting, pretranslation
            Util.GridPreLocalize("ClientNotes", gridNotes.DisplayLayout.Bands[0]);
            //Just a precaution - set changeable any hidden fields based on business object
            Util.GridHideEditableBizObjectInternalFields(gridNotes);
            //customize laid out fields/columns
            Util.FetchGridLayout("ClientNotesForm", "", gridNotes);

            //Customize grid
            gridNotes.DisplayLayout.Bands[0].Columns["Notes"].CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            gridNotes.DisplayLayout.Bands[0].Columns["Notes"].AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
            gridNotes.DisplayLayout.Bands[0].Columns["Notes"].VertScrollBar = true;
            // ClientID is hidden because new notes get it from clientId in
            // gridNotes_BeforeRowInsert.
            gridNotes.DisplayLayout.Bands[0].Columns["ClientID"].Hidden = true;

            gridNotes.DisplayLayout.Bands[0].Columns["Notes"].CellActivation = Activation.AllowEdit;
            // Note dates are edited through the hosted date picker control via the container editor
            // created in Load, so that editor must exist before SetupUI runs.
            gridNotes.DisplayLayout.Bands[0].Columns["NoteDate"].Editor = containerEditor;

            // These run after FetchGridLayout, so a saved user layout cannot hide the date or type
            // columns.
            gridNotes.DisplayLayout.Bands[0].Columns["NoteDate"].Hidden = false;
            gridNotes.DisplayLayout.Bands[0].Columns["ClientNoteTypeID"].Hidden = false;
            // The type column is shown but disabled, so its values come from the type list that
            // SetupValueLists builds and cannot be picked in the grid.
            gridNotes.DisplayLayout.Bands[0].Columns["ClientNoteTypeID"].CellActivation = Activation.Disabled;

            // Builds the type dropdown after the saved layout is applied and before localization.
            SetupValueLists(); //grid only

            Util.LocalizeGrid(gridNotes);
            Util.SetTextColumnsNullable(gridNotes);

            // Captions are set after LocalizeGrid, so these texts are the ones shown.
            gridNotes.DisplayLayout.Bands[0].Columns["ClientNoteTypeID"].Header.Caption = Util._ControlText.GetLocalizedText("type");
            gridNotes.DisplayLayout.Bands[0].Columns["NoteDate"].Header.Caption = Util._ControlText.GetLocalizedText("date");

        }

        private void SetupValueLists()
        {
            // The lists are cleared first because this method runs again after the type list is
            // edited, and re-adding a "ClientNoteTypeID" key would otherwise clash.
            gridNotes.DisplayLayout.ValueLists.Clear();
            // add the note type list
            ValueList vlTypes = gridNotes.DisplayLayout.ValueLists.Add("ClientNoteTypeID");
            //Add the empty selection so the value can be cleared in the combo in edit mode
            ValueListItem vliEmptyS = vlTypes.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            // Each type maps its ID, the stored cell value, to its Name, the displayed text, after
            // the no-selection entry.
            foreach (ClientNoteType t in ClientNoteTypes.GetItems())
                vlTypes.ValueListItems.Add(t.ID, t.Name);
            vlTypes.SortStyle = ValueListSortStyle.Ascending;
            //Set the valuelist to the column
            gridNotes.DisplayLayout.Bands[0].Columns["ClientNoteTypeID"].ValueList = gridNotes.DisplayLayout.ValueLists["ClientNoteTypeID"];
            // DropDownList style limits the column to values from the list rather than typed text.
            gridNotes.DisplayLayout.Bands[0].Columns["ClientNoteTypeID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            return;
        }

        private void gridNotes_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
        {
            // Called for every element the mouse enters; the Util helper decides what the tooltip
            // shows.
            Util.GridShowBrokenRulesToolTip(e, toolTip);
        }

        private void gridNotes_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // Runs as each row is initialized, so broken-rule icons follow the bound note's
            // current state.
            Util.GridShowBrokenRulesErrorIcons(e);
        }

        private void gridNotes_CellChange(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
        }

        private void toolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                // Opens a GenericListForm bound to the note types. When it reports changes, the
                // type list is rebuilt so the grid shows the current names.
                case "PrintForm":
                    GenericListForm glf = new GenericListForm();
                    ClientNoteTypes cnt = ClientNoteTypes.GetItems();
                    glf.GridDataSource = cnt;
                    glf.Visible = false;
                    DialogResult dr = glf.ShowDialog();
                    if (glf.ChangesMade)
                        SetupValueLists();
                    break;
                case "RptPrintReport":
                    // With no rows selected the report covers every note of the client; otherwise
                    // it covers only the selected notes' IDs.
                    if (gridNotes.Selected.Rows.Count == 0)
                    {
                        bool bAPRet = Util.ReportHandleToolClick(e.Tool, ClientNotesReportList.ReportKey, ClientNotesReportList.GetList(clientId));
                    }
                    else
                    {
                        bool bAPRet = Util.ReportHandleToolClick(e.Tool, ClientNotesReportList.ReportKey, ClientNotesReportList.GetListFromIDList(SelectedIDs()));

                    }
                    //refresh report list
                    Util.ReportFillList(toolbarsManager.Tools["RptPrintReport"], ClientNotesReportList.ReportKey, "");
                    break;
            }
        }

        /// <summary>
        /// The returned list follows the grid's selection order; the cast assumes each selected row
        /// has a non-null ID.
        /// </summary>
        public List<Guid> SelectedIDs()
        {
            // Collects the ID of each selected row in selection order. The cast needs a non-null
            // Guid, so it throws if a selected row's ID is null.
            List<Guid> aoids = new List<Guid>();
            foreach (UltraGridRow row in gridNotes.Selected.Rows)
                aoids.Add((Guid)row.Cells["ID"].Value);
            return aoids;
        }

        /// <summary>
        /// Read in Load only, so it must be set before the form is shown to take effect.
        /// </summary>
        public Guid ClientNoteIdToDisplay
        {
            get { return clientNoteIdToDisplay; }
            set { clientNoteIdToDisplay = value; }
        }

        private Guid clientId = Guid.Empty;
        /// <summary>
        /// Write-only; the value is read back in Load, in report printing and when new notes are
        /// added.
        /// </summary>
        public Guid ClientID
        {
            set { clientId = value; }
        }

        /// <summary>
        /// Set in Closing when a save is attempted; callers read it after the dialog closes.
        /// </summary>
        bool _ChangesMade = false;
        public bool ChangesMade
        {
            get { return _ChangesMade; }
        }
        private Guid clientNoteIdToDisplay = Guid.Empty;

        /// <summary>
        /// Cancels the grid's own insert and adds the note through the collection, which stamps it
        /// with clientId. The grid then picks up the new item through its data binding.
        /// </summary>
        private void gridNotes_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            e.Cancel = true;
            ClientNote f = clientNotes.Add();
            f.ClientID = clientId;
        }

        /// <summary>
        /// Sizes the auto-size editor from the active cell's position. For a 520x365 client area
        /// and a cell at (100, 50), the editor starts at 395x255, and those sizes are also its
        /// maximum.
        /// </summary>
        private void gridNotes_BeforeAutoSizeEdit(object sender, Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventArgs e)
        {
            //use the edit location start point to return the proper editable width and height
            Point lyptnPoint;
            Rectangle lyptrInitialControlRect = gridNotes.ActiveCell.GetUIElement().Rect;
            lyptnPoint = lyptrInitialControlRect.Location;
            //Set the suggested width and height
            e.StartWidth = this.ClientRectangle.Width - 25 - lyptnPoint.X;
            e.StartHeight = this.ClientRectangle.Height - 60 - lyptnPoint.Y;
            e.MaxHeight = e.StartHeight;
            e.MaxWidth = e.StartWidth;
        }
    }
}
