/*
 * Sets up and drives the grid of work order items on this form. _GridInit prepares band 0: it
 * localizes the grid, loads the saved layout, hides the cost, billing and flat-rate columns, and
 * makes the long text columns multiline. It then rebuilds the item type, status and priority
 * dropdowns through _GridSetupValueLists, and adds or removes the delete button depending on
 * whether the workorder is editable. The event handlers draw the priority flags and broken-rule
 * icons on each row, select the activated item, keep cell editors inside the panel, send inserts
 * through the workorder object and then rebind, and refuse deletes in two cases.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win;
using GARRATO.GarroNex.BLL;
namespace GarroNex
{
    /// <summary>
    /// Workorder form
    /// </summary>
    public partial class WorkorderFormLite : System.Windows.Forms.Form
    {

        #region Grid Initialize

        /// <summary>
        /// Steps run in a fixed order: pre-localization, key extraction and the saved layout come
        /// first, and the hard-coded column settings after them. Because a later assignment wins,
        /// the hides below override whatever the saved layout restored for those columns.
        /// </summary>
        private void _GridInit()
        {
            Util.GridPreLocalize("WorkorderItem", dataGrid.DisplayLayout.Bands[0]);
            Util.LocalizeHelperSuckOutKeys(this.Name, dataGrid);
            Util.FetchGridLayout(GRIDLAYOUTKEY, "", dataGrid);

            Util.GridHideEditableBizObjectInternalFields(dataGrid);

            // These column names are also passed to the column selector in ny_MouseDown. When a
            // column is added to or removed from one list, change the other to match so the two
            // stay in step.
            dataGrid.DisplayLayout.Bands[0].Columns["Billable"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["Tax1"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["Department"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["PartsBilled"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["PartsCost"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["PartsCostPerUOM"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["PartsSale"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["PartsWithdrawn"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FixedLabor"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateLabor"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FixedTravel"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateTravel"].Hidden = true;

            dataGrid.DisplayLayout.Bands[0].Columns["FixedMisc"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateMisc"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FixedOutside"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateOutside"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateUOM"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateInstalledHours"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateTravelhours"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["FlatRateOdometer"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["UnBillableReasonSelected"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["UnBillableReason"].Hidden = true;
            dataGrid.DisplayLayout.Bands[0].Columns["LaborPrice"].Hidden = true;


            //Work around words on one line not caring about setting max length param
            dataGrid.DisplayLayout.Bands[0].Columns["WorkDone"].MaxLength = 255;
            // With multiline cells and auto-size editing, the editor grows with the text.
            // ny_CancelAutoSizeEdit then limits its width so it stays inside the panel.
            dataGrid.DisplayLayout.Bands[0].Columns["WorkDone"].CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            dataGrid.DisplayLayout.Bands[0].Columns["WorkDone"].AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
            dataGrid.DisplayLayout.Bands[0].Columns["WorkDone"].VertScrollBar = true;
            dataGrid.DisplayLayout.Bands[0].Columns["Description"].CellMultiLine = Infragistics.Win.DefaultableBoolean.True;
            dataGrid.DisplayLayout.Bands[0].Columns["Description"].AutoSizeEdit = Infragistics.Win.DefaultableBoolean.True;
            dataGrid.DisplayLayout.Bands[0].Columns["Description"].VertScrollBar = true;
            // StatusNotes is edited through the form's containerEditor field rather than the
            // default text editor.
            dataGrid.DisplayLayout.Bands[0].Columns["StatusNotes"].Editor = containerEditor;
            Util.LocalizeGrid(dataGrid);
            _GridSetupValueLists();
            Util.SetTextColumnsNullable(dataGrid);
            // The delete button follows workorder.IsEditable each time the grid is initialized.
            // ny_ClickCell reacts to a column keyed gridDeleteButton by deleting the active row.
            if (workorder.IsEditable)
                Util.GridAddDeleteButton(dataGrid);
            else Util.GridRemoveDeleteButton(dataGrid);
        }


        /// <summary>
        /// Clears every value list on the layout and rebuilds the three dropdowns. Each populate
        /// method also removes its own list by name first, so any one of them can be rerun alone.
        /// </summary>
        private void _GridSetupValueLists()
        {

            dataGrid.DisplayLayout.ValueLists.Clear();
            _PopulateWorkorderItemTypes();
            _PopulateWorkorderStatus();
            _PopulatePriorities();
        }
        private void _PopulatePriorities()
        {
            //PRIORITIES

            if (dataGrid.DisplayLayout.ValueLists.Exists("ValueListPriorities"))
                dataGrid.DisplayLayout.ValueLists.Remove("ValueListPriorities");
            ValueList statvList = dataGrid.DisplayLayout.ValueLists.Add("ValueListPriorities");
            // The Guid.Empty entry stands for no priority. ny_InitializeRow treats Guid.Empty as
            // "no flag" and clears the cell image.
            ValueListItem vli = statvList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);

            //Get list of ID still used but marked inactive for formatting in the grid
            List<Guid> inactiveUsedIDs = workorder.ListOfWorkorderItemPrioritiesSelected();

            // Active priorities are always offered. An inactive priority is added only if an item
            // on this workorder still uses it, and it is greyed. Example: an inactive priority
            // used by one item shows grey so that row still displays its name, while an inactive
            // priority that no item uses is left out and cannot be picked.
            foreach (PriorityPickList.PriorityPickListInfo stat in priorityList)
            {
                if (stat.Active == true)
                {
                    statvList.ValueListItems.Add(stat.ID, stat.Name);
                }
                else
                {
                    // The Count check only skips the Contains call when no inactive IDs are in
                    // use; the result is the same without it.
                    if (inactiveUsedIDs.Count > 0)
                    {
                        if (inactiveUsedIDs.Contains(stat.ID))
                        {
                            ValueListItem inactivevli = statvList.ValueListItems.Add(stat.ID, stat.Name);
                            inactivevli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;

                        }
                    }
                }
            }
            // Entries are added in pick-list order and then reordered by the list's ascending
            // sort.
            statvList.SortStyle = ValueListSortStyle.Ascending;
            dataGrid.DisplayLayout.Bands[0].Columns["PriorityID"].ValueList = dataGrid.DisplayLayout.ValueLists["ValueListPriorities"];
            // DropDownValidate accepts only values that are in the list, so typed text must match
            // an entry.
            dataGrid.DisplayLayout.Bands[0].Columns["PriorityID"].Style = ColumnStyle.DropDownValidate;
            //This has special ID vs Name behaviour so they don't duplicate
            dataGrid.DisplayLayout.Bands[0].Columns["PriorityID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

        }
        private void _PopulateWorkorderStatus()
        {
            //STATUS

            if (dataGrid.DisplayLayout.ValueLists.Exists("ValueListWorkorderStatus"))
                dataGrid.DisplayLayout.ValueLists.Remove("ValueListWorkorderStatus");
            ValueList statvList = dataGrid.DisplayLayout.ValueLists.Add("ValueListWorkorderStatus");
            // Statuses are fetched fresh on every rebuild, whereas priorities and item types come
            // from the form's priorityList and workorderItemTypeList fields.
            WorkorderStatusPickList StatusPicklist = WorkorderStatusPickList.GetList();

            //Get list of ID still used but marked inactive for formatting in the grid
            List<Guid> inactiveUsedIDs = workorder.ListOfWorkorderItemStatusSelected();


            // The no-selection entry uses Guid.Empty here too. Inactive statuses follow the same
            // rule as priorities: they are kept and greyed only while an item still uses them.
            statvList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);

            foreach (WorkorderStatusPickList.WorkorderStatusPickListInfo stat in StatusPicklist)
            {
                if (stat.Active == true)
                {
                    statvList.ValueListItems.Add(stat.ID, stat.Name);
                }
                else
                {
                    if (inactiveUsedIDs.Count > 0)
                    {
                        if (inactiveUsedIDs.Contains(stat.ID))
                        {
                            ValueListItem inactivevli = statvList.ValueListItems.Add(stat.ID, stat.Name);
                            inactivevli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;

                        }
                    }
                }

            }
            statvList.SortStyle = ValueListSortStyle.Ascending;
            dataGrid.DisplayLayout.Bands[0].Columns["StatusID"].ValueList = dataGrid.DisplayLayout.ValueLists["ValueListWorkorderStatus"];
            //This has special ID vs Name behaviour so they don't duplicate
            dataGrid.DisplayLayout.Bands[0].Columns["StatusID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
            dataGrid.DisplayLayout.Bands[0].Columns["StatusID"].Style = ColumnStyle.DropDownValidate;

        }


        private void _PopulateWorkorderItemTypes()
        {
            //TYPES

            if (dataGrid.DisplayLayout.ValueLists.Exists("ValueListWorkorderTypes"))
                dataGrid.DisplayLayout.ValueLists.Remove("ValueListWorkorderTypes");
            // The item types list follows the same pattern: Guid.Empty means no selection, active
            // types are always listed, and inactive types appear greyed only while in use.
            ValueList ivList = dataGrid.DisplayLayout.ValueLists.Add("ValueListWorkorderTypes");
            ValueListItem vli = ivList.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);

            //Get list of ID still used but marked inactive for formatting in the grid
            List<Guid> inactiveUsedIDs = workorder.ListOfWorkorderItemTypesSelected();


            foreach (WorkorderItemTypePickList.WorkorderItemTypePickListInfo type in workorderItemTypeList)
            {
                if (type.Active == true)
                {
                    ivList.ValueListItems.Add(type.ID, type.Name);
                }
                else
                {
                    if (inactiveUsedIDs.Count > 0)
                    {
                        if (inactiveUsedIDs.Contains(type.ID))
                        {
                            ValueListItem inactivevli = ivList.ValueListItems.Add(type.ID, type.Name);
                            inactivevli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;

                        }
                    }
                }
            }
            ivList.SortStyle = ValueListSortStyle.Ascending;
            dataGrid.DisplayLayout.Bands[0].Columns["WorkorderItemTypeID"].ValueList = dataGrid.DisplayLayout.ValueLists["ValueListWorkorderTypes"];
            dataGrid.DisplayLayout.Bands[0].Columns["WorkorderItemTypeID"].Style = ColumnStyle.DropDownValidate;
            dataGrid.DisplayLayout.Bands[0].Columns["WorkorderItemTypeID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

        }
        #endregion
        #region Grid Events

        /// <summary>
        /// Runs for each row as the grid initializes it. The broken-rule icons come first, then the
        /// priority flag image. The cast to Guid expects the PriorityID cell to hold a Guid value.
        /// </summary>
        private void ny_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            Util.GridShowBrokenRulesErrorIcons(e);

            //Format list items for priority service
            if ((Guid)e.Row.Cells["PriorityID"].Value != Guid.Empty)
            {
                // priorityList is indexed by the priority ID, so that ID has to be present in priorityList or this
                // lookup has nothing to return.
                PriorityPickList.PriorityPickListInfo p = priorityList[(Guid)e.Row.Cells["PriorityID"].Value];
                // The flag image is built from the priority's Color by Util.Flag.
                e.Row.Cells["PriorityID"].Appearance.Image =
                    Util.Flag(p.Color);
            }
            else e.Row.Cells["PriorityID"].Appearance.Image = null;
        }



        /// <summary>
        /// Activating a row selects the matching item by its ID, passed as a string, with the wait
        /// cursor shown during the call.
        /// </summary>
        private void ny_AfterRowActivate(object sender, RowEventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            SelectWorkorderItem(e.Row.Cells["ID"].Value.ToString());
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// In the new style with notes always open and auto sizing this is essential
        /// </summary>     
        private void ny_CancelAutoSizeEdit(object sender, CancelableAutoSizeEditEventArgs e)
        {

            // Makes the editor end 5 pixels short of panel3's right edge. Example: with panel3 800
            // wide and the active cell at X 300, StartWidth is 800 - 5 - 300 = 495. MaxWidth is
            // the same 495, so the editor cannot widen further. This relies on dataGrid.ActiveCell
            // being set while a cell is being edited.
            Point p = dataGrid.ActiveCell.GetUIElement().Rect.Location;
            e.StartWidth = panel3.Width - 5 - p.X;
            e.MaxWidth = e.StartWidth;
        }



        private void ny_BeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
        {
            // When the workorder is closed or its service is completed, the handler returns
            // without setting e.Cancel.
            if (workorder.Closed || workorder.ServiceCompleted)
                return;

            // The new item is created in the workorder's own collection. The grid's insert is then
            // cancelled, and BindData shows the item from that collection.
            WorkorderItem wi = workorder.WorkorderItems.Add(workorder);

            //handle the addition outselves so BrokenRulesCollection can be updated
            e.Cancel = true;
            BindData();
        }






        private void ny_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
        {
            // Only the first row in e.Rows is checked for part requests on order. If it has any,
            // an error is shown and the delete is cancelled.
            if (((WorkorderItem)e.Rows[0].ListObject).HasPartRequestsOnOrder)
            {
                System.Windows.Forms.DialogResult result = MessageBox.Show(Util._ControlText.GetLocalizedText("You cannot delete a service that has part requests on order for it"), "", MessageBoxButtons.OK, MessageBoxIcon.Error);
                e.Cancel = true;
                return;
            }

            //Disallow removing the last item
            if (dataGrid.Rows.Count < 2)
            {
                string st = Util._ControlText.GetLocalizedText("You cannot remove all services in a work order");
                MessageBox.Show(st, "", MessageBoxButtons.OK, MessageBoxIcon.Error);
                e.Cancel = true;
                return;
            }
            // Reached only when neither check cancels the delete, and it rebinds before the delete
            // goes ahead.
            BindData();
        }


        private void ny_ClickCell(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.Key == "gridDeleteButton")
            {
                // Delete raises BeforeRowsDeleted, so the two checks in ny_BeforeRowsDeleted also
                // apply to the button.
                bool ok = dataGrid.DisplayLayout.ActiveRow.Delete();
            }
        }
        private void ny_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                // The column selector opens only when BandRightClicked returns a band; a null
                // result does nothing.
                UltraGridBand localBand = Util.BandRightClicked(dataGrid, e);
                if (localBand != null)
                {
                    // The names passed to HideColumns mirror the columns hidden in _GridInit, so
                    // both lists must be kept in step.
                    UtilGridColumnSelector colSel = new UtilGridColumnSelector();
                    colSel.HideColumns.Add("Billable", 0);
                    colSel.HideColumns.Add("Tax1", 0);
                    colSel.HideColumns.Add("Department", 0);
                    colSel.HideColumns.Add("PartsBilled", 0);
                    colSel.HideColumns.Add("PartsCost", 0);
                    colSel.HideColumns.Add("PartsCostPerUOM", 0);
                    colSel.HideColumns.Add("PartsSale", 0);
                    colSel.HideColumns.Add("PartsWithdrawn", 0);
                    colSel.HideColumns.Add("FixedLabor", 0);
                    colSel.HideColumns.Add("FlatRateLabor", 0);
                    colSel.HideColumns.Add("FixedTravel", 0);
                    colSel.HideColumns.Add("FlatRateTravel", 0);

                    colSel.HideColumns.Add("FixedMisc", 0);
                    colSel.HideColumns.Add("FlatRateMisc", 0);
                    colSel.HideColumns.Add("FixedOutside", 0);
                    colSel.HideColumns.Add("FlatRateOutside", 0);
                    colSel.HideColumns.Add("FlatRateUOM", 0);
                    colSel.HideColumns.Add("FlatRateInstalledHours", 0);
                    colSel.HideColumns.Add("FlatRateTravelhours", 0);
                    colSel.HideColumns.Add("FlatRateOdometer", 0);
                    colSel.HideColumns.Add("UnBillableReasonSelected", 0);
                    colSel.HideColumns.Add("UnBillableReason", 0);
                    colSel.HideColumns.Add("LaborPrice", 0);

                    colSel.BandToEdit = localBand;

                    // Opens the selector as a modal dialog owned by this form, editing the band
                    // that was right-clicked.
                    colSel.ShowDialog(this);
                }
            }
        }


        private void ny_AfterRowInsert(object sender, RowEventArgs e)
        {
            // Rebinds after any completed row insert, so the grid matches the workorder's item
            // collection again.
            BindData();
        }









        private void ny_MouseEnterElement(object sender, UIElementEventArgs e)
        {

            // Shows the broken-rule tooltip for whichever grid element the mouse enters, using the
            // form's toolTip.
            Util.GridShowBrokenRulesToolTip(e, toolTip);
        }
        #endregion

    }
}
