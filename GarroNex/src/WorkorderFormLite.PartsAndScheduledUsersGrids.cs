/*
 * Handles the events of the parts grid (dataGrid1) and the scheduled users grid (dataGrid2) on the
 * work order form. For parts, gridParts_AfterCellUpdate reacts to the changed cell by filling in
 * the part, price and serial list. When inventory is used on a service work order, it compares the
 * quantity with the warehouse stock and, through ConfirmPartRequest, may move the shortfall to a
 * part request and call FillGridDock. Writes that must not re-enter that handler are made with its
 * event switched off. The scheduled users layout is built once, with drop-down lists that also
 * keep values already used on the work order.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    public partial class WorkorderFormLite : Form
    {
        #region Parts grid

        /// <summary>
        /// Runs after a parts cell is committed and picks a branch by the key of the changed
        /// column. Some branches return; the others fall through to later checks whose column tests
        /// then fail. A cell written here with the event enabled re-enters this method for the
        /// written column, and the branches rely on that.
        /// </summary>
        private void gridParts_AfterCellUpdate(object sender, CellEventArgs e)
        {
            UltraGridRow row = e.Cell.Row;

            //Part entered by UPC
            if (global::A.W.A(36358) == e.Cell.Column.Key)
            {
                // A cleared cell ends handling with no lookup and no message.
                if (e.Cell.Value == null)
                    return;

                // Scans partList for a part whose UPC equals the entered text. The loop breaks on
                // the first match, so a duplicated UPC resolves to the earlier part in the list.
                bool found = false;
                foreach (PartPickList.PartPickListInfo part in partList)
                {
                    if (part.UPC != e.Cell.Value.ToString())
                        continue;

                    found = true;
                    // On the new-record row the event is off while the row is filled, so setting
                    // the part cell does not run the part-selected branch. This branch therefore
                    // sets quantity 1, the retail price and the serial list itself.
                    if (row.IsAddRow)
                    {
                        // Stays off until the matching re-enable at the end of this block, so
                        // every write in between is silent, including setting quantity to zero
                        // when a request is declined.
                        dataGrid1.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, false);
                        row.Cells[global::A.W.A(37987)].Value = part.ID;
                        row.Cells[global::A.W.A(38027)].Value = 1.0m;
                        row.Cells[global::A.W.A(38044)].Value = part.Retail;

                        // Serials are offered only on a service work order that uses inventory and
                        // for a part that tracks serials; otherwise the serial cell is hidden. The
                        // list comes from PartSerialPickList for this part and the row's warehouse
                        // cell.
                        if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory && part.TrackSerialNumber)
                        {
                            row.Cells[global::A.W.A(37939)].Hidden = false;
                            ValueList serials = new ValueList();
                            PartSerialPickList serialList = PartSerialPickList.GetList(part.ID, (Guid)row.Cells[global::A.W.A(37908)].Value);
                            foreach (PartSerialPickList.PartSerialPickListInfo serial in serialList)
                            {
                                serials.ValueListItems.Add(serial.ID, serial.SerialNumber);
                            }
                            serials.SortStyle = ValueListSortStyle.Ascending;
                            row.Cells[global::A.W.A(37939)].ValueList = serials;
                        }
                        else
                        {
                            row.Cells[global::A.W.A(37939)].Hidden = true;
                        }

                        //Check stock on hand
                        if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory)
                        {
                            try
                            {
                                if (PartByWarehouseInventoryValuesFetcher.GetItem(part.ID, (Guid)row.Cells[global::A.W.A(37908)].Value).QuantityOnHand < 1m)
                                {
                                    if (ConfirmPartRequest(0m, 1m))
                                    {
                                        // Passes the row's identifying cell value and the 1 unit
                                        // short to MovePartToRequest, then calls FillGridDock.
                                        workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, 1m);
                                        FillGridDock();
                                    }
                                    else
                                    {
                                        // Declining keeps the part on the row with quantity 0
                                        // instead of requesting it.
                                        row.Cells[global::A.W.A(38027)].Value = 0.0m;
                                    }
                                }
                            }
                            catch
                            {
                                // Any exception from the stock lookup is handled as if nothing
                                // were on hand, so it leads to the same prompt for 1 unit.
                                if (ConfirmPartRequest(0m, 1m))
                                {
                                    workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, 1m);
                                    FillGridDock();
                                }
                                else
                                {
                                    row.Cells[global::A.W.A(38027)].Value = 0.0m;
                                }
                            }
                        }

                        dataGrid1.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, true);
                        // Set only here, after a new row has been filled from a UPC match.
                        m_partAddedByBarcode = true;
                    }
                    else
                    {
                        // On an existing row only the part cell is written, with the event
                        // enabled. That write re-enters this method, and the part-selected branch
                        // then sets quantity, price and serials.
                        row.Cells[global::A.W.A(37987)].Value = part.ID;
                    }
                    break;
                }

                // No part matched the entered UPC, so a localized message is shown and the entered
                // value stays in the cell.
                if (!found)
                    MessageBox.Show(Util._ControlText.GetLocalizedText(global::A.W.A(38087)));
                return;
            }

            //Part selected
            if (global::A.W.A(37987) == e.Cell.Column.Key)
            {
                // A zero quantity becomes 1. This write re-enters the method through the quantity
                // branch, which checks stock for 1 unit when inventory applies.
                if ((decimal)row.Cells[global::A.W.A(38027)].Value == 0m)
                    row.Cells[global::A.W.A(38027)].Value = 1.0m;

                // When the work order resolves to a contract, its DiscountParts value is copied to
                // the row.
                if (workorder.ContractResolved() != null)
                    row.Cells[global::A.W.A(38176)].Value = workorder.ContractResolved().DiscountParts;

                // The previous serial list and choice are cleared before the new part's values are
                // set, so changing the part does not keep a serial that belongs to the old part.
                row.Cells[global::A.W.A(37939)].ValueList = null;
                row.Cells[global::A.W.A(37939)].Value = Guid.Empty;
                row.Cells[global::A.W.A(37939)].Hidden = true;
                // partList is indexed by the newly chosen part ID to read its Retail price.
                row.Cells[global::A.W.A(38044)].Value = partList[(Guid)e.Cell.Value].Retail;

                // Builds the serial list for a tracked part in the row's warehouse, then returns
                // so no later branch runs for this change.
                if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory && partList[(Guid)e.Cell.Value].TrackSerialNumber)
                {
                    row.Cells[global::A.W.A(37939)].Hidden = false;
                    ValueList serials = new ValueList();
                    PartSerialPickList serialList = PartSerialPickList.GetList((Guid)e.Cell.Value, (Guid)row.Cells[global::A.W.A(37908)].Value);
                    foreach (PartSerialPickList.PartSerialPickListInfo serial in serialList)
                    {
                        //Skip serial numbers already used elsewhere on this work order
                        if (workorder.HasSerialNumberSelected(serial.ID))
                            continue;
                        serials.ValueListItems.Add(serial.ID, serial.SerialNumber);
                    }
                    serials.SortStyle = ValueListSortStyle.Ascending;
                    row.Cells[global::A.W.A(37939)].ValueList = serials;
                    // Makes the cell an editable validating drop-down with suggest-append
                    // completion, so entered text has to match a listed serial.
                    row.Cells[global::A.W.A(37939)].Activation = Activation.AllowEdit;
                    row.Cells[global::A.W.A(37939)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
                    row.Cells[global::A.W.A(37939)].Column.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
                    return;
                }
            }

            //Serial number selected
            if (Util.GlobalSettings.UseInventory && global::A.W.A(37939) == e.Cell.Column.Key)
            {
                // Copies the chosen serial's display text into a separate cell, so the row keeps
                // the readable serial number next to the serial ID held in the list cell.
                row.Cells[global::A.W.A(37964)].Value = row.Cells[global::A.W.A(37939)].Text;
            }

            //Warehouse changed
            if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory
                && global::A.W.A(37908) == e.Cell.Column.Key
                && (Guid)row.Cells[global::A.W.A(37987)].Value != Guid.Empty)
            {
                // Checks stock for the row's full quantity in the newly chosen warehouse. For
                // example, quantity 5 with 2 on hand prompts for a shortfall of 3 and, if
                // accepted, moves 3 to a request; with 5 or more on hand nothing happens.
                decimal quantity = (decimal)row.Cells[global::A.W.A(38027)].Value;
                try
                {
                    decimal onHand = PartByWarehouseInventoryValuesFetcher.GetItem((Guid)row.Cells[global::A.W.A(37987)].Value, (Guid)row.Cells[global::A.W.A(37908)].Value).QuantityOnHand;
                    if (onHand < quantity)
                    {
                        if (ConfirmPartRequest(onHand, quantity))
                        {
                            workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, quantity - onHand);
                            FillGridDock();
                        }
                        else
                        {
                            // Declining sets quantity 0. That write re-enters the method in the
                            // quantity branch, which returns at once on 0, so no second prompt
                            // appears.
                            row.Cells[global::A.W.A(38027)].Value = 0.0m;
                        }
                    }
                }
                catch
                {
                    // A failed lookup counts as 0 on hand, so the whole quantity is offered for
                    // request.
                    if (ConfirmPartRequest(0m, quantity))
                    {
                        workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, quantity);
                        FillGridDock();
                    }
                    else
                    {
                        row.Cells[global::A.W.A(38027)].Value = 0.0m;
                    }
                }
                // Returns so the quantity branch below does not check stock again for the same
                // change.
                return;
            }

            //Quantity changed
            if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory
                && global::A.W.A(38027) == e.Cell.Column.Key
                && (Guid)row.Cells[global::A.W.A(37987)].Value != Guid.Empty)
            {
                // A quantity of 0 needs no stock and is also the value written after a declined
                // request, so returning here prevents a repeated prompt.
                decimal quantity = (decimal)e.Cell.Value;
                if (quantity == 0m)
                    return;

                //Serialized parts are always one per row
                if (partList[(Guid)row.Cells[global::A.W.A(37987)].Value].TrackSerialNumber && quantity != 1m)
                {
                    // 1 is written with the event switched off, so the write does not re-enter
                    // this handler and the stock check below runs once, for quantity 1.
                    dataGrid1.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, false);
                    row.Cells[global::A.W.A(38027)].Value = 1.0m;
                    dataGrid1.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, true);
                    quantity = 1m;
                }

                // For example, raising quantity to 4 with 4 on hand passes silently. With 1 on
                // hand, the prompt shows 1 on hand and 3 short, and accepting moves 3 to a
                // request.
                try
                {
                    decimal onHand = PartByWarehouseInventoryValuesFetcher.GetItem((Guid)row.Cells[global::A.W.A(37987)].Value, (Guid)row.Cells[global::A.W.A(37908)].Value).QuantityOnHand;
                    if (onHand < quantity)
                    {
                        if (ConfirmPartRequest(onHand, quantity))
                        {
                            workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, quantity - onHand);
                            FillGridDock();
                        }
                        else
                        {
                            row.Cells[global::A.W.A(38027)].Value = 0.0m;
                        }
                    }
                }
                catch
                {
                    // Treats a failed lookup as no stock and offers the whole quantity.
                    if (ConfirmPartRequest(0m, quantity))
                    {
                        workorderItem.MovePartToRequest((Guid)row.Cells[global::A.W.A(9769)].Value, quantity);
                        FillGridDock();
                    }
                    else
                    {
                        // The event is enabled here, so this write re-enters the method and stops
                        // at the zero check.
                        row.Cells[global::A.W.A(38027)].Value = 0.0m;
                    }
                }
            }
        }

        /// <summary>
        /// Asks the user whether the quantity not in stock should be moved to a part request
        /// </summary>
        private bool ConfirmPartRequest(decimal quantityOnHand, decimal quantityRequired)
        {
            // For example, 2 on hand and 5 required give a shortfall of 3, and both numbers fill
            // the localized message. After a failed lookup, callers pass 0 on hand, so the
            // shortfall equals the full quantity.
            decimal shortfall = quantityRequired - quantityOnHand;
            // The No button is the default, so pressing Enter declines the request.
            DialogResult result = MessageBox.Show(
                string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(38193)), quantityOnHand, shortfall),
                "", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);
            return result == DialogResult.Yes;
        }

        private void gridParts_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            Util.GridShowBrokenRulesErrorIcons(e);
            // Read before the activation check and unboxed as a Guid, so the serial cell must hold
            // a Guid for every row.
            Guid serialID = (Guid)e.Row.Cells[global::A.W.A(37939)].Value;

            // Rows whose activation is not AllowEdit are left untouched, so the rules below apply
            // only to rows that are currently editable.
            if (e.Row.Activation != Activation.AllowEdit)
                return;

            // A true value in this boolean cell makes the row read-only and grey. A set serial
            // gets a one-item list holding only its name from NameFetcher, so the cell shows the
            // name without loading the part's full serial list.
            if ((bool)e.Row.Cells[global::A.W.A(36215)].Value)
            {
                e.Row.Activation = Activation.ActivateOnly;
                e.Row.Appearance.ForeColor = SystemColors.GrayText;
                if (serialID != Guid.Empty)
                {
                    NameFetcher name = NameFetcher.GetItem(global::A.W.A(38292), global::A.W.A(38313), serialID);
                    ValueList serials = new ValueList();
                    serials.ValueListItems.Add(serialID, name.RecordName);
                    e.Row.Cells[global::A.W.A(37939)].ValueList = serials;
                    return;
                }
                e.Row.Cells[global::A.W.A(37939)].Hidden = true;
                return;
            }

            // Otherwise the row stays editable with normal text colour.
            e.Row.Activation = Activation.AllowEdit;
            e.Row.Appearance.ForeColor = SystemColors.ControlText;

            // An editable row that has a serial but no list yet gets the full list for its part
            // and warehouse. The null ValueList test prevents rebuilding on later initializations.
            if (serialID != Guid.Empty && e.Row.Cells[global::A.W.A(37939)].ValueList == null)
            {
                e.Row.Cells[global::A.W.A(37939)].Hidden = false;
                ValueList serials = new ValueList();
                PartSerialPickList serialList = PartSerialPickList.GetList((Guid)e.Row.Cells[global::A.W.A(37987)].Value, (Guid)e.Row.Cells[global::A.W.A(37908)].Value);
                foreach (PartSerialPickList.PartSerialPickListInfo serial in serialList)
                {
                    serials.ValueListItems.Add(serial.ID, serial.SerialNumber);
                }
                serials.SortStyle = ValueListSortStyle.Ascending;
                e.Row.Cells[global::A.W.A(37939)].ValueList = serials;
                e.Row.Cells[global::A.W.A(37939)].Activation = Activation.AllowEdit;
                e.Row.Cells[global::A.W.A(37939)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
                e.Row.Cells[global::A.W.A(37939)].Column.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
                return;
            }

            // A row with no serial and no list has its serial cell cleared and hidden. A row that
            // already has a list is left as it is.
            if (serialID == Guid.Empty && e.Row.Cells[global::A.W.A(37939)].ValueList == null)
            {
                e.Row.Cells[global::A.W.A(37939)].ValueList = null;
                e.Row.Cells[global::A.W.A(37939)].Value = Guid.Empty;
                e.Row.Cells[global::A.W.A(37939)].Hidden = true;
            }
        }

        private void gridParts_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            // Shows the broken-rule tooltip for whichever grid element the mouse enters.
            Util.GridShowBrokenRulesToolTip(e, toolTip);
        }

        private void gridParts_ClickCellButton(object sender, CellEventArgs e)
        {
            // Only the column with this key acts on a button click. It deletes the grid's active
            // row rather than e.Cell.Row.
            if (e.Cell.Column.Key == global::A.W.A(37621))
            {
                dataGrid1.DisplayLayout.ActiveRow.Delete();
            }
        }

        #endregion Parts grid

        #region Scheduled users grid

        private void gridScheduledUsers_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // m_scheduledUsersLayoutCompleted limits setup to one run. Setup also waits until the
            // band has columns, because the column lookups by key below need them.
            if (m_scheduledUsersLayoutCompleted)
                return;
            if (dataGrid2.DisplayLayout.Bands[0].Columns.Count == 0)
                return;

            // Localization and the saved layout are applied first. Then every column is hidden
            // with sorting disabled, and only the listed columns are shown again, so a saved
            // layout cannot reveal other columns.
            Util.GridPreLocalize(global::A.W.A(38338), dataGrid2.DisplayLayout.Bands[0]);
            Util.LocalizeHelperSuckOutKeys(this.Name, dataGrid2);
            Util.FetchGridLayout(global::A.W.A(35478), "", dataGrid2);

            foreach (UltraGridColumn column in dataGrid2.DisplayLayout.Bands[0].Columns)
            {
                column.Hidden = true;
                column.SortIndicator = SortIndicator.Disabled;
            }

            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37634)].Hidden = false;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37738)].Hidden = false;
            // On a template these two columns are hidden; both use containerEditor for editing.
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38391)].Hidden = workorder.IsTemplate;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38391)].Editor = containerEditor;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38410)].Hidden = workorder.IsTemplate;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38410)].Editor = containerEditor;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38427)].Hidden = false;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(38427)].Format = global::A.W.A(37866);

            Util.LocalizeGrid(dataGrid2);
            // Grid-level value lists are cleared before the rate list is rebuilt. The user and
            // rate lists here are attached to their columns directly.
            dataGrid2.DisplayLayout.ValueLists.Clear();
            FillServiceRateValueList();

            //Scheduleable users
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37634)].ValueList = null;
            ValueList users = new ValueList();
            // Guid.Empty is the first entry, shown as the no-selection text, so an unassigned row
            // still has a matching item.
            users.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (UserListScheduleable.UserListScheduleableInfo user in scheduleableUserList)
            {
                // Only active users are offered as new choices.
                if (user.Active)
                    users.ValueListItems.Add(user.ID, user.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
            }
            users.SortStyle = ValueListSortStyle.Ascending;

            //Inactive users already scheduled on this work order are shown greyed out
            foreach (WorkorderItem item in workorder.WorkorderItems)
            {
                foreach (WorkorderItemScheduledUser scheduledUser in item.ScheduledUsers)
                {
                    // FindByDataValue adds each user once even if that user is scheduled on
                    // several items. Guid.Empty matches the no-selection entry and is skipped, and
                    // a user ID missing from scheduleableUserList gets no entry.
                    if (users.FindByDataValue(scheduledUser.UserID) != null)
                        continue;
                    foreach (UserListScheduleable.UserListScheduleableInfo user in scheduleableUserList)
                    {
                        if (user.ID != scheduledUser.UserID)
                            continue;
                        ValueListItem listItem = users.ValueListItems.Add(user.ID, user.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                        listItem.Appearance.ForeColor = SystemColors.GrayText;
                    }
                }
            }

            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37634)].ValueList = users;
            // A validating drop-down with suggest-append completion means entered text has to
            // match a listed user.
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37634)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37634)].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            Util.SetTextColumnsNullable(dataGrid2);
            // The delete button is shown only while the work order is editable.
            if (workorder.IsEditable)
                Util.GridAddDeleteButton(dataGrid2);
            else
                Util.GridRemoveDeleteButton(dataGrid2);

            // Set last, so the guard at the top skips all later layout events.
            m_scheduledUsersLayoutCompleted = true;
        }

        /// <summary>
        /// Fill the service rate value list of the scheduled users grid
        /// </summary>
        private void FillServiceRateValueList()
        {
            // The column's list is cleared before a new one is built. The layout handler calls
            // this after clearing the grid's value lists.
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37738)].ValueList = null;
            ValueList rates = new ValueList();
            rates.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (RatePickList.RatePickListInfo rate in rateList)
            {
                // Only selectable rates of the service type are offered as new choices.
                if (rate.Selectable && rate.RateType == RateTypes.Service)
                    rates.ValueListItems.Add(rate.ID, rate.Name);
            }
            rates.SortStyle = ValueListSortStyle.Ascending;

            //Rates no longer selectable but already in use are shown greyed out
            foreach (WorkorderItem item in workorder.WorkorderItems)
            {
                foreach (WorkorderItemScheduledUser scheduledUser in item.ScheduledUsers)
                {
                    // A rate already in the list is skipped, including Guid.Empty through the
                    // no-selection entry, so each rate used on the work order appears once. Its
                    // name comes from rateList indexed by the rate ID.
                    if (rates.FindByDataValue(scheduledUser.ServiceRateID) != null)
                        continue;
                    ValueListItem listItem = rates.ValueListItems.Add(scheduledUser.ServiceRateID, rateList[scheduledUser.ServiceRateID].Name);
                    listItem.Appearance.ForeColor = SystemColors.GrayText;
                }
            }

            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37738)].ValueList = rates;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37738)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            dataGrid2.DisplayLayout.Bands[0].Columns[global::A.W.A(37738)].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }

        private void gridScheduledUsers_BeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
        {
            // On a closed or service-completed work order the handler returns without setting
            // e.Cancel, leaving the insert to the grid.
            if (workorder.Closed || workorder.ServiceCompleted)
                return;

            // Adds a new scheduled user to the current work order item's collection and cancels
            // the grid's own insert, so the new record exists only through that collection.
            workorderItem.ScheduledUsers.Add(workorderItem);
            e.Cancel = true;
        }

        private void gridScheduledUsers_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Shows broken-rule error icons on each scheduled user row; no other row setup is done
            // here.
            Util.GridShowBrokenRulesErrorIcons(e);
        }

        private void gridScheduledUsers_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            // Shows the broken-rule tooltip for whichever scheduled users grid element the mouse
            // enters.
            Util.GridShowBrokenRulesToolTip(e, toolTip);
        }

        #endregion Scheduled users grid
    }
}
