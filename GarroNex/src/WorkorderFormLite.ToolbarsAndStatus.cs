/*
 * Handles the work order form's toolbar commands, switching between detail toolbars, the
 * service-completed and closed checkboxes, document drag and drop and a close hot key.
 * toolbarsManager_ToolClick dispatches on the clicked tool's key: it opens dialogs, prints reports
 * for the current workorder type, or calls RecordUpdate to save or delete. The status handlers
 * share the m_updating flag and raise it while they flip a checkbox back or sync another one, so
 * the change events this causes return at once. Those handlers refuse completion while part
 * requests or loan items are outstanding, and they write to workorder and save only when
 * workorder.IsValid is true. DisplayToolbar keeps one detail toolbar visible at a time by storing
 * its key in tbChecklistToolbarTarget.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using GARRATO.WinForm.Controls;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    public partial class WorkorderFormLite : Form
    {
        #region Form Events
        /// <summary>
        /// Acts only on clicks in the "Delete" column, and deletes whichever row of dataGrid2 is
        /// active rather than reading the row from e.Cell.
        /// </summary>
        private void _ctrl_Btn_DeleteLaborItem_Clicked(object sender, CellEventArgs e)
        {
            // The key comparison is case-sensitive. A click in any other column does nothing.
            if (e.Cell.Column.Key == "Delete")
            {
                this.dataGrid2.DisplayLayout.ActiveRow.Delete();
            }
        }
        /// <summary>
        /// Dispatches toolbar clicks by tool key. Keys not listed here reach the default case and
        /// do nothing.
        /// </summary>
        private void toolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            switch (e.Tool.Key)
            {
                case "cmdSaveAndClose":
                    // Saves and exits through RecordUpdate. Its return value is not used here.
                    RecordUpdate(RecordActionType.SaveAndExit);
                    break;
                // Print preview is refused while workorder is dirty. Otherwise it prints either
                // the summary report or the detailed report for the current workorder type.
                case "cmdPrintPreview":
                    {
                        this.ultraButton1.Focus();
                        // Focus is moved first so that an editor holding an uncommitted value
                        // pushes it into workorder before IsDirty is read.
                        if (workorder.IsDirty)
                        {
                            //Tell user to save first!
                            MessageBox.Show(Util._ControlText.GetLocalizedText("The work order must be saved first before you can print"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            return;
                        }
                        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                        // Each handled type has its own pair of report keys: a list key for the
                        // summary and a detailed-data key. A workorder of any other type prints
                        // nothing and the report list is not refilled.
                        switch (workorder.WorkorderType)
                        {
                            case WorkorderTypes.Service:
                                {
                                    // Util.ReportHandleToolClickIsSummary decides from the clicked
                                    // tool which report to use. A summary gets a one-item list
                                    // built from workorder.ID, and a detailed report gets the full
                                    // detailed data object for the same ID.
                                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                                        Util.ReportHandleToolClick(e.Tool, WorkorderServiceList.ReportKey, WorkorderServiceList.GetListForSingleItem(workorder.ID));
                                    else
                                        Util.ReportHandleToolClick(e.Tool, WorkorderServiceDetailedReportData.ReportKey, WorkorderServiceDetailedReportData.GetItem(workorder.ID));
                                    // After printing, the cmdPrintPreview tool's list is refilled
                                    // with this type's two report keys, so its entries match the
                                    // workorder type just printed.
                                    Util.ReportFillList(this.ultraToolbarsManager1.Tools["cmdPrintPreview"], WorkorderServiceList.ReportKey, WorkorderServiceDetailedReportData.ReportKey);
                                }
                                break;
                            case WorkorderTypes.PreventiveMaintenance:
                                {
                                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                                        Util.ReportHandleToolClick(e.Tool, WorkorderPMList.ReportKey, WorkorderPMList.GetListForSingleItem(workorder.ID));
                                    else
                                        Util.ReportHandleToolClick(e.Tool, WorkorderPMDetailedReportData.ReportKey, WorkorderPMDetailedReportData.GetItem(workorder.ID));
                                    Util.ReportFillList(this.ultraToolbarsManager1.Tools["cmdPrintPreview"], WorkorderPMList.ReportKey, WorkorderPMDetailedReportData.ReportKey);
                                }
                                break;
                            case WorkorderTypes.Quote:
                                {
                                    if (Util.ReportHandleToolClickIsSummary(e.Tool))
                                        Util.ReportHandleToolClick(e.Tool, WorkorderQuoteList.ReportKey, WorkorderQuoteList.GetListForSingleItem(workorder.ID));
                                    else
                                        Util.ReportHandleToolClick(e.Tool, WorkorderQuoteDetailedReportData.ReportKey, WorkorderQuoteDetailedReportData.GetItem(workorder.ID));
                                    Util.ReportFillList(this.ultraToolbarsManager1.Tools["cmdPrintPreview"], WorkorderQuoteList.ReportKey, WorkorderQuoteDetailedReportData.ReportKey);
                                }
                                break;
                            default:
                                break;
                        }
                    }
                    break;
                case "cmdDocs":
                    {
                        // The docs dialog edits workorder.Docs directly. ExactObjectType takes the
                        // workorder's own RootObjectType, while RootObjectType is fixed to
                        // Workorder. This is the same pair that DocumentDragDrop passes. The
                        // dialog result is not used.
                        DocsForm d = new DocsForm();
                        d.DocsToEdit = workorder.Docs;
                        d.RootObjectID = workorder.ID;
                        d.ExactObjectType = workorder.RootObjectType;
                        d.RootObjectType = RootObjectTypes.Workorder;
                        DialogResult result = d.ShowDialog();
                    }
                    break;
                case "cmdRecordHistory":
                    {
                        // The same tool key appears on more than one toolbar, so the owning
                        // toolbar decides whose history is shown: workorder for service details, workorderItem for
                        // labor items and lines.
                        string toolbarKey = ((UltraToolbar)e.Tool.Owner).Key;
                        // A cmdRecordHistory click from a toolbar other than these two shows
                        // nothing.
                        switch (toolbarKey)
                        {
                            case "toolbarDisplayServiceDetails":
                                {
                                    // The history dialog only receives creator, modifier and the
                                    // two timestamps, and nothing else about the record.
                                    RecordHistoryForm recordHistoryForm = new RecordHistoryForm(workorder.Creator, workorder.Modifier, workorder.Created, workorder.Modified);
                                    DialogResult result = recordHistoryForm.ShowDialog();
                                    if (recordHistoryForm != null)
                                        recordHistoryForm.Dispose();
                                }
                                break;
                            case "toolbarDisplayLaborItemsAndLines":
                                {
                                    // Shows the history of workorderItem, the item currently
                                    // selected on the form, using the same four fields.
                                    RecordHistoryForm recordHistoryForm = new RecordHistoryForm(workorderItem.Creator, workorderItem.Modifier, workorderItem.Created, workorderItem.Modified);
                                    recordHistoryForm.ShowDialog();
                                }
                                break;
                            default:
                                break;
                        }
                    }
                    break;
                case "cmdSave":
                    {
                        // Saves without closing. When the connection uses the data portal,
                        // base.Update forces pending repaints and Util.FlipFlopSort is then run on
                        // ultraGrid7 and dataGrid2. On a direct connection neither step happens.
                        bool saveAfterThis = RecordUpdate(RecordActionType.SaveOnly);
                        GARRATO.Profile.GarroNexConnectionSettings GarroNexConnectionSetting = AyaBizUtils.GarroNexConnectionSetting;
                        if (GarroNexConnectionSetting.UsingDataPortal)
                        {
                            base.Update();
                            Util.FlipFlopSort(this.ultraGrid7);
                            Util.FlipFlopSort(this.dataGrid2);
                        }
                    }
                    break;
                case "cmdCancel":
                    // Closes the form without calling RecordUpdate in this handler.
                    this.Close();
                    break;
                case "cmdClientNotes":
                    {
                        // A ClientID of Guid.Empty means no client is set, so no notes dialog
                        // opens.
                        if (workorder.ClientID != Guid.Empty)
                        {
                            ClientNotesForm c = new ClientNotesForm();
                            c.ClientID = workorder.ClientID;
                            DialogResult result = c.ShowDialog();
                        }
                    }
                    break;
                case "cmdDelete":
                    // Deletion is blocked only by part requests already on order. Any other case
                    // goes to RecordUpdate with DeleteAndExit, which both deletes and closes.
                    if (workorder.HasPartRequestsOnOrder)
                    {
                        string s = Util._ControlText.GetLocalizedText("Cannot delete while there are part requests on order.");
                        DialogResult result = MessageBox.Show(s, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                    else
                    {
                        bool saveAfterThis = RecordUpdate(RecordActionType.DeleteAndExit);
                    }
                    break;
                case "cmdPasteDate":
                    {
                        // Puts DBUtil.CurrentWorkingDateTime into the focused control. Text
                        // editors get it as a string through the clipboard and Paste, so it lands
                        // at the caret and replaces what was on the user's clipboard. Grids and
                        // pickers get the DateTime value directly. A control that matches none of
                        // the cases is left unchanged.
                        System.Windows.Forms.Control cTest = this.ActiveControl;
                        if (cTest is UltraTextEditor)
                        {
                            // ToString uses the current culture's default date and time format, so
                            // the pasted text follows the user's locale.
                            System.Windows.Forms.Clipboard.SetDataObject(DBUtil.CurrentWorkingDateTime.ToString());
                            ((UltraTextEditor)(base.ActiveControl)).Paste();
                        }
                        else if (base.ActiveControl is EmbeddableTextBoxWithUIPermissions)
                        {
                            System.Windows.Forms.Clipboard.SetDataObject(DBUtil.CurrentWorkingDateTime.ToString());
                            ((EmbeddableTextBoxWithUIPermissions)base.ActiveControl).Paste();
                        }
                        else if (base.ActiveControl is Infragistics.Win.UltraWinGrid.UltraGrid)
                        {
                            UltraGrid g = (UltraGrid)base.ActiveControl;
                            // The as-cast gives null when the active cell's editor is not a
                            // DateTimeEditor, so only date cells are filled. Other cells, or no
                            // active cell, leave the grid unchanged.
                            if (g.ActiveCell != null && (g.ActiveCell.EditorResolved as DateTimeEditor) != null)
                                g.ActiveCell.Value = DBUtil.CurrentWorkingDateTime;
                        }
                        else if (base.ActiveControl is GZDateTimePicker)
                            ((GZDateTimePicker)base.ActiveControl).Value = DBUtil.CurrentWorkingDateTime;
                        else
                        {
                            // The type is matched by name, and then containerEditor's editing control is cast
                            // to GZDateTimePicker. If that control is of another type the cast
                            // throws.
                            if (base.ActiveControl.GetType().Name == "GZGridDropDownControl")
                                ((GZDateTimePicker)this.containerEditor.EditingControl).Value = DBUtil.CurrentWorkingDateTime;
                        }
                        break;
                    }
                case "cmdSetAllPartsToUsed":
                    // Applies only to Service workorders and affects only the parts of the
                    // currently selected workorderItem. For other types the command does nothing.
                    if (workorder.WorkorderType == WorkorderTypes.Service)
                        workorderItem.SetAllPartsToUsedInService();
                    break;
                case "cmdRates":
                    {
                        // After the rates dialog, rateList is reloaded only if changes were made.
                        // A template gets all active rates, a workorder with no resolved contract
                        // gets GetList(true), and otherwise the list is filtered by the resolved
                        // contract ID. LoadComboLaborRates then refills the combo from the new
                        // list.
                        RatesForm ratesForm = new RatesForm();
                        DialogResult result = ratesForm.ShowDialog();
                        if (ratesForm.ChangesMade)
                        {
                            if (workorder.IsTemplate)
                                rateList = RatePickList.GetListAllActiveRates();
                            else if (workorder.ContractResolved() == null)
                                rateList = RatePickList.GetList(true);
                            else
                                rateList = RatePickList.GetListWithContract(workorder.ContractIDResolved());
                            LoadComboLaborRates();
                        }
                    }
                    break;
                case "cmdUpdateWorkOrderItemTypes":
                    {
                        // Edits workorder item types in a generic list dialog. The form's item
                        // type choices are repopulated only when the dialog reports changes.
                        GenericListForm l = new GenericListForm();
                        WorkorderItemTypes wIT = WorkorderItemTypes.GetItems();
                        l.GridDataSource = wIT;
                        DialogResult result = l.ShowDialog();
                        if (l.ChangesMade)
                            _PopulateWorkorderItemTypes();
                    }
                    break;
                case "cmdUpdateWorkOrderStates":
                    {
                        GenericListForm l = new GenericListForm();
                        // Same pattern as item types, applied to workorder statuses, with
                        // _PopulateWorkorderStatus refreshing the form's choices.
                        WorkorderStatuses wA = WorkorderStatuses.GetItems();
                        l.GridDataSource = wA;
                        l.Visible = false;
                        DialogResult result = l.ShowDialog();
                        if (l.ChangesMade)
                            _PopulateWorkorderStatus();
                    }
                    break;
                case "cmdUpdatePriorities":
                    {
                        GenericListForm l = new GenericListForm();
                        Priorities p = Priorities.GetItems();
                        l.GridDataSource = p;
                        l.Visible = false;
                        DialogResult result = l.ShowDialog();
                        if (l.ChangesMade)
                        {
                            // priorityList is fetched again before _PopulatePriorities runs, so
                            // the repopulation sees the edited priorities.
                            priorityList = PriorityPickList.GetList();
                            _PopulatePriorities();
                        }
                    }
                    break;
                case "cmdCreateLaborFromScheduled":
                    {
                        // UpdateData commits any edit still pending in dataGrid2, so the active
                        // row's UserID cell holds its current value. With no active row the
                        // command stops.
                        dataGrid2.UpdateData();
                        UltraGridRow activeRow = dataGrid2.ActiveRow;
                        if (activeRow == null)
                            return;
                        // Asks workorder to create a labor record from the scheduled user in the
                        // active row. The cast to Guid throws if the UserID cell holds no Guid. A
                        // returned Guid.Empty means nothing was created, and the form is left as
                        // it was.
                        Guid newID = this.workorder.CreateLaborFromScheduledUser(workorderItem.ID, (System.Guid)activeRow.Cells["UserID"].Value);
                        if (newID == Guid.Empty)
                            return;
                        // When the selected item now has more than one labor, the entry at index 0
                        // is removed. For example, with two labors after the creation, one
                        // remains. With exactly one, nothing is removed.
                        if (this.workorderItem.Labors.Count > 1)
                            this.workorderItem.Labors.RemoveAt(0);
                        // These three fields set the navigation target to the new labor record,
                        // and SelectDefaultWorkorderItemSubitem then moves the form to it.
                        rootObjectType = RootObjectTypes.WorkorderItemLabor;
                        m_goToWorkorderItemID = workorderItem.ID;
                        m_goToWorkorderItemSubItemID = newID;
                        SelectDefaultWorkorderItemSubitem();
                    }
                    break;
                case "cmdFollowup":
                    {
                        // The follow-up selector receives the workorder's FollowTypeAndID and is
                        // disposed as soon as its modal loop ends.
                        FollowUpSelector tnf = new FollowUpSelector(this.workorder.FollowTypeAndID);
                        tnf.ShowDialog();
                        tnf.Dispose();
                    }
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Event handler that shows the labor items and lines toolbar through
        /// DisplayToolbar(string).
        /// </summary>
        private void DisplayDetailsToolbar(object sender, System.EventArgs e)
        {
            DisplayToolbar("toolbarDisplayLaborItemsAndLines");
        }
        /// <summary>
        /// Event handler overload that shows the workorder item toolbar. It shares its name with
        /// the string overload, which does the work.
        /// </summary>
        private void DisplayToolbar(object sender, System.EventArgs e)
        {
            DisplayToolbar("toolbarDisplayWorkorderItem");
        }
        private void ctrl_Grd_Attachments_DisplayLayout_InitializeLayout(object sender, System.EventArgs e)
        {
        }
        /// <summary>
        /// Event handler that shows the other data toolbar through DisplayToolbar(string).
        /// </summary>
        private void DisplayOtherDataToolbar(object sender, System.EventArgs e)
        {
            DisplayToolbar("toolbarDisplayOtherData");
        }
        /// <summary>
        /// Swaps the visible detail toolbar. For example, if "toolbarDisplayWorkorderItem" is shown
        /// and "toolbarDisplayOtherData" is requested, the first is hidden,
        /// tbChecklistToolbarTarget becomes the second key, and the second is shown.
        /// </summary>
        private void DisplayToolbar(string toolbarKeyToDisplay)
        {
            // Showing the toolbar that is already shown does nothing. An empty tbChecklistToolbarTarget means none is
            // shown yet, so there is nothing to hide.
            if (toolbarKeyToDisplay == tbChecklistToolbarTarget)
                return;
            if (tbChecklistToolbarTarget != "")
                ultraToolbarsManager1.Toolbars[tbChecklistToolbarTarget].Visible = false;
            tbChecklistToolbarTarget = toolbarKeyToDisplay;
            ultraToolbarsManager1.Toolbars[tbChecklistToolbarTarget].Visible = true;
        }
        /// <summary>
        /// Hides every toolbar except the service details toolbar. tbChecklistToolbarTarget keeps
        /// its value here.
        /// </summary>
        private void HideDetailToolbars()
        {
            foreach (UltraToolbar toolbar in ultraToolbarsManager1.Toolbars)
            {
                if (toolbar.Key != "toolbarDisplayServiceDetails")
                    toolbar.Visible = false;
            }
        }
        #endregion

        #region Service Status and Complete

        /// <summary>
        /// Handles the service-completed checkbox, checkEditor2. Three checks run in order: part
        /// requests on order, part requests not yet ordered, and outstanding loan items. Each check
        /// blocks only when the box has just been checked, so unchecking passes through to the
        /// validity step.
        /// </summary>
        private void _ctrl_Chk_ServiceCompleted_CheckedChanged(object sender, System.EventArgs e)
        {
            // While m_updating is true this handler returns at once, so the programmatic flips of
            // oi.Checked below do not re-enter the checks.
            if (m_updating)
                return;
            // Part requests on order block completion. The message shown is the same text used by
            // cmdDelete.
            if (workorder.HasPartRequestsOnOrder)
            {
                if (checkEditor2.Checked)
                {
                    // The checkbox is put back by flipping it with m_updating raised, so the resulting
                    // CheckedChanged returns at once. The previous m_updating value is restored rather
                    // than cleared, in case the caller had already raised it.
                    bool wasUpdating = m_updating;
                    m_updating = true;
                    checkEditor2.Checked = !checkEditor2.Checked;
                    m_updating = wasUpdating;
                    string s = Util._ControlText.GetLocalizedText("Cannot delete while there are part requests on order.");
                    MessageBox.Show(s, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
            }
            // Part requests still awaiting ordering block completion in the same way: revert the
            // box under the guard, then explain.
            if (workorder.HasPartRequestsUnOrdered)
            {
                if (checkEditor2.Checked)
                {
                    bool wasUpdating = m_updating;
                    m_updating = true;
                    checkEditor2.Checked = !checkEditor2.Checked;
                    m_updating = wasUpdating;
                    DialogResult result =
                        MessageBox.Show(
                        		Util._ControlText.GetLocalizedText("Cannot complete while there are open part requests awaiting ordering."), 
                        		"", 
                        		MessageBoxButtons.OK, 
                        		MessageBoxIcon.Hand);
                    return;
                }
            }
            // Outstanding loan items are the last of the three blocking checks.
            if (workorder.HasOutstandingLoanItems)
            {
                if (checkEditor2.Checked)
                {
                    bool wasUpdating = m_updating;
                    m_updating = true;
                    checkEditor2.Checked = !checkEditor2.Checked;
                    m_updating = wasUpdating;
                    DialogResult result =
                        MessageBox.Show(
                        		Util._ControlText.GetLocalizedText("Cannot complete while there are outstanding loan items."), 
                        		"", 
                        		MessageBoxButtons.OK, 
                        		MessageBoxIcon.Hand);
                    return;
                }
            }
            // If workorder is not valid the checkbox keeps its new state but nothing is written to workorder and
            // no save happens.
            if (workorder.IsValid)
            {
                //Check for unused parts going to completed status
                if (!workorder.AllPartsUsed)
                {
                    // Yes marks all parts used and goes on to complete. No or Cancel reverts the
                    // checkbox under the guard and stops, so nothing is written or saved.
                    if (Util.PromptYesNoCancelFromLocaleKey
                        ("Some parts marked not used, would you like to set all used to make it easier to pick out what was used?") == DialogResult.Yes)
                        workorder.SetAllPartsUsed();
                    else
                    {
                        bool wasUpdating = m_updating;
                        m_updating = true;
                        checkEditor2.Checked = !checkEditor2.Checked;
                        m_updating = wasUpdating;
                        return;
                    }
                }
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // ServiceCompleted follows the checkbox, so unchecking a completed workorder also
                // reaches this line and clears the flag.
                workorder.ServiceCompleted = checkEditor2.Checked;
                // textEditor5 becomes editable only while the service is completed.
                textEditor5.ReadOnly = !workorder.ServiceCompleted;
                // The save runs before BindData, so the controls are rebound to the state that was
                // just saved.
                RecordUpdate(RecordActionType.SaveOnly);
                BindData();
            }
        }

        #endregion

        #region Invocing
        private void _ctrl_ButtonInvoicedByUser_CheckedChanged(object sender, System.EventArgs e)
        {
            // This handler shares the m_updating guard with the other status handlers, so changes made
            // while another handler holds m_updating are ignored.
            if (m_updating)
                return;
            // Only unchecking acts here. It reopens the record through Workorder.Reopen using the
            // ID, then mirrors that locally. The checked state is set from
            // _ctrl_ButtonClosedByUser_ValueChanged under the m_updating guard.
            if (!checkEditor4.Checked)
            {
                // The guard is set to false afterwards rather than restored, and BindData runs
                // after it is lowered. Workorder.Reopen acts on the stored record by ID. The local
                // Closed flag and checkEditor3 are then cleared to match, and checkEditor4 is
                // hidden while checkEditor3 is shown.
                m_updating = true;
                Workorder.Reopen(workorder.ID);
                this.workorder.Closed = false;
                this.checkEditor3.Checked = false;
                checkEditor4.Visible = false;
                checkEditor3.Visible = true;
                m_updating = false;
                BindData();
            }
        }

        /// <summary>
        /// Handles the closed checkbox, checkEditor3. Unlike the service-completed handler, its
        /// three blocking checks apply in either direction of the toggle, in this order: loan
        /// items, part requests on order, unordered part requests. Each check reverts the box under
        /// the guard.
        /// </summary>
        private void _ctrl_ButtonClosedByUser_ValueChanged(object sender, System.EventArgs e)
        {
            if (m_updating)
                return;
            if (workorder.HasOutstandingLoanItems)
            {
                bool wasUpdating = m_updating;
                m_updating = true;
                checkEditor3.Checked = !checkEditor3.Checked;
                m_updating = wasUpdating;
                DialogResult result =
                    MessageBox.Show
                    	(Util._ControlText.GetLocalizedText("Cannot complete while there are outstanding loan items."), 
                    	"", 
                    	MessageBoxButtons.OK, 
                    	MessageBoxIcon.Hand);
                return;
            }
            if (workorder.HasPartRequestsOnOrder)
            {
                bool wasUpdating = m_updating;
                m_updating = true;
                checkEditor3.Checked = !checkEditor3.Checked;
                m_updating = wasUpdating;
                DialogResult result =                    
                	MessageBox.Show(Util._ControlText.GetLocalizedText("Cannot delete while there are part requests on order."),
                	                "",
                	                MessageBoxButtons.OK,
                	                MessageBoxIcon.Hand);
                return;
            }
            if (workorder.HasPartRequestsUnOrdered)
            {
                bool wasUpdating = m_updating;
                m_updating = true;
                checkEditor3.Checked = !checkEditor3.Checked;
                m_updating = wasUpdating;
                DialogResult result =
                    MessageBox.Show(
                    	Util._ControlText.GetLocalizedText("Cannot complete while there are open part requests awaiting ordering."),
                    	"", 
                    	MessageBoxButtons.OK, 
                    	MessageBoxIcon.Hand);
                return;
            }
            // Nothing is written unless workorder is valid and not already closed. In that case
            // the checkbox keeps its new state unsaved.
            if (workorder.IsValid)
            {
                if (!workorder.Closed)
                {
                    //Check for unused parts going to completed status
                    if (!workorder.AllPartsUsed)
                    {
                        // As with service completion, only Yes continues. Any other answer reverts
                        // checkEditor3 and stops.
                        if (Util.PromptYesNoCancelFromLocaleKey
                            ("Some parts marked not used, would you like to set all used to make it easier to pick out what was used?") == DialogResult.Yes)
                            workorder.SetAllPartsUsed();
                        else
                        {
                            bool wasUpdating = m_updating;
                            m_updating = true;
                            checkEditor3.Checked = !checkEditor3.Checked;
                            m_updating = wasUpdating;
                            return;
                        }
                    }
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    // Closing always forces ServiceCompleted to true. Closed then follows the
                    // checkbox state.
                    workorder.ServiceCompleted = true;
                    workorder.Closed = this.checkEditor3.Checked;
                    // ov is synced under m_updating so its own CheckedChanged handler does not reopen the
                    // record.
                    m_updating = true;
                    this.checkEditor4.Checked = this.checkEditor3.Checked;
                    m_updating = false;
                    // Saves the closed state, then rebinds the controls from the saved workorder.
                    RecordUpdate(RecordActionType.SaveOnly);
                    BindData();
                }
            }
        }
        #endregion

        #region Other Tabs
        private void SaveServiceLogIfDirty(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Makes dataGrid1 fill its parent container.
        /// </summary>
        private void FillGridDock()
        {
            dataGrid1.Dock = DockStyle.Fill;
        }
        #endregion

        #region Drag and Drop

        private void DocumentDragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Passes the drag-enter event straight to Util.DragEnter, which decides how the drag
            // is received.
            Util.DragEnter(e);
        }

        private void DocumentDragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Dropped files go into workorder.Docs with the same root ID and type pair that the
            // cmdDocs dialog uses.
            Util.DragDrop(e, workorder.Docs, RootObjectTypes.Workorder, workorder.ID, workorder.RootObjectType);
        }
            

        #endregion
        #region KeyboardHandler
        /// <summary>
        /// Keys pressed without a modifier skip the hot key lookup and go straight to the base
        /// class. Modifier combinations are mapped through Util.HotKeys. Only CloseForm is handled:
        /// it closes the form and returns true so the key is consumed, and any other action falls
        /// through to the base class.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (Control.ModifierKeys == Keys.None)
                return base.ProcessCmdKey(ref msg, keyData);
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
    }
}
