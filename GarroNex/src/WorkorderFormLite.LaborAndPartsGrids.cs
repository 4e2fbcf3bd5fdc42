using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using DevExpress.XtraReports.UI;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
namespace GarroNex
{
    public partial class WorkorderFormLite : System.Windows.Forms.Form
    {
        private void _uWorkItems_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // Runs once per grid: the flag is set at the end of this handler, and a band with no
            // columns means no data source yet, so the layout would have nothing to configure.
            if (m_laborLayoutCompleted == true || ultraGrid7.DisplayLayout.Bands[0].Columns.Count == 0)
                return;
            //Localize layout
            Util.GridPreLocalize("GridUIWorkorderLaborLite", ultraGrid7.DisplayLayout.Bands[0]);
            //Pick up each grid's localized resource string keys for their users to localize
            Util.LocalizeHelperSuckOutKeys(this.Name, ultraGrid7);
            // The saved user layout is applied before the per-column settings below, so hidden
            // state, editors and formats set here override whatever the saved layout holds.
            Util.FetchGridLayout("GridUIWorkorderLaborLite", "", ultraGrid7);
            // TaxRate is dropped from the band so only the TaxRateName dropdown is shown for tax.
            if (ultraGrid7.DisplayLayout.Bands[0].Columns.Exists("TaxRate"))
                ultraGrid7.DisplayLayout.Bands[0].Columns.Remove("TaxRate");
            //Special field handling
            foreach (UltraGridColumn col in ultraGrid7.DisplayLayout.Bands[0].Columns)
            {
                //default is to hide all
                col.Hidden = true;
                //disable sorting
                col.SortIndicator = SortIndicator.Disabled;
            }
            //field specific settings....
            ///////////////////////////////
            ultraGrid7.DisplayLayout.Bands[0].Columns["UserName"].Hidden = false;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TaxRateName"].Hidden = false;
            // Templates carry no actual times, so start and end columns are only shown on real
            // work orders.
            ultraGrid7.DisplayLayout.Bands[0].Columns["TimeStart"].Hidden = workorder.IsTemplate;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TimeStart"].Editor = containerEditor;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TimeEnd"].Hidden = workorder.IsTemplate;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TimeEnd"].Editor = containerEditor;
            ultraGrid7.DisplayLayout.Bands[0].Columns["RateName"].Hidden = false;
            ultraGrid7.DisplayLayout.Bands[0].Columns["Notes"].Hidden = false;
            ultraGrid7.DisplayLayout.Bands[0].Columns["Notes"].CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            ultraGrid7.DisplayLayout.Bands[0].Columns["Notes"].AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
            ultraGrid7.DisplayLayout.Bands[0].Columns["Notes"].VertScrollBar = true;
            ultraGrid7.DisplayLayout.Bands[0].Columns["BreakMinutes"].Hidden = false;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TravelMinutes"].Hidden = false;
            ultraGrid7.DisplayLayout.Bands[0].Columns["BreakMinutes"].Format = Util.DecimalMaskEdit;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TravelMinutes"].Format = Util.DecimalMaskEdit;
            //Localize column headers and other things that are not in the layout but still need to be there, use existing = replace it
            Util.LocalizeGrid(ultraGrid7);
            //load value lists
            ultraGrid7.DisplayLayout.ValueLists.Clear();
            // Value lists are cleared just above, so the rate list must be rebuilt after the clear
            // or RateName would keep a reference to a list no longer in the layout.
            LoadComboLaborRates();
            //load user list, Guid.Empty is added along with the no selection name
            ultraGrid7.DisplayLayout.Bands[0].Columns["UserName"].ValueList = null;
            // The Guid.Empty entry lets a labor row hold no technician and still pass
            // DropDownValidate.
            ValueList vlUser = new ValueList();
            ValueListItem vliUserNoUser = vlUser.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (GARRATO.GarroNex.BLL.UserListScheduleable.UserListScheduleableInfo vi in userList)
            {
                // Inactive users are left out of the pick list; ones already used on labor rows
                // are added back greyed out in the loop below.
                if (!vi.Active)
                    continue;
                vlUser.ValueListItems.Add(vi.ID, vi.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
            }
            vlUser.SortStyle = ValueListSortStyle.Ascending;
            //iterate over items and add any labor userid's that are not active anymore so they show in the list
            foreach (GARRATO.GarroNex.BLL.WorkorderItem wi in workorder.WorkorderItems)
            {
                // Every labor row's user must have a matching item or its cell would show the raw
                // ID instead of a name. An ID not found in userList gets no item.
                foreach (GARRATO.GarroNex.BLL.WorkorderItemLabor mi in wi.Labors)
                {
                    //if it doesnt exist in the list already...
                    if (vlUser.FindByDataValue(mi.UserID) != null)
                        continue;
                    //not there so it may exist but not active, look it up in the user list
                    foreach(GARRATO.GarroNex.BLL.UserListScheduleable.UserListScheduleableInfo vi in userList)
                    {
                        // The inner loop keeps scanning after a match; user IDs are expected to be
                        // unique in userList so only one item is added.
                        if(vi.ID == mi.UserID)
                        {
                            ValueListItem vli = vlUser.ValueListItems.Add(vi.ID, vi.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                            vli.Appearance.ForeColor = SystemColors.GrayText;
                        }
                    }
                }
            }
            ultraGrid7.DisplayLayout.Bands[0].Columns["UserName"].ValueList = vlUser;
            // DropDownValidate rejects typed text that matches no list item, so only listed users,
            // including the greyed inactive ones, can be stored.
            ultraGrid7.DisplayLayout.Bands[0].Columns["UserName"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;            
            ultraGrid7.DisplayLayout.Bands[0].Columns["UserName"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            //tax
            ultraGrid7.DisplayLayout.Bands[0].Columns["TaxRateName"].ValueList = null;
            ValueList vlTax = new ValueList();
            ValueListItem vliTaxNone = vlTax.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            // Unlike users and rates, inactive tax codes stay in the list and are only greyed, so
            // any code can still be picked.
            foreach (GARRATO.GarroNex.BLL.TaxCodeList.TaxCodeListInfo vi in taxCodeList)
            {
                ValueListItem vli = vlTax.ValueListItems.Add(vi.ID, vi.Name);
                if (!vi.Active)
                    vli.Appearance.ForeColor = SystemColors.GrayText;
            }
            vlTax.SortStyle = ValueListSortStyle.Ascending;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TaxRateName"].ValueList = vlTax;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TaxRateName"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            ultraGrid7.DisplayLayout.Bands[0].Columns["TaxRateName"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            //////////////////////////////
            //End special field handling
            //Unhandled columns
            Util.SetTextColumnsNullable(ultraGrid7);
            //Add button to grid to remove content
            if (workorder.IsEditable)
                Util.GridAddDeleteButton(ultraGrid7);
            else
                Util.GridRemoveDeleteButton(ultraGrid7);
            // Set last so a grid whose setup threw part way would run setup again on the next
            // layout event.
            m_laborLayoutCompleted = true;
        }
        /// <summary>
        /// Builds the RateName dropdown from selectable labor or travel rates, then adds back any
        /// rate already used on a labor row even if no longer selectable.
        /// </summary>
        private void LoadComboLaborRates()
        {
            ultraGrid7.DisplayLayout.Bands[0].Columns["RateName"].ValueList = null;
            ValueList vlRates = new ValueList();
            ValueListItem vliNoRate = vlRates.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            //fill in the list populate a value list here to display rate names
            //should really only show the current item rate, and selectable rates
            foreach (GARRATO.GarroNex.BLL.RatePickList.RatePickListInfo vi in rateList)
            {
                // Rates that are not selectable and rates of other types are skipped here; those
                // in use come back greyed in the loop below.
                if (vi.Selectable != true)
                    continue;
                if (vi.RateType == RateTypes.Service)
                {
                    vlRates.ValueListItems.Add(vi.ID, vi.Name);
                }
            }
            vlRates.SortStyle = ValueListSortStyle.Ascending;
            //iterate over items and add any labor rateid's that are not active anymore so they show in the list
            foreach (GARRATO.GarroNex.BLL.WorkorderItem wi in workorder.WorkorderItems)
            {
                foreach (GARRATO.GarroNex.BLL.WorkorderItemLabor mi in wi.Labors)
                {
                    //if it doesnt exist in the list already...
                    if (vlRates.FindByDataValue(mi.ServiceRateID) != null)
                        continue;
                    //not there so it exists but is not active
                    ValueListItem vli = vlRates.ValueListItems.Add(mi.ServiceRateID, rateList[mi.ServiceRateID].Name);
                    // rateList is indexed by the row's rate ID, so a rate missing from rateList
                    // cannot be resolved here; grey marks it as in use but not offered for new
                    // choices.
                    vli.Appearance.ForeColor = SystemColors.GrayText;
                }
            }
            ultraGrid7.DisplayLayout.Bands[0].Columns["RateName"].ValueList = vlRates;
            ultraGrid7.DisplayLayout.Bands[0].Columns["RateName"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            ultraGrid7.DisplayLayout.Bands[0].Columns["RateName"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }

        #region --- EVENT HANDLERS -----
        private void _uWorkItems_CellDataResizing(object sender, Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventArgs e)
        {
        }
        private void _uWorkItems_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            // On a closed or service-completed order the handler returns without cancelling,
            // leaving the insert to the grid.
            if (workorder.Closed == true || workorder.ServiceCompleted)
                return;
            //when a user clicks to add a new row, create a new labor item, add it to the workorder item selected.... 
            GARRATO.GarroNex.BLL.WorkorderItemLabor newLaborItem = workorderItem.Labors.Add(workorderItem);
            //cancel new row
            e.Cancel = true;
            m_ChangesMade = true;
        }
        private void LaborChanged(object sender, System.EventArgs e)
        {
            m_ChangesMade = true;
        }
        private void _uWorkItems_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            Util.GridShowBrokenRulesErrorIcons(e);
        }
        private void _uWorkItems_MouseEnterElement(object sender, Infragistics.Win.UIElementEventArgs e)
        {
            Util.GridShowBrokenRulesToolTip(e, toolTip);
        }
        private void _uWorkItems_AfterRowInsert(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
        }
        #endregion
        #region --- WO PARTS GRID EVENT HANDLERS -----
        private void _uSubItem_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // Same once-only guard as the labor grid, using its own flag.
            if (m_partsLayoutCompleted || dataGrid1.DisplayLayout.Bands[0].Columns.Count == 0)
                return;
            dataGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            // The fixed add row on top is what raises BeforeRowInsert, where a part item is
            // created instead.
            dataGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
            //Localize layout
            Util.GridPreLocalize("WorkorderItemPartListing", dataGrid1.DisplayLayout.Bands[0]);
            //Pick up each grid's localized resource string keys for their users to localize
            Util.LocalizeHelperSuckOutKeys(this.Name, dataGrid1);
            Util.FetchGridLayout("GridUIWorkorderPartsLite", "", dataGrid1);
            foreach (UltraGridColumn col in dataGrid1.DisplayLayout.Bands[0].Columns)
            {
                //default is to hide all
                col.Hidden = true;
            }
            //SET special lite mode settings
            if (Util.GlobalSettings.UseInventory == true)
            {
                // Stock item and serial number columns show only when inventory is on and the
                // order is a service work order; other orders keep them hidden from the loop
                // above.
                if (workorder.IsServiceWorkorder == true)
                {
                    dataGrid1.DisplayLayout.Bands[0].Columns["FromStockItemID"].Hidden = false;
                    dataGrid1.DisplayLayout.Bands[0].Columns["SerialNumber"].Hidden = false;
                    dataGrid1.DisplayLayout.Bands[0].Columns["SerialNumber"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
                    dataGrid1.DisplayLayout.Bands[0].Columns["SerialNumber"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
                    dataGrid1.DisplayLayout.Bands[0].Columns["SerialNumber"].CellActivation = Activation.AllowEdit;
                }
            }
            dataGrid1.DisplayLayout.Bands[0].Columns["CatalogNumber"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["CatalogNumber"].MaxLength = 255;
            dataGrid1.DisplayLayout.Bands[0].Columns["PartName"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["TaxRateName"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["UnitPrice"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["UnitPrice"].Format = Util.DecimalMaskEdit;
            dataGrid1.DisplayLayout.Bands[0].Columns["ExtendedPrice"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["ExtendedPrice"].Format = Util.CurrencyMaskEdit;
            dataGrid1.DisplayLayout.Bands[0].Columns["ExtendedPrice"].CellAppearance.TextHAlign = HAlign.Right;
            //count col is just used as a counter per row in grid
            if (dataGrid1.DisplayLayout.Bands[0].Columns.Exists("RowCounter"))
                dataGrid1.DisplayLayout.Bands[0].Columns["RowCounter"].Header.Caption = Util._ControlText.GetLocalizedText("Count");
            else
                dataGrid1.DisplayLayout.Bands[0].Columns.Add("RowCounter", Util._ControlText.GetLocalizedText("Count"));
            // RowCounter is an unbound column, so its type is set explicitly to hold the per-row
            // count as text.
            dataGrid1.DisplayLayout.Bands[0].Columns["RowCounter"].DataType = typeof(System.String);
            dataGrid1.DisplayLayout.Bands[0].Columns["RowCounter"].Hidden = false;
            dataGrid1.DisplayLayout.Bands[0].Columns["RowCounter"].CellAppearance.TextHAlign = HAlign.Left;
            dataGrid1.DisplayLayout.Bands[0].Columns["RowCounter"].CellActivation = Activation.AllowEdit;
            //key mapping for new row when in enter edit mode
            Infragistics.Win.UltraWinGrid.GridKeyActionMapping NewKeyActionMapping = new Infragistics.Win.UltraWinGrid.GridKeyActionMapping((System.Windows.Forms.Keys.Return), Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, 0, Infragistics.Win.UltraWinGrid.UltraGridState.Row, 0, 0);
            // Enter leaves edit mode when a row is active instead of moving on, so the user stays
            // on the row being entered.
            int NewKeyActionMappingIndex = dataGrid1.KeyActionMappings.Add(NewKeyActionMapping);
            //////////////////////////////
            //End special field handling
            //Localize column headers and other things that are not in the layout but still need to be there, use existing = replace it
            Util.LocalizeGrid(dataGrid1);
            //load value lists
            dataGrid1.DisplayLayout.ValueLists.Clear();
            // Rebuilds the PartName list after the value lists are cleared just above.
            LoadPartsComboLaborRates();
            dataGrid1.DisplayLayout.Bands[0].Columns["PartName"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            dataGrid1.DisplayLayout.Bands[0].Columns["PartName"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            //tax for part
            dataGrid1.DisplayLayout.Bands[0].Columns["TaxRateName"].ValueList = null;
            ValueList vlTax = new ValueList();
            ValueListItem vliTaxNone = vlTax.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (GARRATO.GarroNex.BLL.TaxCodeList.TaxCodeListInfo vi in taxCodeList)
            {
                ValueListItem vli = vlTax.ValueListItems.Add(vi.ID, vi.Name);
                if (!vi.Active)
                    vli.Appearance.ForeColor = SystemColors.GrayText;
            }
            vlTax.SortStyle = ValueListSortStyle.Ascending;
            dataGrid1.DisplayLayout.Bands[0].Columns["TaxRateName"].ValueList = vlTax;
            dataGrid1.DisplayLayout.Bands[0].Columns["TaxRateName"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            dataGrid1.DisplayLayout.Bands[0].Columns["TaxRateName"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            //Unhandled columns
            Util.SetTextColumnsNullable(dataGrid1);
            //Add button to grid to remove content
            if (workorder.IsEditable)
                Util.GridAddDeleteButton(dataGrid1);
            else
                Util.GridRemoveDeleteButton(dataGrid1);
            m_partsLayoutCompleted = true;
        }

        private void _uSubItem_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            if (workorder.Closed == true || workorder.ServiceCompleted)
                return;
            //when a user clicks to add a new row, create a new part item, add it to the workorder item selected.... 
            GARRATO.GarroNex.BLL.WorkorderItemPart newPartItem = workorderItem.Parts.Add(workorderItem);
            //cancel new row
            e.Cancel = true;
            //set to users default part warehouse
            if (Util.CurrentUserDefaultPartWarehouseID != Guid.Empty)
            {
                // Assigns only when different, so a part already on the default warehouse is not
                // touched.
                if (newPartItem.PartWarehouseID != Util.CurrentUserDefaultPartWarehouseID)
                    newPartItem.PartWarehouseID = Util.CurrentUserDefaultPartWarehouseID;
            }
            m_ChangesMade = true;
        }
        private void PartChanged(object sender, System.EventArgs e)
        {
            m_ChangesMade = true;
        }
        private void CreateNewPart(object sender, System.EventArgs e)
        {
            GARRATO.GarroNex.BLL.Part item = GARRATO.GarroNex.BLL.Part.NewItem();
            PartInfoForm infoForm = new PartInfoForm();
            infoForm.PartToEdit = item;
            DialogResult res = infoForm.ShowDialog();
            // Lists are reloaded only when the dialog reports changes, so a cancelled dialog costs
            // no refetch. The dialog is disposed either way.
            if (infoForm.ChangesMade == true)
            {
                //load any changes to pickups
                LoadPartListLite();
                LoadPartsComboLaborRates();
            }
            infoForm.Dispose();
        }
        private void _cmbPartToAdd_TextChanged(object sender, System.EventArgs e)
        {
            // Every text change refetches all parts and rebuilds the PartName list.
            LoadPartListLite();
            LoadPartsComboLaborRates();
        }
        private void LoadPartListLite()
        {
            partList = PartPickList.GetAllParts();
        }
        /// <summary>
        /// Despite its name this builds the PartName dropdown from active parts, then adds back
        /// inactive parts already used on part rows, greyed out.
        /// </summary>
        private void LoadPartsComboLaborRates()
        {
            dataGrid1.DisplayLayout.Bands[0].Columns["PartName"].ValueList = null;
            ValueList vlParts = new ValueList();
            // The Guid.Empty entry allows a part row with no part selected.
            ValueListItem vliNoPart = vlParts.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo vi in partList)
            {
                // Inactive parts are not offered for new picks; ones in use are added back greyed
                // below.
                if (vi.Active != true)
                    continue;
                vlParts.ValueListItems.Add(vi.ID, vi.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
            }
            vlParts.SortStyle = ValueListSortStyle.Ascending;
            //iterate over items and add any part item id's that are not active anymore so they show in the list
            foreach (GARRATO.GarroNex.BLL.WorkorderItem wi in workorder.WorkorderItems)
            {
                foreach (GARRATO.GarroNex.BLL.WorkorderItemPart pi in wi.Parts)
                {
                    //if it doesnt exist in the list already...
                    if (vlParts.FindByDataValue(pi.PartID) != null)
                        continue;
                    //not there so it exists but is not active
                    ValueListItem vli = vlParts.ValueListItems.Add(pi.PartID, partList[pi.PartID].DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
                    vli.Appearance.ForeColor = SystemColors.GrayText;
                }
            }
            // Unlike the rate list, style and autocomplete for PartName are set by the caller, not
            // here.
            dataGrid1.DisplayLayout.Bands[0].Columns["PartName"].ValueList = vlParts;
        }
        #endregion
    }
}
