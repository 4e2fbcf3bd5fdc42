/*
 * Sets up the workorder form's parts grid and keeps its rows consistent while the user edits them.
 * PartsGrid_InitializeLayout completes only once, guarded by m_partsLayoutCompleted. It hides
 * every column, then shows the ones that suit the workorder and inventory settings, adds an
 * unbound UPC entry column, and attaches warehouse, part and tax code dropdowns built from
 * warehousecache, partcache and taxcodecache. New rows are created through
 * currentWorkorderItem.Parts rather than by the grid, and their warehouse is checked against
 * userValidWarehouseIDs. PartsGrid_CellChange acts on the edited column: it resets incomplete
 * rows, resolves scanned UPCs, fills price and discount for a chosen part, and forces serialized
 * parts to one unit before each stock check.
 */
using System;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace GarroNex
{
	/// <summary>
	/// Summary description for WorkorderForm.
	/// </summary>
	public partial class WorkorderForm : System.Windows.Forms.Form
	{
        #region child grid attachments

        #region UI Events
        #region Parts

        #region void PartsGrid_InitializeLayout( object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e )

        /// <summary>
        /// Builds the parts band layout once the band is bound. The order of steps matters: the
        /// saved layout is fetched first, then every column is hidden, and only the columns named
        /// below are shown again. A column that is not named here therefore stays hidden, whatever
        /// the saved layout said. The dropdowns are attached last, because RefreshPartListDropDown
        /// and the tax code list write into columns that must already exist.
        /// </summary>
        private void PartsGrid_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // The grid can raise this event before any columns are bound. Returning while the
            // column count is zero leaves m_partsLayoutCompleted false, so a later call with real
            // columns still runs the full setup.
            if (m_partsLayoutCompleted || gridParts.DisplayLayout.Bands[0].Columns.Count == 0) return;

            gridParts.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            gridParts.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;

            Util.GridPreLocalize(GarroNex.Util.A.L("824CEFE0FFFF2E49FFE7A37315D8167B18DCA92FFF96858D"), gridParts.DisplayLayout.Bands[0]);

            Util.LocalizeHelperSuckOutKeys(this.Name, gridParts);

            Util.FetchGridLayout(GarroNex.Util.A.L("4E717779"), "", gridParts);
            gridParts.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;

            //default all columns hidden
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn c in gridParts.DisplayLayout.Bands[0].Columns)
            {
                // Hiding everything here overrides any visibility restored by FetchGridLayout just
                // above. The explicit Hidden = false lines that follow are then the only way a
                // column becomes visible.
                c.Hidden = true;
            }

            // Only service workorders that use inventory show the warehouse column and the serial
            // column. The serial column is made an editable validating dropdown here, but it gets
            // no list at this point; each row's serial cell receives its own list in
            // PartsGrid_CellChange.
            if (Util.GlobalSettings.UseInventory && workorder.IsServiceWorkorder)
            {
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].Hidden = false;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Hidden = false;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Style = ColumnStyle.DropDownValidate;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].CellActivation = Activation.AllowEdit;
            }

            // The reserved column is shown only when the workorder has reserved parts. It is moved
            // to position 0 and is read-only. Its caption depends on FromQuoteID: a non-empty ID
            // picks one localized caption and Guid.Empty picks the other.
            if (workorder.HasReservedParts)
            {
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].Hidden = false;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].Header.VisiblePosition = 0;
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].Format = GarroNex.Util.A.L("26E8A50309BFFF50E7");
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].CellActivation = Activation.NoEdit;
                if (workorder.FromQuoteID != Guid.Empty)
                {
                    gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].Header.Caption = Util._ControlText.GetLocalizedText(GarroNex.Util.A.L("8482714017D6D4Af2BC66CD86CC9ECFC"));
                }
                else
                {
                    gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("600F57296C8A324ECBF7B5FB")].Header.Caption = Util._ControlText.GetLocalizedText(GarroNex.Util.A.L("F1C48469F9C33C1E2D3B6E3D44749D47"));
                }
            }
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5FEDA913E84265A52DB00A53")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5FEDA913E84265A52DB00A53")].MaxLength = 255;

            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("98796C0AE7B08F62BE8CD6CE")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Format = GarroNex.Util.A.L("26E8A50309BFFF50E7");

            // This column is revealed only for service workorders, independent of the inventory
            // setting.
            if (workorder.IsServiceWorkorder)
            {
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("67EED9E5419E4764D1C53A0F")].Hidden = false;
            }


            // The price and discount columns get their own formats and right alignment. These are
            // the same two cells that PartsGrid_CellChange zeroes for incomplete rows and fills
            // from partcache and the resolved contract.
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].Format = GarroNex.Util.A.L("240C10F6310788C75FD7E7498F77");
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("7E7CE022D46A86B7C9AC13E3")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("7E7CE022D46A86B7C9AC13E3")].Format = GarroNex.Util.A.L("ADB117A01F8F30382E");
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("7E7CE022D46A86B7C9AC13E3")].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

            //unbound column for entering a part by its UPC
            if (gridParts.DisplayLayout.Bands[0].Columns.Exists(GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")))
            {
                gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].Header.Caption = Util._ControlText.GetLocalizedText(GarroNex.Util.A.L("D7224B33BA1C4E84030F72AF"));
            }
            else
            {
                // The UPC column may already exist on a later layout pass. The Exists check above
                // means the column is added only when absent and is otherwise just recaptioned, so
                // the key is never added twice.
                Infragistics.Win.UltraWinGrid.UltraGridColumn parentcolumn = gridParts.DisplayLayout.Bands[0].Columns.Add(GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A"), Util._ControlText.GetLocalizedText(GarroNex.Util.A.L("D7224B33BA1C4E84030F72AF")));
            }
            // The column is unbound, so it is typed as string explicitly. PartsGrid_CellChange
            // compares its value's ToString() against each part's UPC.
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].DataType = typeof(string);
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].Hidden = false;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].CellActivation = Activation.AllowEdit;
            //make it so that ENTER will work on barcode entry
            GridKeyActionMapping action = new GridKeyActionMapping(Keys.Enter, UltraGridAction.EnterEditMode, 0, UltraGridState.Row, 0, 0);
            // The mapping makes Enter put a row into edit mode, so a scanner that ends with Enter
            // keeps the user typing in the grid. It is added only on the single completed layout
            // pass, because later calls return at the guard.
            gridParts.KeyActionMappings.Add(action);

            Util.LocalizeGrid(gridParts);

            // Clearing the grid's value lists first lets the warehouse list be added under its key
            // without clashing with a list left from earlier.
            gridParts.DisplayLayout.ValueLists.Clear();
            //296m:part warehouse dropdown
            Infragistics.Win.ValueList valueList_PartWarehouse = gridParts.DisplayLayout.ValueLists.Add(GarroNex.Util.A.L("1F4078A3289EA70D87632D53"));
            // The Guid.Empty entry gives rows with no warehouse a displayable choice. It matches
            // the empty value that PartsGrid_BeforeRowInsert assigns when a warehouse is not
            // allowed.
            Infragistics.Win.ValueListItem vliPartWarehouseNothing = valueList_PartWarehouse.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);

            // Inactive warehouses are still listed but greyed out, so rows that already reference
            // one keep showing its name. No sort style is set, so entries stay in warehousecache
            // order after the empty entry.
            foreach (PartWarehousePickList.PartWarehousePickListInfo pwp in warehousecache)
            {
                if (pwp.Active)
                {
                    Infragistics.Win.ValueListItem vli = valueList_PartWarehouse.ValueListItems.Add(pwp.ID, pwp.Name);
                }
                else
                {
                    //495a: inactive warehouses should grayed out
                    Infragistics.Win.ValueListItem vli = valueList_PartWarehouse.ValueListItems.Add(pwp.ID, pwp.Name);
                    vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                }
            }
            // Only the warehouse column is bound to this list. The DropDownValidate style
            // restricts entries to its items, and SuggestAppend completes typed text from them.
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].ValueList = gridParts.DisplayLayout.ValueLists[GarroNex.Util.A.L("1F4078A3289EA70D87632D53")];
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].Style = ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            // part list drop down
            RefreshPartListDropDown();

            // RefreshPartListDropDown has just attached the part list. Only the edit style and
            // autocomplete are set here, so this code does not need to change when the list is
            // rebuilt.
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Style = ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("98796C0AE7B08F62BE8CD6CE")].ValueList = null;


            //tax code dropdown
            Infragistics.Win.ValueList valueList_TaxCode = new Infragistics.Win.ValueList();
            // Unlike the part list, every tax code is added, active or not, with inactive ones
            // greyed. A Guid.Empty entry is included for rows without a tax code.
            Infragistics.Win.ValueListItem vliNothing = valueList_TaxCode.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
            foreach (TaxCodeList.TaxCodeListInfo tcli in taxcodecache)
            {
                Infragistics.Win.ValueListItem vli = valueList_TaxCode.ValueListItems.Add(tcli.ID, tcli.Name);
                if (!tcli.Active)
                {
                    //495a: inactive tax code should grayed out
                    vli.Appearance.ForeColor = SystemColors.GrayText;
                }
            }
            // The tax list is sorted ascending after filling it. The warehouse list above is left
            // in cache order.
            valueList_TaxCode.SortStyle = ValueListSortStyle.Ascending;

            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("98796C0AE7B08F62BE8CD6CE")].ValueList = valueList_TaxCode;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("98796C0AE7B08F62BE8CD6CE")].Style = ColumnStyle.DropDownValidate;
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("98796C0AE7B08F62BE8CD6CE")].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            Util.SetTextColumnsNullable(gridParts);

            // SetAccessOnGrid takes negated flags here: the first argument is true when workorder
            // parts are not editable, the third when they are not deletable.
            Util.SetAccessOnGrid(!workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemPart), gridParts, !workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemPart));

            // The flag is set only after every step has finished, so the guard at the top stops
            // all later calls from rebuilding the layout.
            m_partsLayoutCompleted = true;
        }

        #endregion
        #region void PartsGrid_BeforeRowInsert( object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e )

        /// <summary>
        /// Creates the new part row in the business collection instead of letting the grid insert
        /// one. On a closed or service-completed workorder it returns before anything is added and
        /// leaves e.Cancel as it was.
        /// </summary>
        private void PartsGrid_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
        {
            if (workorder.Closed || workorder.ServiceCompleted)
            {
                return;
            }
            // Parts.Add creates the part with the business object's defaults. Cancelling the
            // grid's own insert leaves this added part as the new row.
            WorkorderItemPart woip = currentWorkorderItem.Parts.Add(currentWorkorderItem);
            e.Cancel = true;
            //Default to user pref warehouse part usage if set and user has access
            if (Util.CurrentUserDefaultPartWarehouseID != System.Guid.Empty && woip.PartWarehouseID != Util.CurrentUserDefaultPartWarehouseID)
            {
                // The user's default warehouse replaces the part's default only when the user has
                // one set, that is, when it is not Guid.Empty.
                woip.PartWarehouseID = Util.CurrentUserDefaultPartWarehouseID;
            }
            //make sure we haven't got a 0000 or a invalid warehouse ID
            if (!userValidWarehouseIDs.Contains(woip.PartWarehouseID))
            {
                // A warehouse outside userValidWarehouseIDs is cleared to Guid.Empty. For example,
                // a default warehouse the user cannot use ends up empty, and the row shows the
                // no-selection entry of the warehouse dropdown.
                woip.PartWarehouseID = System.Guid.Empty;
            }
            // Sets ccm, the same flag MarkPartsChanged sets.
            ccm = true;
        }
        #endregion

        #region MarkPartsChanged( object sender, System.EventArgs e )

        /// <summary>
        /// Handler that only sets ccm. It is shared by whatever grid events are wired to it.
        /// </summary>
        private void MarkPartsChanged(object sender, System.EventArgs e)
        {
            ccm = true;
        }
        #endregion
        private void NewPart_Click(object sender, System.EventArgs e)
        {
            // Creates a part and edits it in PartInfoForm as a modal dialog. The part cache and
            // the part dropdown are reloaded only if the dialog reports changes.
            Part p = Part.NewItem();
            PartInfoForm pif = new PartInfoForm();
            pif.PartToEdit = p;
            pif.ShowDialog();
            if (pif.ChangesMade)
            {
                RefreshPartList();
                RefreshPartListDropDown();
            }
            // A form shown with ShowDialog is not disposed when it closes, so it is disposed
            // explicitly after its ChangesMade result has been read.
            pif.Dispose();
        }
        #region RefreshParts_Click( object sender, System.EventArgs e )
        private void RefreshParts_Click(object sender, System.EventArgs e)
        {
            // The cache is reloaded before the dropdown is rebuilt, because
            // RefreshPartListDropDown reads partcache.
            RefreshPartList();
            RefreshPartListDropDown();
        }
        #endregion

        #region RefreshPartList()

        /// <summary>
        /// Replaces partcache with a fresh full part list and sets m_partListRefreshed. It does not
        /// touch the grid; callers rebuild the dropdown afterwards.
        /// </summary>
        private void RefreshPartList()
        {
            m_partListRefreshed = true;
            partcache = PartPickList.GetAllParts();
        }
        #endregion

        #region RefreshPartListDropDown()

        /// <summary>
        /// Rebuilds the part dropdown from partcache. The column is detached from its old list
        /// first, and the new list is attached only once it is complete.
        /// </summary>
        private void RefreshPartListDropDown()
        {
            //Populate part list dropdown
            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].ValueList = null;
            Infragistics.Win.ValueList valueList3 = new Infragistics.Win.ValueList();
            Infragistics.Win.ValueListItem vliPartNothing = valueList3.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
            // Sorting is switched off while items are added and switched to ascending after the
            // loop. The list is sorted once, not kept in order on every add.
            valueList3.SortStyle = ValueListSortStyle.None;
            // Only active parts are offered for new choices.
            foreach (PartPickList.PartPickListInfo ppli in partcache)
            {
                if (ppli.Active)
                {
                    Infragistics.Win.ValueListItem vli = valueList3.ValueListItems.Add(ppli.ID, ppli.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
                }
            }
            valueList3.SortStyle = ValueListSortStyle.Ascending;

            //Might need to add some extras in in case a part in this service was set active=false after the service was created and thus is missing in the list
            foreach (WorkorderItem woi in workorder.WorkorderItems)
            {
                // Parts already used on any item of this workorder must still show a name even if
                // they are now inactive. Any such part missing from the list is added from
                // partcache and greyed. A row with no part has PartID Guid.Empty, which
                // FindByDataValue matches to the no-selection entry, so nothing is added for it.
                foreach (WorkorderItemPart woip in woi.Parts)
                {
                    if (valueList3.FindByDataValue(woip.PartID) == null)
                    {
                        Infragistics.Win.ValueListItem vli = valueList3.ValueListItems.Add(woip.PartID, partcache[woip.PartID].DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
                        vli.Appearance.ForeColor = SystemColors.GrayText;
                    }
                }
            }

            gridParts.DisplayLayout.Bands[0].Columns[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].ValueList = valueList3;
        }
        #endregion

        #region void PartsGrid_CellChange( object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e )

        private void PartsGrid_CellChange(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // The warehouse and part checks run on every cell change, before the column-specific
            // branches. A row counts as having a part when the part cell is not Guid.Empty or the
            // UPC cell holds any value.
            bool hasWarehouse = ((Guid)(e.Cell.Row.Cells[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].Value) != Guid.Empty);
            bool hasPart = ((Guid)(e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value) != Guid.Empty) || (e.Cell.Row.Cells[GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A")].Value != null);

            //Reset the row's values if there is no warehouse or no part
            if (!hasWarehouse || !hasPart)
            {
                // CellChange is disabled while the row is cleared, so these writes cannot re-enter
                // this handler. It is re-enabled before returning. For example, picking a part
                // while the warehouse is still empty zeroes price, discount and quantity, and
                // empties and hides the serial cell.
                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellChange, false);
                e.Cell.Row.Cells[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].Value = new decimal(0);
                e.Cell.Row.Cells[GarroNex.Util.A.L("7E7CE022D46A86B7C9AC13E3")].Value = new decimal(0);
                e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(0);
                e.Cell.Row.Cells[GarroNex.Util.A.L("5FEDA913E84265A52DB00A53")].Value = string.Empty;
                e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].ValueList = null;
                e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Value = System.Guid.Empty;
                e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Hidden = true;
                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellChange, true);
                return;
            }

            // The UPC column branch always returns at its end, so a scan never reaches the part,
            // serial, warehouse or quantity logic below.
            if (GarroNex.Util.A.L("D830B8771FDE5D8E09CA158A") == e.Cell.Column.Key)
            {
                if (e.Cell.Value != null)
                {
                    //part was entered from scanner or typed into cell by hand by user
                    //scan for it by UPC and if found, fill in cells
                    bool foundItem = false;
                    // The first part in partcache whose UPC equals the cell text wins, and the
                    // loop stops there. Parts later in the cache with the same UPC are ignored.
                    foreach (PartPickList.PartPickListInfo ppli in partcache)
                    {
                        if (ppli.UPC == e.Cell.Value.ToString())
                        {
                            foundItem = true;
                            // On the add row, the whole row is filled in with CellChange disabled:
                            // the part, a quantity of 1 and the part's retail price. The serial
                            // cell and the stock check follow. On an existing row only the part
                            // cell is changed.
                            if (e.Cell.Row.IsAddRow)
                            {
                                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellChange, false);
                                e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value = ppli.ID;
                                e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(1.0);
                                e.Cell.Row.Cells[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].Value = ppli.Retail;
                                //Serial number dropdown if service
                                if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory && ppli.TrackSerialNumber)
                                {
                                    e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Hidden = false;
                                    //make the dropdown valuelist with this part's serial numbers in this warehouse
                                    Infragistics.Win.ValueList vl = new Infragistics.Win.ValueList();
                                    // Serial numbers are listed for this part in the row's current
                                    // warehouse. That is why a warehouse change later rebuilds the
                                    // serial cell.
                                    PartSerialPickList psl = PartSerialPickList.GetList(ppli.ID, (Guid)(e.Cell.Row.Cells[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].Value));
                                    foreach (PartSerialPickList.PartSerialPickListInfo pslpli in psl)
                                    {
                                        vl.ValueListItems.Add(pslpli.ID, pslpli.SerialNumber);
                                    }
                                    vl.SortStyle = ValueListSortStyle.Ascending;
                                    e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].ValueList = vl;
                                }
                                else
                                {
                                    e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Hidden = true;
                                }

                                if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory)
                                {
                                    //offer to request the part if there is none on hand
                                    try
                                    {
                                        // With no stock on hand, ShowOverCommitmentWarning is
                                        // asked about 0 versus 1 unit. If it returns true, one
                                        // unit is moved to a request using the row's ID cell and
                                        // the request grid is refreshed. Otherwise the quantity is
                                        // set to 0.
                                        if (PartByWarehouseInventoryValuesFetcher.GetItem(ppli.ID, (Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("5D83518C2726899DC75194D7")].Value).QuantityOnHand < 1)
                                        {
                                            if (ShowOverCommitmentWarning(new decimal(0), new decimal(1)))
                                            {
                                                currentWorkorderItem.MovePartToRequest((Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("F0F5E881E77C03CA4041B046")].Value, 1);
                                                ShowHidePartRequestGrid();
                                            }
                                            else
                                            {
                                                e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(0.0);
                                            }
                                        }
                                    }
                                    catch
                                    {
                                        // A failure to fetch the stock values leads to the same
                                        // prompt and outcome as an empty stock level.
                                        if (ShowOverCommitmentWarning(new decimal(0), new decimal(1)))
                                        {
                                            currentWorkorderItem.MovePartToRequest((Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("F0F5E881E77C03CA4041B046")].Value, 1);
                                            ShowHidePartRequestGrid();
                                        }
                                        else
                                        {
                                            e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(0.0);
                                        }
                                    }
                                }
                                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellChange, true);
                                // CellChange is re-enabled before ccl is set, so later user edits
                                // on this row are handled normally.
                                ccl = true;
                            }
                            else
                            {
                                e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value = ppli.ID;
                            }
                            break;
                        }
                    }

                    if (!foundItem)
                    {
                        // Shown when no part in partcache carries the entered UPC. The row keeps
                        // the text as entered.
                        System.Windows.Forms.DialogResult dlgResult = MessageBox.Show(Util._ControlText.GetLocalizedText(GarroNex.Util.A.L("DA89010D1640F31FB85028FAA41078FB"))); //Messagebox text could not locate part in database with this UPC
                    }
                }
                return;
            }


            //============================================
            //part selected dependancy
            if (GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0") == e.Cell.Column.Key)
            {
                // Choosing a part on a row whose quantity is 0 makes it 1. A quantity the user has
                // already entered is kept.
                if ((decimal)e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value == new decimal(0.0))
                {
                    e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(1.0);
                }
                // The part discount is filled only when the workorder resolves to a contract.
                // Otherwise the discount cell keeps its current value.
                Contract contractDefault = workorder.ContractResolved();
                if (contractDefault != null)
                {
                    e.Cell.Row.Cells[GarroNex.Util.A.L("7E7CE022D46A86B7C9AC13E3")].Value = workorder.ContractResolved().DiscountParts;
                }
                // The price comes from partcache, indexed by the chosen part ID. The cache has to
                // contain that part, which holds for every entry the part dropdown offers.
                e.Cell.Row.Cells[GarroNex.Util.A.L("B14C42C644E31DE53785112F")].Value = partcache[(Guid)e.Cell.Value].Retail;

                //Set computed cells appropriately
                _gridPart_InitializeRow_SerialNumberCell(e.Cell.Row);

                // The stock check receives the quantity after the 0-to-1 default above, so a new
                // row is checked for one unit.
                decimal qty = ((decimal)e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value);
                _gridPart_BeforeCellDeactivateQOHTest_for_services(e, qty);
            }
            if (Util.GlobalSettings.UseInventory)
            {
                if (GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41") == e.Cell.Column.Key)
                {
                    // Copies the serial cell's display text, which is the serial number rather
                    // than its ID, into the text column limited to 255 characters.
                    e.Cell.Row.Cells[GarroNex.Util.A.L("5FEDA913E84265A52DB00A53")].Value = e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].Text;
                }
            }

            //warehouse changed on a row with a part selected
            if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory)
            {
                // A warehouse change on a row that already has a part rebuilds the serial list for
                // the new warehouse and rechecks stock there. It then returns, so the quantity
                // branch below does not run as well.
                if (GarroNex.Util.A.L("5D83518C2726899DC75194D7") == e.Cell.Column.Key && (Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value != Guid.Empty)
                {
                    _gridPart_InitializeRow_SerialNumberCell(e.Cell.Row);
                    decimal qty = ((decimal)e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value);
                    _gridPart_BeforeCellDeactivateQOHTest_for_services(e, qty);
                    return;
                }
            }

            //If it's a service and using inventory then enforce serialization
            if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory)
            {
                if (GarroNex.Util.A.L("F702F1BA89317635BF23BD59") == e.Cell.Column.Key)
                {
                    if ((Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value != Guid.Empty)
                    {
                        decimal qty = (decimal)e.Cell.Value;
                        // A quantity of 0 skips both serial enforcement and the stock check.
                        if (qty == 0)
                        {
                            return;
                        }
                        if (partcache[(Guid)e.Cell.Row.Cells[GarroNex.Util.A.L("5F10A3CC8E2EA7500FE2F2F0")].Value].TrackSerialNumber)
                        {
                            // Serialized parts are forced to a quantity of exactly one per row.
                            // For example, entering 3 resets the cell to 1 and totals use 1. The 1
                            // is written with AfterCellUpdate off, so the write does not re-enter
                            // this handler and stock is checked once.
                            if (qty != new decimal(1))
                            {
                                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, false);
                                e.Cell.Row.Cells[GarroNex.Util.A.L("F702F1BA89317635BF23BD59")].Value = new decimal(1.0);
                                gridParts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, true);
                                qty = 1;
                            }

                            // The serial list is built here only when the cell has none yet. An
                            // existing list for the row is kept.
                            if (e.Cell.Row.Cells[GarroNex.Util.A.L("5F9A7EDE7EFCA499F7C78F41")].ValueList == null)
                            {
                                _gridPart_InitializeRow_SerialNumberCell(e.Cell.Row);
                            }
                        }
                        // Every nonzero quantity change on a row with a part is stock-checked,
                        // serialized or not. For serialized parts the quantity passed is the
                        // corrected value of 1.
                        _gridPart_BeforeCellDeactivateQOHTest_for_services(e, qty);
                    }
                }
            }
        }
        #endregion
        #endregion
        #endregion
        #endregion
    }
}
