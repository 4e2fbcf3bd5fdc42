using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    // Members the work order form's files call and no file holds: the record action (save,
    // delete, prompt) that its toolbar, check boxes and closing run (after the sibling
    // WorkorderFormLite's RecordUpdate), the column of buttons that switch the detail panel
    // (through SetPanelVisible, as WorkorderForm.Panels.cs of another version has it) and the colouring
    // of hideable controls.
    // Each panel button carries the same hidden caption as the grid of the panel it shows,
    // which is how they are paired here.
    public partial class WorkorderForm : System.Windows.Forms.Form
    {
        private Panel pnlCurrentPanel;

        /// <summary>
        /// Commits the grids' pending edits, then runs the chosen action. Returns true when the
        /// caller may go on (close, continue) and false when the user stays on the form.
        /// </summary>
        private bool RecordUpdate(RecordActionType actionType)
        {
            // Moving focus off the editors pushes a value still being typed into the work order.
            btnClientInfo.Focus();
            try
            {
                foreach (UltraGrid g in new UltraGrid[] { gridItems, gridLabor, gridTravel, gridParts, gridScheduledUsers, ultraGrid1, tasksugrid, gridPartRequests, gridLoans })
                    g.UpdateData();
            }
            catch
            {
                return false;
            }
            try
            {
                switch (actionType)
                {
                    case RecordActionType.DeleteAndExit:
                        if (Util.PromptForDeleteWorkorder() != DialogResult.Yes)
                            return false;
                        try
                        {
                            workorder.ApplyEdit();
                            workorder.Delete();
                            workorder.Save();
                        }
                        catch (Exception deleteError)
                        {
                            Util.ReportSQLError(deleteError);
                            return false;
                        }
                        m_ChangesMade = true;
                        OnWorkorderUpdated();
                        m_closingWithoutPrompt = true;
                        Close();
                        return true;

                    case RecordActionType.SaveAndExit:
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                            m_closingWithoutPrompt = true;
                            Close();
                            return true;
                        }
                        if (workorder.IsDirty && Util.PromptForBrokenRulesCancelSave() != DialogResult.Yes)
                            return false;
                        m_closingWithoutPrompt = true;
                        Close();
                        return true;

                    case RecordActionType.SaveOnly:
                        // Nothing savable (unchanged, or broken rules) leaves the form as it is.
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder = (Workorder)workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                        }
                        return true;

                    case RecordActionType.PromptToSave:
                        if (!workorder.IsDirty)
                            return true;
                        DialogResult saveChoice = Util.PromptForSave();
                        if (saveChoice == DialogResult.Cancel)
                            return false;
                        if (saveChoice != DialogResult.Yes)
                            return true;
                        if (workorder.IsSavable)
                        {
                            workorder.ApplyEdit();
                            workorder.Save();
                            m_ChangesMade = true;
                            OnWorkorderUpdated();
                            return true;
                        }
                        return Util.PromptForBrokenRulesCancelSave() == DialogResult.Yes;
                }
            }
            catch (Exception ex)
            {
                Exception cause = ex.InnerException ?? ex;
                if (cause is AyConcurrencyException)
                {
                    MessageBox.Show(cause.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    m_closingWithoutPrompt = true;
                    Close();
                    return false;
                }
                throw;
            }
            return false;
        }

        private void OnWorkorderUpdated()
        {
            if (WorkorderUpdated != null)
                WorkorderUpdated(this, EventArgs.Empty);
        }

        private void LaborPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelLabor); }
        private void UnitPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelUnit); }
        private void PartsPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelParts); }
        private void TravelPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelTravel); }
        private void ScheduledUsersPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelScheduledUsers); }
        private void TasksPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelTasks); }
        private void ExpensesPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelExpenses); }
        private void OutsideServicePanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelOutsideService); }
        private void CustomFieldsPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelCustomFields); }
        private void LoansPanelButton_Click(object sender, EventArgs e) { SetPanelVisible(panelLoans); }

        /// <summary>
        /// Colours a hideable control the way ColorAppearance colours an appearance: through its
        /// Appearance where it has one, else through its back colour.
        /// </summary>
        private static void ColorControl(Control c, bool reset, bool visible)
        {
            System.Reflection.PropertyInfo pi = c.GetType().GetProperty("Appearance");
            Infragistics.Win.AppearanceBase ap = pi == null ? null : pi.GetValue(c, null) as Infragistics.Win.AppearanceBase;
            if (ap != null)
            {
                ColorAppearance(ap, reset, visible);
                return;
            }
            if (reset)
                c.ResetBackColor();
            else
                c.BackColor = visible ? System.Drawing.Color.LightGreen : System.Drawing.Color.LightSalmon;
        }

        /// <summary>
        /// Shows one detail panel in the area and hides the one shown before, with any context
        /// toolbar that belonged to it.
        /// </summary>
        private void SetPanelVisible(Panel p)
        {
            if (null != pnlCurrentPanel && p == pnlCurrentPanel)
                return;
            if (tbChecklistToolbarTarget != "")
            {
                utmGarroNex.Toolbars[tbChecklistToolbarTarget].Visible = false;
                tbChecklistToolbarTarget = "";
            }
            if (null != pnlCurrentPanel)
                pnlCurrentPanel.Visible = false;
            p.Dock = DockStyle.Fill;
            p.Visible = true;
            pnlCurrentPanel = p;
        }

        #region Members called under their short names that no file held
        // The form's files call these by the short names its designer and the other parts use;
        // written from their callers and the sibling methods they parallel.

        /// <summary>
        /// Sizes the type panels and the panel buttons to the form. Until the form is shown the
        /// sizes are not final, so the Idle handler (FormMinimize) runs this again until then.
        /// </summary>
        private void ResizePanels()
        {
            HeaderPanel_Resize(null, null);
            ServicePanel_Resize(null, null);
            QuotePanel_Resize(null, null);
            PreventiveMaintenancePanel_Resize(null, null);
            OutsideServicePanel_Resize(null, null);
            SetPanelButtonImages();
            m_panelsSized = Visible;
        }

        /// <summary>
        /// Shows the panel of the work order's type, binds the items grid and the first item.
        /// </summary>
        private void ShowTypePanelAndItems()
        {
            panelService.Visible = workorder.WorkorderType == WorkorderTypes.Service || workorder.WorkorderType == WorkorderTypes.TemplateService;
            panelQuote.Visible = workorder.WorkorderType == WorkorderTypes.Quote || workorder.WorkorderType == WorkorderTypes.TemplateQuote;
            panelPreventiveMaintenance.Visible = workorder.WorkorderType == WorkorderTypes.PreventiveMaintenance || workorder.WorkorderType == WorkorderTypes.TemplatePreventiveMaintenance;
            gridItems.DataSource = workorder.WorkorderItems;
            if (currentWorkorderItem != null)
                BindWorkorderItem(currentWorkorderItem.ID.ToString());
        }

        /// <summary>
        /// Panel buttons: loans, unit and outside service belong to service work orders only, and
        /// a button is hidden when the user's right to its records is below 2.
        /// </summary>
        private void SetPanelButtonsVisible()
        {
            btnLoansPanel.Visible = workorder.IsServiceWorkorder;
            btnUnitPanel.Visible = workorder.IsServiceWorkorder;
            btnOutsideServicePanel.Visible = workorder.IsServiceWorkorder;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemLabor) < 2) btnLaborPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemUnit) < 2) btnUnitPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemPart) < 2) btnPartsPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemTravel) < 2) btnTravelPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) < 2) btnScheduledUsersPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemTask) < 2) btnTasksPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) < 2) btnExpensesPanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemOutsideService) < 2) btnOutsideServicePanel.Visible = false;
            if (AyaBizUtils.Right(RootObjectTypes.WorkorderItemLoan) < 2) btnLoansPanel.Visible = false;
        }

        /// <summary>
        /// Brings the closed / service completed boxes and the fields they govern in line with
        /// the work order, under the m_settingChecks guard so their handlers do not run.
        /// </summary>
        private void SyncClosedAndServiceCompletedBoxes()
        {
            m_settingChecks = true;
            chkServiceCompleted.Checked = workorder.ServiceCompleted;
            chkClosed.Checked = workorder.Closed;
            chkClosedReadOnly.Checked = workorder.Closed;
            m_settingChecks = false;
            chkClosedReadOnly.Visible = workorder.Closed;
            chkClosed.Visible = !workorder.Closed;
            bxm.ReadOnly = !workorder.ServiceCompleted;
            SetPanelButtonImages();
        }

        /// <summary>
        /// Items grid: the pending edits of the detail grids go into the item before the active
        /// item changes, is deleted or another is added; once the grid has settled on its row,
        /// the detail area is bound to that row's item.
        /// </summary>
        private void CommitDetailsAndBindActiveItem()
        {
            foreach (UltraGrid g in new UltraGrid[] { gridLabor, gridTravel, gridParts, gridScheduledUsers, ultraGrid1, tasksugrid, gridPartRequests, gridLoans })
                g.UpdateData();
            ccm = true;
            if (!IsHandleCreated) return;
            BeginInvoke((MethodInvoker)delegate
            {
                WorkorderItem wi = gridItems.ActiveRow == null ? null : gridItems.ActiveRow.ListObject as WorkorderItem;
                if (wi != null && wi != currentWorkorderItem)
                    BindWorkorderItem(wi.ID.ToString());
            });
        }

        /// <summary>
        /// The panel buttons' images at the size the button column allows, marked where the
        /// item has entries of that kind.
        /// </summary>
        private void SetPanelButtonImages()
        {
            int size = panelButtons.Width >= 48 ? 32 : (panelButtons.Width >= 32 ? 24 : 16);
            WorkorderItem wi = currentWorkorderItem;
            btnLaborPanel.Appearance.Image = GetImageForGrid("WOItemLaborDT", size, wi != null && wi.HasLabor);
            btnUnitPanel.Appearance.Image = GetImageForGrid("WOItemUnitDT", size, wi != null && wi.HasUnit);
            btnPartsPanel.Appearance.Image = GetImageForGrid("WOItemPartDT", size, wi != null && wi.HasParts);
            btnTravelPanel.Appearance.Image = GetImageForGrid("WOItemTravelDT", size, wi != null && wi.HasTravel);
            btnScheduledUsersPanel.Appearance.Image = GetImageForGrid("WOSchedUsers", size, wi != null && wi.HasScheduledUsers);
            btnTasksPanel.Appearance.Image = GetImageForGrid("WOTask", size, wi != null && wi.HasTasks);
            btnExpensesPanel.Appearance.Image = GetImageForGrid("WOExpenses", size, wi != null && wi.HasExpenses);
            btnOutsideServicePanel.Appearance.Image = GetImageForGrid("WOOutsideService", size, wi != null && wi.HasOutsideService);
            btnSortCustomFields.Appearance.Image = GetImageForGrid("WOCustomFields", size, m_hasAssignedCustomFields);
            btnLoansPanel.Appearance.Image = GetImageForGrid("WOLoanItems", size, wi != null && wi.HasLoans);
        }

        /// <summary>Unit combo: the client's units, an inactive one only when it is the item's.</summary>
        private void FillUnitCombo()
        {
            cmbUnit.ClearList();
            Util.ComboBeginUpdate(cmbUnit);
            foreach (UnitPickList.UnitPickListInfo u in unitcache)
            {
                if (!u.Active && u.ID != currentWorkorderItem.UnitID)
                    continue;
                Infragistics.Win.ValueListItem vli = cmbUnit.Items.Add(u.ID, u.UnitName(Util.GlobalSettings.DefaultUnitNameDisplayFormat));
                if (!u.Active) vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            Util.ComboEndUpdate(cmbUnit);
        }

        private void FillUnitList() { FillUnitCombo(); }

        /// <summary>Unit service type combo: active types, an inactive one only when it is the item's.</summary>
        private void FillUnitServiceTypeCombo()
        {
            cmbUnitServiceType.ClearList();
            Util.ComboBeginUpdate(cmbUnitServiceType);
            foreach (UnitServiceTypePickList.UnitServiceTypePickListInfo t in UnitServiceTypePickList.GetList())
            {
                if (!t.Active && t.ID != currentWorkorderItem.WorkorderItemUnitServiceTypeID)
                    continue;
                Infragistics.Win.ValueListItem vli = cmbUnitServiceType.Items.Add(t.ID, t.Name);
                if (!t.Active) vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            Util.ComboEndUpdate(cmbUnitServiceType);
        }

        private void FillUnitServiceTypeList() { FillUnitServiceTypeCombo(); }

        /// <summary>Outside service vendors: the repairer sent to and the shipper sent via.</summary>
        private void FillOutsideServiceVendorLists()
        {
            FillVendorSentToList();
            FillVendorSentViaList();
        }

        private void FillVendorSentToList()
        {
            FillVendorCombo(cmbVendorSentTo, currentWorkorderItem.OutsideService.VendorSentToID);
        }

        private void FillVendorSentViaList()
        {
            FillVendorCombo(cmbVendorSentVia, currentWorkorderItem.OutsideService.VendorSentViaID);
        }

        /// <summary>
        /// Active vendors from vendorcache, as the purchase order's vendor combo lists them; an inactive
        /// one appears greyed only when it is the current choice.
        /// </summary>
        private void FillVendorCombo(GARRATO.WinForm.Controls.GZUltraComboEditor cb, Guid current)
        {
            cb.ClearList();
            Util.ComboBeginUpdate(cb);
            foreach (VendorPickList.VendorPickListInfo v in vendorcache)
            {
                if (v.Active)
                    cb.Items.Add(v.ID, v.Name);
                else if (v.ID == current)
                    cb.Items.Add(v.ID, v.Name).Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            Util.ComboEndUpdate(cb);
        }

        /// <summary>Item type pick list of the items grid, reloaded after the types were edited.</summary>
        private void FillItemTypeValueList()
        {
            itemtypecache = WorkorderItemTypePickList.GetList();
            if (!gridItems.DisplayLayout.Bands[0].Columns.Exists("TypeID")) return;
            ValueList vl = new ValueList();
            vl.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (WorkorderItemTypePickList.WorkorderItemTypePickListInfo t in itemtypecache)
            {
                if (t.Active) vl.ValueListItems.Add(t.ID, t.Name);
            }
            vl.SortStyle = ValueListSortStyle.Ascending;
            foreach (WorkorderItem wi in workorder.WorkorderItems)
            {
                if (vl.FindByDataValue(wi.TypeID) == null)
                    vl.ValueListItems.Add(wi.TypeID, itemtypecache[wi.TypeID].Name).Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            gridItems.DisplayLayout.Bands[0].Columns["TypeID"].ValueList = vl;
            gridItems.DisplayLayout.Bands[0].Columns["TypeID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
        }

        /// <summary>Priority pick list of the items grid, from prioritycache.</summary>
        private void FillPriorityValueList()
        {
            if (!gridItems.DisplayLayout.Bands[0].Columns.Exists("PriorityID")) return;
            ValueList vl = new ValueList();
            vl.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (PriorityPickList.PriorityPickListInfo p in prioritycache)
            {
                if (p.Active) vl.ValueListItems.Add(p.ID, p.Name);
            }
            vl.SortStyle = ValueListSortStyle.Ascending;
            foreach (WorkorderItem wi in workorder.WorkorderItems)
            {
                if (vl.FindByDataValue(wi.PriorityID) == null)
                    vl.ValueListItems.Add(wi.PriorityID, prioritycache[wi.PriorityID].Name).Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            gridItems.DisplayLayout.Bands[0].Columns["PriorityID"].ValueList = vl;
            gridItems.DisplayLayout.Bands[0].Columns["PriorityID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
        }

        /// <summary>Items grid layout: the saved layout (named as SaveGridLayoutsOnClosing saves it) and the pick lists.</summary>
        private void gridItems_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            if (gridItems.DisplayLayout.Bands[0].Columns.Count == 0) return;
            gridItems.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            gridItems.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
            gridItems.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;
            Util.FetchGridLayout("SG" + (workorder.IsTemplate ? "Template" : ""), "", gridItems);
            FillItemTypeValueList();
            FillPriorityValueList();
            Util.LocalizeGrid(gridItems);
            Util.SetTextColumnsNullable(gridItems);
            Util.SetAccessOnGrid(!workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItem), gridItems, !workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItem));
        }

        private void gridItems_AfterRowResize(object sender, RowEventArgs e) { FormGridAutoCollapse(); }

        // Edits in the labor, travel and scheduled users grids mark the form changed.
        private void gridLabor_AfterCellUpdate(object sender, CellEventArgs e) { ccm = true; }
        private void gridTravel_AfterCellUpdate(object sender, CellEventArgs e) { ccm = true; }
        private void gridScheduledUsers_AfterCellUpdate(object sender, CellEventArgs e) { ccm = true; }

        /// <summary>Preventive maintenance panel: three equal columns, as the other type panels.</summary>
        private void PreventiveMaintenancePanel_Resize(object sender, EventArgs e)
        {
            if (WindowState == FormWindowState.Minimized) return;
            int sup3rd = panelPreventiveMaintenance.Width / 3;
            panelPreventiveMaintenanceLeft.Width = sup3rd;
            panelPreventiveMaintenanceRight.Width = sup3rd;
            panelPreventiveMaintenanceMiddle.Width = sup3rd;
        }

        /// <summary>Outside service panel: three equal columns.</summary>
        private void OutsideServicePanel_Resize(object sender, EventArgs e)
        {
            if (WindowState == FormWindowState.Minimized) return;
            int sup3rd = panelOutsideService.Width / 3;
            panelOutsideServiceLeft.Width = sup3rd;
            panelOutsideServiceMiddle.Width = sup3rd;
            panelOutsideServiceRight.Width = sup3rd;
        }

        private void ButtonsPanel_Resize(object sender, EventArgs e) { SetPanelButtonImages(); }

        /// <summary>Another unit picked: the bank column and its balance follow the unit.</summary>
        private void Unit_SelectionChanged(object sender, EventArgs e)
        {
            bankBalanceTooltip = null;
            if (m_laborLayoutCompleted && workorder.WorkorderType == WorkorderTypes.Service) ShowBankColumn(gridLabor);
            if (m_travelLayoutCompleted && workorder.WorkorderType == WorkorderTypes.Service) ShowBankColumn(gridTravel);
        }

        /// <summary>Opens the picked unit, or a new one, and reloads the unit list when it changed.</summary>
        private void UnitEdit_Click(object sender, EventArgs e)
        {
            UnitInfoForm f = new UnitInfoForm();
            if (cmbUnit.Value is Guid && (Guid)cmbUnit.Value != Guid.Empty)
                f.UnitToEdit = Unit.GetItem((Guid)cmbUnit.Value);
            else
                f.UnitToEdit = Unit.NewItem();
            f.ShowDialog();
            if (f.ChangesMade)
            {
                unitcache = UnitPickList.GetListByClient(workorder.ClientID);
                FillUnitCombo();
            }
            f.Dispose();
        }

        /// <summary>Edits the unit service types and reloads their list.</summary>
        private void UnitServiceTypeList_Click(object sender, EventArgs e)
        {
            GenericListForm f = new GenericListForm();
            f.GridDataSource = UnitServiceTypes.GetItems();
            f.ShowDialog();
            if (f.ChangesMade)
                FillUnitServiceTypeCombo();
        }

        private void VendorSentTo_ValueChanged(object sender, EventArgs e) { SetPanelButtonImages(); }

        // The buttons beside the two vendor combos (sent to a repairer, sent via a shipper) open the
        // vendor picked there.
        private void VendorSentToEdit_Click(object sender, EventArgs e) { EditVendor(cmbVendorSentTo, VendorTypes.ThirdPartyRepair); }
        private void VendorSentViaEdit_Click(object sender, EventArgs e) { EditVendor(cmbVendorSentVia, VendorTypes.Shipper); }

        private void EditVendor(GARRATO.WinForm.Controls.GZUltraComboEditor cb, VendorTypes offered)
        {
            if (!(cb.Value is Guid) || (Guid)cb.Value == Guid.Empty) return;
            VendorInfoForm f = new VendorInfoForm(offered);
            f.VendorToEdit = Vendor.GetItem((Guid)cb.Value);
            f.ShowDialog();
            f.Dispose();
        }
        #endregion
    }

    /// <summary>
    /// Layout key of the work order's travel grid, written from WorkorderForm: the key its
    /// layout is fetched and localized under, the one SaveGridLayoutsOnClosing saves it under.
    /// </summary>
    internal static class UserFields
    {
        internal const string wotravellayout = "WOTask";
    }
}
