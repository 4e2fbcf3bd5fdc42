/*
 * Dispatches the work order form's toolbar clicks by the clicked tool's key to save, print,
 * delete, open side dialogs, move or copy the current item, or reload picklist caches, all acting
 * on the form's workorder and currentWorkorderItem fields. When the focus enters an area of the
 * form, the matching context toolbar is shown through ShowContextToolbar, which keeps only one
 * visible and records its key in tbChecklistToolbarTarget. The service completed and closed
 * checkboxes refuse the user's tick while loans or part requests are outstanding. Otherwise they
 * can mark all parts used, then save through RecordUpdate and resync the boxes. Every change the
 * code makes to a checkbox is wrapped in m_settingChecks, so these handlers ignore their own
 * changes.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;

using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;

using Microsoft.Win32;

namespace GarroNex
{
    public partial class WorkorderForm : System.Windows.Forms.Form
    {

        #region Toolbar Events

        /// <summary>
        /// Compares e.Tool.Key against each known key in turn and runs only the first branch that
        /// matches. A key that matches none of them does nothing. No code follows the chain, so
        /// each early return inside a branch simply ends the handler.
        /// </summary>
        private void Toolbars_ToolClick(Object sender, ToolClickEventArgs e)
        {
            string key = e.Tool.Key;

            if (key == global::A.W.A(4730))
            {
                //Save and exit

                this.RecordUpdate(RecordActionType.SaveAndExit);
            }
            else if (key == global::A.W.A(5176))
            {
                //Print
                //Give focus control so textbox values are accepted

                bool chp = btnClientInfo.Focus();

                // The report data below is loaded by workorder.ID and not taken from the in-memory
                // object. A dirty workorder is therefore refused with a localized warning, and no
                // report is produced.
                if (workorder.IsDirty)
                {//raise a warning about fact that there are changes
                    DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38462)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                // Each supported workorder type pairs a summary list report with a detailed
                // report, and ReportHandleToolClickIsSummary decides which of the two the clicked
                // tool asks for. Any type other than the three listed falls to default, and
                // nothing is printed.
                switch (workorder.WorkorderType)
                {
                    case WorkorderTypes.Service:
                        {
                            if (Util.ReportHandleToolClickIsSummary(e.Tool))
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderServiceList.ReportKey,
                                    WorkorderServiceList.GetListForSingleItem(workorder.ID));

                            }
                            else
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderServiceDetailedReportData.ReportKey,
                                    WorkorderServiceDetailedReportData.GetItem(workorder.ID));
                            }

                            // Runs after every print of this type, whichever of the two reports
                            // was chosen. It passes the print tool together with both report keys
                            // for this type.
                            Util.ReportFillList(
                                utmGarroNex.Tools[global::A.W.A(5176)],
                                WorkorderServiceList.ReportKey,
                                WorkorderServiceDetailedReportData.ReportKey);

                            break;
                        }
                    case WorkorderTypes.PreventiveMaintenance:
                        {
                            if (Util.ReportHandleToolClickIsSummary(e.Tool))
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderPMList.ReportKey,
                                    WorkorderPMList.GetListForSingleItem(workorder.ID));

                            }
                            else
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderPMDetailedReportData.ReportKey,
                                    WorkorderPMDetailedReportData.GetItem(workorder.ID));
                            }
                            Util.ReportFillList(
                                utmGarroNex.Tools[global::A.W.A(5176)],
                                WorkorderPMList.ReportKey,
                                WorkorderPMDetailedReportData.ReportKey);

                            break;
                        }
                    case WorkorderTypes.Quote:
                        {
                            if (Util.ReportHandleToolClickIsSummary(e.Tool))
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderQuoteList.ReportKey,
                                    WorkorderQuoteList.GetListForSingleItem(workorder.ID));
                            }
                            else
                            {
                                Util.ReportHandleToolClick(
                                    e.Tool,
                                    WorkorderQuoteDetailedReportData.ReportKey,
                                    WorkorderQuoteDetailedReportData.GetItem(workorder.ID));
                            }


                            Util.ReportFillList(
                                utmGarroNex.Tools[global::A.W.A(5176)],
                                WorkorderQuoteList.ReportKey,
                                WorkorderQuoteDetailedReportData.ReportKey);

                            break;
                        }

                    default:
                        break;
                }
            }
            else if (key == global::A.W.A(4777))
            {
                //Docs
                DocsForm df = new DocsForm();
                // The docs dialog gets the workorder's Docs collection plus its ID. RootObjectType
                // is always Workorder, while ExactObjectType carries the workorder's own
                // RootObjectType.
                df.DocsToEdit = workorder.Docs;
                df.RootObjectID = workorder.ID;
                df.RootObjectType = RootObjectTypes.Workorder;
                df.ExactObjectType = workorder.RootObjectType;
                df.ShowDialog();
            }
            else if (key == global::A.W.A(1468))
            {
                //Change history
                string s = ((UltraToolbar)e.Tool.Owner).Key;
                // The history tool sits on more than one toolbar, so the key of the toolbar that
                // owns the clicked tool decides whose dates are shown. One key shows the
                // workorder's creator, modifier and dates, and the other shows the current item's.
                // Any other owner does nothing.
                if (s == global::A.W.A(31590))
                {
                    //workorder history
                    RecordHistoryForm form = new RecordHistoryForm(workorder.Creator, workorder.Modifier, workorder.Created, workorder.Modified);
                    form.ShowDialog();
                    form.Dispose();
                }
                else if (s == global::A.W.A(31698))
                {
                    //Item Info
                    RecordHistoryForm form = new RecordHistoryForm(currentWorkorderItem.Creator, currentWorkorderItem.Modifier, currentWorkorderItem.Created, currentWorkorderItem.Modified);
                    form.ShowDialog();
                }
            }
            else if (key == global::A.W.A(5012))
            {
                //ref - SAVE
                this.RecordUpdate(RecordActionType.SaveOnly);

                // Only for connections through a data portal. Update repaints the form first, then
                // FlipFlopSort runs on each of the five grids in turn.
                if (GARRATO.GarroNex.BLL.AyaBizUtils.GarroNexConnectionSetting.UsingDataPortal)
                {
                    this.Update();

                    Util.FlipFlopSort(gridLabor);
                    Util.FlipFlopSort(gridTravel);
                    Util.FlipFlopSort(gridScheduledUsers);
                    Util.FlipFlopSort(ultraGrid1);
                    Util.FlipFlopSort(gridLoans);
                }
            }
            else if (key == global::A.W.A(5090))
            {//sweet Close

                Close();
            }
            else if (key == global::A.W.A(4920))
            {
                //Client notes
                if (workorder.ClientID == System.Guid.Empty)
                    return;

                // Reached only when the workorder has a client. An empty ClientID returned above
                // without opening the notes.
                ClientNotesForm fClientNotes = new ClientNotesForm();
                fClientNotes.ClientID = workorder.ClientID;
                fClientNotes.ShowDialog();
            }
            else if (key == global::A.W.A(5049))
            {
                //Delete

                if (workorder.HasPartRequestsOnOrder)
                {
                    //raise a warning 
                    DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(37447)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }


                // Deletion is refused while any part request is on order. Otherwise RecordUpdate
                // carries out DeleteAndExit.
                this.RecordUpdate(RecordActionType.DeleteAndExit);
            }
            else if (key == global::A.W.A(7021))
            {
                //Contract info
                ContractInfoForm cif = new ContractInfoForm();
                // ContractResolved can return null, as the rates branch tests further down. The
                // dialog receives whatever it returns.
                cif.ContractToEdit = workorder.ContractResolved();
                DialogResult dr = cif.ShowDialog();
            }
            else if (key == global::A.W.A(31633))
            {
                //*** insert date and time
                if (ActiveControl is UltraTextEditor)
                {
                    // Text editors get the current working date and time through the clipboard.
                    // The value's ToString text replaces the clipboard contents and stays there
                    // afterwards, and Paste inserts it at the caret.
                    DateTime dt = DBUtil.CurrentWorkingDateTime;
                    Clipboard.SetDataObject(dt.ToString());
                    ((UltraTextEditor)ActiveControl).Paste();
                    return;
                }
                else if (ActiveControl is Infragistics.Win.EmbeddableTextBoxWithUIPermissions)
                {
                    Clipboard.SetDataObject(DBUtil.CurrentWorkingDateTime.ToString());
                    ((Infragistics.Win.EmbeddableTextBoxWithUIPermissions)ActiveControl).Paste();
                    return;
                }
                else if (ActiveControl as UltraGrid != null)
                {
                    // For a grid, only an active cell whose resolved editor is a DateTimeEditor
                    // gets the DateTime value directly. Any other grid cell falls through to the
                    // picker checks below, matches neither of them, and nothing changes.
                    UltraGrid ug = (UltraGrid)ActiveControl;
                    if (ug.ActiveCell != null)
                    {
                        if (ug.ActiveCell.EditorResolved as Infragistics.Win.DateTimeEditor != null)
                        {

                            ug.ActiveCell.Value = DBUtil.CurrentWorkingDateTime;
                            return;
                        }
                    }
                }
                // This is a new if and not an else, so it is also reached when a grid had no date
                // cell to fill.
                if (ActiveControl as GZDateTimePicker != null)
                {
                    ((GZDateTimePicker)ActiveControl).Value = DBUtil.CurrentWorkingDateTime;
                    return;
                }
                else if (ActiveControl.GetType().Name == global::A.W.A(38543))
                {
                    ((GZDateTimePicker)gridDateEditor.EditingControl).Value = DBUtil.CurrentWorkingDateTime;
                }
            }
            else if (key == global::A.W.A(32043))
            {
                //done

                switch (workorder.WorkorderType)
                {
                    // Only service workorders act on this tool. Every part of the current item is
                    // set to used, and gridParts is invalidated so it repaints the changed values.
                    // Other types do nothing.
                    case WorkorderTypes.Service:
                        {
                            currentWorkorderItem.SetAllPartsToUsedInService();
                            gridParts.Invalidate();
                            break;
                        }
                }
            }
            else if (key == global::A.W.A(31957))
            {
                // Caches are reloaded only when the rates dialog reports changes. A template gets
                // every active rate, a workorder with a resolved contract gets that contract's
                // rate list, and any other gets GetList(true). FillRateValueList then rebuilds the
                // value list from ratecache.
                RatesForm f = new RatesForm();
                DialogResult dr = f.ShowDialog();
                if (f.ChangesMade)
                {
                    if (workorder.IsTemplate)
                    {
                        ratecache = RatePickList.GetListAllActiveRates();//don't exclude any rates
                    }
                    else
                    {
                        Contract contr = workorder.ContractResolved();
                        if (contr == null)
                        {
                            ratecache = RatePickList.GetList(true);
                        }
                        else
                        {
                            ratecache = RatePickList.GetListWithContract(workorder.ContractIDResolved());
                        }
                    }

                    FillRateValueList();
                }
            }
            else if (key == global::A.W.A(31739))
            {
                //types
                GenericListForm f = new GenericListForm();
                // The item types are edited in the generic list dialog. The form's value list is
                // rebuilt only if the dialog reports ChangesMade.
                WorkorderItemTypes l = WorkorderItemTypes.GetItems();
                f.GridDataSource = l;
                DialogResult dr = f.ShowDialog();
                if (f.ChangesMade)
                {
                    FillItemTypeValueList();
                }
            }
            else if (key == global::A.W.A(31802))
            {
                //statuses
                GenericListForm f = new GenericListForm();
                WorkorderStatuses l = WorkorderStatuses.GetItems();
                f.GridDataSource = l;
                f.Visible = false;//needed to ensure new workorderstate item is properly chosen..
                DialogResult dr = f.ShowDialog();
                if (f.ChangesMade)
                {
                    FillServiceStatusList();
                }
            }
            else if (key == global::A.W.A(31861))
            {
                //priorities
                GenericListForm f = new GenericListForm();
                Priorities l = Priorities.GetItems();
                f.GridDataSource = l;
                f.Visible = false;//needed to ensure new workorderstate item is properly chosen..
                DialogResult dr = f.ShowDialog();
                if (f.ChangesMade)
                {
                    // The priority cache must be reloaded before FillPriorityValueList, which
                    // rebuilds from prioritycache.
                    prioritycache = PriorityPickList.GetList();
                    FillPriorityValueList();
                }
            }
            else if (key == global::A.W.A(172690))
            {//Move workorder item
                // Moving needs a saved and valid workorder. When the workorder is dirty or
                // invalid, the same localized warning as printing is shown and the move stops.
                if (workorder.IsDirty || !workorder.IsValid)
                {
                    MessageBox.Show(
                        Util._ControlText.GetLocalizedText(global::A.W.A(38462)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }

                // At least two rows must be in gridItems. For example, with one row Count is 1,
                // which is less than 2, so the move is refused with a warning.
                if (gridItems.Rows.Count < 2)
                {
                    MessageBox.Show(
                        Util._ControlText.GetLocalizedText(global::A.W.A(37530)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }

                // The selector lists only workorders for the same client and hides this one.
                // Quotes are listed only when the current workorder is itself a quote.
                WorkorderSelector fWOS = new WorkorderSelector();
                fWOS.ClientID = workorder.ClientID;
                fWOS.DoNotShowWorkorderID = workorder.ID;//hide the current one so you don't move it into itself
                if (workorder.WorkorderType == WorkorderTypes.Quote)
                {
                    fWOS.IncludeQuotes = true;//show quotes also
                }
                DialogResult dr = fWOS.ShowDialog();
                if (dr == DialogResult.Cancel) return;//no move to handle

                // OK with no selection leaves SelectedWorkorderID empty and is treated like
                // Cancel.
                if (fWOS.SelectedWorkorderID == Guid.Empty)
                {
                    return;
                }

                // The move is an instance call on this workorder, taking the target workorder ID
                // and the current item's ID.
                workorder.MoveWorkorderItem(fWOS.SelectedWorkorderID, currentWorkorderItem.ID);
            }
            else if (key == global::A.W.A(172779))
            {//Copy workorder item
                if (workorder.IsDirty || !workorder.IsValid)
                {
                    MessageBox.Show(
                        Util._ControlText.GetLocalizedText(global::A.W.A(38462)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }

                // Same checks and selector setup as the move, but with no two-row minimum.
                WorkorderSelector fWOS = new WorkorderSelector();
                fWOS.ClientID = workorder.ClientID;
                fWOS.DoNotShowWorkorderID = workorder.ID;//hide the current one so you don't copy it into itself
                if (workorder.WorkorderType == WorkorderTypes.Quote)
                {
                    fWOS.IncludeQuotes = true;//show quotes also
                }
                DialogResult dr = fWOS.ShowDialog();
                if (dr == DialogResult.Cancel) return;//no copy to handle

                if (fWOS.SelectedWorkorderID == Guid.Empty)
                {
                    return;
                }

                // The static copy receives the target workorder ID, this workorder's ID and the
                // current item's ID, in that order.
                Workorder.CopyWorkorderItem(fWOS.SelectedWorkorderID, workorder.ID, currentWorkorderItem.ID);
            }
            else if (key == global::A.W.A(172868))
            {//Record unit meter reading

                // The meter reading form is tied to both the current item's unit and the item
                // itself.
                UnitMeterReadingForm fUMR = new UnitMeterReadingForm();
                fUMR.UnitID = currentWorkorderItem.UnitID;
                fUMR.WorkorderItemID = currentWorkorderItem.ID;
                DialogResult dr = fUMR.ShowDialog();
            }
            else if (key == global::A.W.A(32268))
            {//New labor record for the user sharing calendar


                // UpdateData commits any pending cell edit before the active row is read. With no
                // active row nothing happens. The row's ID cell is cast to Guid and passed with
                // the current item's ID.
                gridScheduledUsers.UpdateData();
                UltraGridRow ugr = gridScheduledUsers.ActiveRow;
                if (ugr == null) return;

                Guid newid = workorder.CreateLaborFromScheduledUser(currentWorkorderItem.ID, (System.Guid)ugr.Cells[global::A.W.A(9769)].Value);
                // An empty Guid means no labor record was created, so the form does not navigate.
                if (newid == Guid.Empty)
                {
                    return;
                }

                // These three fields tell GoToStartLocation to open the new labor record under the
                // current item.
                m_goTo = RootObjectTypes.WorkorderItemLabor;
                m_goToWorkorderItemID = currentWorkorderItem.ID;
                m_goToWorkorderItemSubItemID = newid;
                GoToStartLocation();
            }
            else if (key == global::A.W.A(4855))
            {//New Follow Up

                // The selector is built from the workorder's FollowTypeAndID and disposed as soon
                // as its dialog closes.
                FollowUpSelector fup = new FollowUpSelector(workorder.FollowTypeAndID);
                DialogResult dr = fup.ShowDialog();
                fup.Dispose();
            }
            else if (key == global::A.W.A(4828))
            {//Wiki Browse

                Util.OpenWikiPage(workorder.RootObjectType, workorder.ID, false);
            }
            else if (key == global::A.W.A(172929))
            {//new unit from part
                // Same pattern as the labor branch: pending edits are committed and the active
                // part row's ID is read. A null unit from GenerateUnitFromPart ends the branch
                // before any dialog opens.
                gridParts.UpdateData();
                UltraGridRow ugr = gridParts.ActiveRow;
                if (ugr == null) return;

                Unit u = workorder.GenerateUnitFromPart((Guid)ugr.Cells[global::A.W.A(9769)].Value);
                if (u == null)
                {
                    return;
                }

                UnitInfoForm f = new UnitInfoForm();
                f.UnitToEdit = u;
                DialogResult dr = f.ShowDialog();
                f.Dispose();
                // Reloads the client's unit list so the newly created unit can be picked, then
                // rebinds through FillUnitCombo().
                unitcache = UnitPickList.GetListByClient(workorder.ClientID);
                // FillUnitCombo rebinds from unitcache, so the cache must be reloaded first.
                FillUnitCombo();
            }
            else if (key == global::A.W.A(172643))
            {//Toggle focus                        
                // Passes the opposite of m_hideButtonsShowing, so each click flips the current
                // state.
                ToggleHiding(!m_hideButtonsShowing);
            }
        }


        #endregion



        #region Event Handlers
        /// <summary>
        /// Each area's Enter handler maps that area to one context toolbar key and hands it to
        /// ShowContextToolbar.
        /// </summary>
        private void WorkorderItemArea_Enter(Object sender, System.EventArgs e)
        {
            ShowContextToolbar(global::A.W.A(31698));
        }

        private void DetailAreaA_Enter(Object sender, System.EventArgs e)
        {
            ShowContextToolbar(global::A.W.A(31906));
        }
        private void PartsArea_Enter(Object sender, System.EventArgs e)
        {
            ShowContextToolbar(global::A.W.A(31994));
            // Re-evaluated each time the parts area is entered, so the new-unit tool follows the
            // workorder's current CanGenerateUnit value.
            utmGarroNex.Tools[global::A.W.A(172929)].SharedProps.Enabled = workorder.CanGenerateUnit;
        }

        private void DetailAreaB_Enter(Object sender, System.EventArgs e)
        {
            ShowContextToolbar(global::A.W.A(32201));
        }

        private void DetailAreaC_Enter(Object sender, System.EventArgs e)
        {
            ShowContextToolbar(global::A.W.A(32148));
        }

        /// <summary>
        /// Only one context toolbar is shown at a time. tbChecklistToolbarTarget holds the key of the visible one, and
        /// "" means none is shown yet.
        /// </summary>
        private void ShowContextToolbar(string key)
        {
            // Re-entering the same area returns at once. For example, moving from the parts area
            // to the item area hides the parts toolbar and shows the item toolbar, and the key is
            // recorded as the new target.
            if (key == tbChecklistToolbarTarget) return;
            if (tbChecklistToolbarTarget != "")
            {
                utmGarroNex.Toolbars[tbChecklistToolbarTarget].Visible = false;
            }
            tbChecklistToolbarTarget = key;
            utmGarroNex.Toolbars[tbChecklistToolbarTarget].Visible = true;
        }

        private void HideContextToolbars()
        {
            // Hides every toolbar except the one whose key the change-history branch treats as the
            // workorder toolbar. tbChecklistToolbarTarget is not changed here.
            foreach (UltraToolbar ut in utmGarroNex.Toolbars)
            {
                if (ut.Key != global::A.W.A(31590)) ut.Visible = false;
            }
        }
        #endregion

        #region Hide unused controls while keeping valid tab order


        /// <summary>
        /// m_settingChecks blocks re-entry. Every programmatic change to a checkbox is wrapped in m_settingChecks =
        /// true/false so undoing the user's tick does not run this handler again.
        /// </summary>
        private void ServiceCompleted_CheckedChanged(object sender, System.EventArgs e)
        {
            // Set while the code itself changes a checkbox, so the handler's own untick does not
            // run these checks again.
            if (m_settingChecks) return;

            // Three refusals run in order: part requests on order, then unordered part requests,
            // then outstanding loans. Each refusal applies only while the box is being checked, so
            // unchecking passes all three. Each one unticks the box under the guard and shows its
            // own localized warning.
            if (workorder.HasPartRequestsOnOrder && chkServiceCompleted.Checked)
            {
                m_settingChecks = true;
                chkServiceCompleted.Checked = !chkServiceCompleted.Checked;//tick it back off
                m_settingChecks = false;

                DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(37447)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;

            }

            if (workorder.HasPartRequestsUnOrdered && chkServiceCompleted.Checked)
            {
                m_settingChecks = true;
                chkServiceCompleted.Checked = !chkServiceCompleted.Checked;//tick it back off
                m_settingChecks = false;

                DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38630)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;

            }
            if (workorder.HasOutstandingLoanItems)
            {
                if (chkServiceCompleted.Checked)
                {
                    m_settingChecks = true;
                    chkServiceCompleted.Checked = !chkServiceCompleted.Checked;//tick it back off
                    m_settingChecks = false;

                    DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38717)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
            }

            //If complete is checked then 
            //If all parts are used
            if (((CSLA.BusinessBase)workorder).IsValid)
            {
                // Reached only when the workorder is valid. When it is invalid, the box keeps the
                // user's change and nothing is saved. The unused-parts check below runs for both
                // checking and unchecking.
                if (!workorder.AllPartsUsed)
                {
                    // Any answer other than Yes, meaning No or Cancel, restores the box and stops.
                    // Yes marks all parts used and goes on to save.
                    DialogResult dr__ = Util.PromptYesNoCancelFromLocaleKey(global::A.W.A(38802));
                    if (dr__ != DialogResult.Yes)
                    {
                        m_settingChecks = true;
                        chkServiceCompleted.Checked = !chkServiceCompleted.Checked;//tick it back off
                        m_settingChecks = false;
                        return;
                    }
                    workorder.SetAllPartsUsed();
                }
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // The flag follows the box. bxm.ReadOnly is its inverse: true while service is not
                // completed and false once it is. The save happens before the boxes are resynced.
                workorder.ServiceCompleted = chkServiceCompleted.Checked;
                bxm.ReadOnly = !workorder.ServiceCompleted;
                this.RecordUpdate(RecordActionType.SaveOnly);
                SyncClosedAndServiceCompletedBoxes();
            }
        }

        private void ClosedReadOnly_CheckedChanged(object sender, System.EventArgs e)
        {
            // Only unchecking acts here. Workorder.Reopen is called with the ID, and the in-memory
            // Closed flag is cleared to match. Checking the box does nothing.
            if (m_settingChecks) return;

            //Hooked to Closed flag
            //supposed to be disabled from UI if cannot uncheck, so if it was unchecked and lands 
            //here for some reason then just don't pass on request, back to original value

            if (!chkClosedReadOnly.Checked)
            {
                m_settingChecks = true;
                Workorder.Reopen(workorder.ID);
                workorder.Closed = false;
                //Refresh items to reflect actual state and visibility
                chkClosed.Checked = false;
                // Swaps which closed box is shown: the editable chkClosed replaces the read-only
                // one.
                chkClosedReadOnly.Visible = false;
                chkClosed.Visible = true;
                m_settingChecks = false;
                // Runs after the guard is cleared, so any box change it makes can reach the
                // handlers.
                SyncClosedAndServiceCompletedBoxes();
                return;
            }


        }
        private void Closed_CheckedChanged(object sender, System.EventArgs e)
        {
            if (m_settingChecks) return;

            // The status ID before closing is kept so the status list is refilled only when
            // closing changed it.
            System.Guid originalStatusID = workorder.WorkorderService.WorkorderStatusID;

            // Unlike the service completed handler, these three refusals run whether the box is
            // being checked or unchecked. Each refusal flips the box back under the guard and
            // shows its own localized warning.
            if (workorder.HasOutstandingLoanItems)
            {
                m_settingChecks = true;
                chkClosed.Checked = !chkClosed.Checked;//tick it back off
                m_settingChecks = false; DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38717)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            if (workorder.HasPartRequestsOnOrder)
            {
                m_settingChecks = true;
                chkClosed.Checked = !chkClosed.Checked;//tick it back off
                m_settingChecks = false;
                MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(37447)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            if (workorder.HasPartRequestsUnOrdered)
            {
                m_settingChecks = true;
                chkClosed.Checked = !chkClosed.Checked;//tick it back off
                m_settingChecks = false;
                DialogResult dr = MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38630)), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            //If complete is checked then 
            //If all parts are used
            if (((CSLA.BusinessBase)workorder).IsValid && !workorder.Closed)
            {
                // Runs only for a valid workorder that is not already closed. The unused-parts
                // prompt then works as in the service completed handler: any answer other than Yes
                // restores the box.
                if (!workorder.AllPartsUsed)
                {
                    DialogResult dr__ = Util.PromptYesNoCancelFromLocaleKey(global::A.W.A(38802));
                    if (dr__ != DialogResult.Yes)
                    {
                        m_settingChecks = true;
                        chkClosed.Checked = !chkClosed.Checked;//tick it back off
                        m_settingChecks = false;
                        return;
                    }
                    workorder.SetAllPartsUsed();
                }
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // Closing always marks service completed, whatever state chkServiceCompleted is
                // in. Closed is then set from the box.
                workorder.ServiceCompleted = true;
                workorder.Closed = chkClosed.Checked;
                // For example, if setting Closed moved WorkorderStatusID away from the value
                // captured at the start, the status value list is rebuilt so it can show the new
                // status.
                if (originalStatusID != workorder.WorkorderService.WorkorderStatusID)
                {
                    FillServiceStatusList();
                }
                // Syncs the read-only closed box under the m_settingChecks guard so its own handler does not
                // reopen the order.
                m_settingChecks = true;
                chkClosedReadOnly.Checked = chkClosed.Checked;
                m_settingChecks = false;
                // Saved only after both closed boxes agree, then the service completed and closed
                // boxes are resynced.
                this.RecordUpdate(RecordActionType.SaveOnly);
                SyncClosedAndServiceCompletedBoxes();
            }
        }
        #endregion

    }

}
