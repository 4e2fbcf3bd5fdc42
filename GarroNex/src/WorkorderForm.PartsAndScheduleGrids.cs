/*
 * Handles events for the work order form's parts grid and scheduled-users grid. For parts, it
 * checks a requested quantity against stock on hand and can move the shortfall to a part request.
 * It also fills each row's serial-number drop-down and locks rows that are already saved. For
 * scheduled users, it configures the grid layout once, guarded by m_scheduledUsersLayoutCompleted.
 * It builds sorted user and rate drop-downs that also include inactive entries already in use, and
 * it replaces the grid's own new-row insert with an add on the current work order item.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using GARRATO.GarroNex.BLL;
using DevExpress.XtraEditors.Controls;

namespace GarroNex
{
	/// <summary> 
	/// Summary description for WorkorderForm.
	/// </summary>

	public partial class WorkorderForm : System.Windows.Forms.Form
	{

		#region parts grid

		/// <summary>
		/// Runs when a quantity is committed on a service work order with inventory enabled. If
		/// stock on hand falls short, the user chooses between zeroing the quantity and sending the
		/// shortfall to the part request grid.
		/// </summary>
		private void _gridPart_BeforeCellDeactivateQOHTest_for_services(Infragistics.Win.UltraWinGrid.CellEventArgs e, decimal qtyRequested)
		{
			if(!workorder.IsServiceWorkorder || !GarroNex.Util.GlobalSettings.UseInventory)  return;
			// The Rate cell holds the warehouse ID in this grid, and Guid.Empty means no warehouse
			// was chosen, so there is nothing to check.
			Guid warehouseID = (Guid)(e.Cell.Row.Cells["Rate"].Value);
			if(warehouseID==Guid.Empty) return;
			try
			{
				//fetch info and check quantity
				decimal qoh = PartByWarehouseInventoryValuesFetcher.GetItem((Guid)e.Cell.Row.Cells["PartID"].Value, (Guid)e.Cell.Row.Cells["Rate"].Value).QuantityOnHand;
				// For example, with qoh 3 and 5 requested, the warning reads "Only 3 … remaining
				// 2"; Yes moves 2 to the request, and No sets Quantity to 0.
				if (qoh < qtyRequested)
				{
					//warn of over commitment
					if (!ShowOverCommitmentWarning(qoh,qtyRequested))
					{
						//cancel whole thing
						e.Cell.Row.Cells["Quantity"].Value = 0.0m;
					}
					else
					{
						// Only the shortfall (qtyRequested - qoh) goes to the request; the rest
						// stays on this part row.
						currentWorkorderItem.MovePartToRequest((Guid)e.Cell.Row.Cells["ID"].Value, qtyRequested - qoh);
						ShowHidePartRequestGrid();
					}
				}
			}
			catch
			{
				// Any failure while fetching stock is treated as zero on hand, so the whole
				// requested quantity is offered for request.
				if (ShowOverCommitmentWarning(0,qtyRequested))
				{
					currentWorkorderItem.MovePartToRequest((Guid)e.Cell.Row.Cells["ID"].Value, qtyRequested);
					ShowHidePartRequestGrid();
				}
				else
				{
					//cancel whole thing
					e.Cell.Row.Cells["Quantity"].Value = 0.0m;
				}
			}
		}
		/// <summary>
		/// Resets the serial cell to hidden and empty, then fills it only for serialized parts on
		/// service work orders that use inventory.
		/// </summary>
		private void _gridPart_InitializeRow_SerialNumberCell(Infragistics.Win.UltraWinGrid.UltraGridRow row)
		{
			//clear out the value list in serial column
			row.Cells["SerialNumber"].ValueList = null;
			//set value to the guid.empty value which will get grid to load a default so row is displayed
			row.Cells["SerialNumber"].Value = Guid.Empty;
			//default hide the serial column
			row.Cells["SerialNumber"].Hidden = true;
			//if this isn't a service workorder then no more processing is required
			if (!workorder.IsServiceWorkorder) return;
			//if we are not using inventory then no more processing is required
			if (!GarroNex.Util.GlobalSettings.UseInventory) return;
			//if it's not a serialized part then no more processing is required
			if (!partcache[(Guid)row.Cells["PartID"].Value].TrackSerialNumber) return;
			//show it 
			row.Cells["SerialNumber"].Hidden = false;
			//setup a value list and load a list of serial numbers for the part selected in the cell
			Infragistics.Win.ValueList valueList = new Infragistics.Win.ValueList();
			// Serials are listed for this part in the warehouse held in the Rate cell.
			PartSerialPickList serialPickList = PartSerialPickList.GetList((Guid)row.Cells["PartID"].Value, (Guid)row.Cells["Rate"].Value);
			foreach (PartSerialPickList.PartSerialPickListInfo serial in serialPickList)
			{
				// Serials already chosen elsewhere on this work order are left out, so the same
				// serial cannot be picked twice. The cell was cleared above, so this row's own
				// earlier choice is not counted against it.
				if (!workorder.HasSerialNumberSelected(serial.ID))
					valueList.ValueListItems.Add(serial.ID, serial.SerialNumber);
			}
            valueList.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
			row.Cells["SerialNumber"].ValueList = valueList;
			row.Cells["SerialNumber"].Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit;
			// DropDownValidate limits entries to items in the value list.
			row.Cells["SerialNumber"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			row.Cells["SerialNumber"].Column.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
		}
		/// <summary>
		/// Returns true only when the user answers Yes. No is the default button, so pressing Enter
		/// declines.
		/// </summary>
		private bool ShowOverCommitmentWarning(decimal qoh, decimal qtyRequested)
		{
			decimal qtyCommitted = qtyRequested - qoh;
			if (System.Windows.Forms.MessageBox.Show(
				string.Format(GarroNex.Util._ControlText.GetLocalizedText("Only {0} items are available. Commit remaining {1} to be ordered or place on backorder?"), qoh, qtyCommitted),
				"",
				System.Windows.Forms.MessageBoxButtons.YesNo,
				System.Windows.Forms.MessageBoxIcon.Warning,
				System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.Yes)
				return true;
			else
				return false;
		}
		/// <summary>
		/// Shows broken-rule icons and sets the row's access. Saved rows are locked and greyed, and
		/// unsaved rows with a serial get a drop-down if they have none yet. Rows not already set
		/// to AllowEdit are left unchanged.
		/// </summary>
		private void _gridPart_InitializeRow_SetRowAccess(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{

			//set row not accessible if the row was already saved or if
			//the workorder was in a closed state
			Util.GridShowBrokenRulesErrorIcons(e);
			// The unboxing cast assumes the serial cell already holds a Guid, which
			// InitializeRow_SerialNumberCell sets to Guid.Empty by default.
			Guid serialID = (Guid)e.Row.Cells["SerialNumber"].Value;
			if (e.Row.Activation == Infragistics.Win.UltraWinGrid.Activation.AllowEdit)
			{
				if ((bool)(e.Row.Cells["IsSaved"].Value))
				{
					// ActivateOnly lets the row be selected without being edited.
					e.Row.Activation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
					e.Row.Appearance.ForeColor = SystemColors.GrayText;
					if (serialID != Guid.Empty)
					{
						NameFetcher item = NameFetcher.GetItem(global::A.W.A(38292), global::A.W.A(38313), serialID);
						Infragistics.Win.ValueList list = new Infragistics.Win.ValueList();
						// A one-item list maps the stored serial ID to its record name, so the
						// locked cell shows the name instead of the Guid.
						Infragistics.Win.ValueListItem item2 = list.ValueListItems.Add(serialID, item.RecordName);
						e.Row.Cells["SerialNumber"].ValueList = list;
					}
					else
						e.Row.Cells["SerialNumber"].Hidden = true;
				}
				else
				{
					e.Row.Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit;
					e.Row.Appearance.ForeColor = SystemColors.ControlText;
					// A list is built only when none exists, so one already set by
					// InitializeRow_SerialNumberCell is kept. Unlike that method, this list does
					// not exclude serials selected on other rows.
					if (serialID != Guid.Empty && e.Row.Cells["SerialNumber"].ValueList == null)
					{
						e.Row.Cells["SerialNumber"].Hidden = false;
						Infragistics.Win.ValueList list = new Infragistics.Win.ValueList();
						PartSerialPickList serialPickList = PartSerialPickList.GetList((Guid)e.Row.Cells["PartID"].Value, (Guid)e.Row.Cells["Rate"].Value);
						foreach (PartSerialPickList.PartSerialPickListInfo serial in serialPickList)
						{
							list.ValueListItems.Add(serial.ID, serial.SerialNumber);
						}
                        list.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
						e.Row.Cells["SerialNumber"].ValueList = list;
						e.Row.Cells["SerialNumber"].Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit;
						e.Row.Cells["SerialNumber"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
						e.Row.Cells["SerialNumber"].Column.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
					}
					else
					{
						// A row with no serial and no list keeps its serial cell hidden and empty.
						if (serialID == Guid.Empty && e.Row.Cells["SerialNumber"].ValueList == null)
						{
							e.Row.Cells["SerialNumber"].ValueList = null;
							e.Row.Cells["SerialNumber"].Value = Guid.Empty;
							e.Row.Cells["SerialNumber"].Hidden = true;
						}
					}
				}
			}
		}
		private void _gridPart_MouseMove_ErrorTooltip(object sender, Infragistics.Win.UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e, toolTip1);
		}
		/// <summary>
		/// Activating the special F2-delete column deletes the active row, using cell activation as
		/// a delete key.
		/// </summary>
		private void _gridPart_AfterCellActivate_F2_Delete_Row_Handler(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			if (e.Cell.Column.Key == "Special_F2Delete_For_Selecting_Grid_Row")
				gridParts.DisplayLayout.ActiveRow.Delete();
		}

		#endregion

		#region schedule grid

		/// <summary>
		/// Configures the scheduled-users grid once: header sorting, a fixed add row, localization,
		/// the saved layout, visible columns, drop-downs and access rights.
		/// </summary>
		private void _gridSchedule_InitializeLayout_SetSpecialLayoutProperties(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
		{
			// The flag is set at the end, so later InitializeLayout events do not rebuild the
			// layout or the drop-downs.
			if(m_scheduledUsersLayoutCompleted) return;
			if(gridScheduledUsers.DisplayLayout.Bands[0].Columns.Count == 0)return;//often this event will fire twice and then throw an error if this test is not done
			//methods set rights so that filtered workorders are readonly
			bool userCanDelete = workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItem);
			bool userCanEdit = workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItem);
			//allow header sort
			gridScheduledUsers.DisplayLayout.Override.HeaderClickAction =
				Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;

			//new rows are entered through a fixed add row on top
			gridScheduledUsers.DisplayLayout.Override.AllowAddNew =
				Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop;

			//turn off the display of totals always, only scroll to bottom
			gridScheduledUsers.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;

			//prelocalize default columns
			Util.GridPreLocalize("WORKORDERITEMSCHEDULEDUSER", gridScheduledUsers.DisplayLayout.Bands[0]);

            Util.LocalizeHelperSuckOutKeys(this.Name, gridScheduledUsers);
			// The saved layout is fetched before the visibility loop, so the loop below overrides
			// any visibility it restores.
			Util.FetchGridLayout(Util.LayoutClass.Workorder, "", gridScheduledUsers);
			//hide all the columns!
			foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn column in gridScheduledUsers.DisplayLayout.Bands[0].Columns)
				column.Hidden = true;
			//show allowed
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["UserID"].Hidden = false;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["ServiceRateID"].Hidden = false;
			
			//setup notes
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["Note"].Hidden = workorder.IsTemplate;
			if (userCanEdit)
				gridScheduledUsers.DisplayLayout.Bands[0].Columns["Note"].Editor = gridDateEditor;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["DriveTimeString"].Hidden = workorder.IsTemplate;
			if (userCanEdit)
				gridScheduledUsers.DisplayLayout.Bands[0].Columns["DriveTimeString"].Editor = gridDateEditor;
			//setup mileage
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["MileagePADtlString"].Hidden = false;
			// "N" is the standard .NET numeric format with group separators.
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["MileagePADtlString"].Format = "N";
			//Localize the above created columns
			Util.LocalizeGrid(gridScheduledUsers);

			//******************************************************************
			//setup drop downs manually so we can sort them and include inactive items already in use
			gridScheduledUsers.DisplayLayout.ValueLists.Clear();
			UserSetupValueDropDownList();

			Infragistics.Win.ValueListItem valueListItem;

			// Guid.Empty is listed first as the no-selection entry, and sorting is switched on
			// after it is added.
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["UserID"].ValueList = null;
			Infragistics.Win.ValueList valueList1 = new Infragistics.Win.ValueList();
			valueList1.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
			//add user items
			foreach (UserListScheduleable.UserListScheduleableInfo userListInfo in usercache)
			{
				// Only active users are offered for new choices.
				if (!userListInfo.Active)
					continue;
				valueList1.ValueListItems.Add(userListInfo.ID, userListInfo.Name(GarroNex.Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
			}
            valueList1.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;

			//add missing items
			foreach (WorkorderItem item in workorder.WorkorderItems)
			{
				foreach (WorkorderItemScheduledUser schedUser in item.ScheduledUsers)
				{
					// Users already scheduled on any item but missing from the list (for example,
					// now inactive) are added in grey text. This keeps existing rows displaying a
					// name.
					if (valueList1.FindByDataValue(schedUser.UserID) != null)
						continue;
					foreach (UserListScheduleable.UserListScheduleableInfo userInfo in usercache)
					{
						if (userInfo.ID == schedUser.UserID)
						{
							valueListItem = valueList1.ValueListItems.Add(userInfo.ID, userInfo.Name(GarroNex.Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
							valueListItem.Appearance.ForeColor = SystemColors.GrayText;
						}
					}
				}
			}
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["UserID"].ValueList = valueList1;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["UserID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["UserID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
			//----------------------------------------------------------
			//set all the text based columns to "nullable" 
			//see the method for more info
			Util.SetTextColumnsNullable(gridScheduledUsers);
			//----------------------------------------------------------

			//take care of user rights
			Util.SetAccessOnGrid(!userCanEdit, gridScheduledUsers, !userCanDelete);
			// Set last so a partial run, such as the zero-column early return, allows a retry.
			m_scheduledUsersLayoutCompleted = true;
		}
		/// <summary>
		/// Builds the ServiceRateID drop-down from ratecache. It keeps selectable service rates,
		/// then adds any rate already used on a scheduled user in grey text.
		/// </summary>
		private void UserSetupValueDropDownList()
		{
			//setup drop down for the rate - hours or miles - manually so we can sort it
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["ServiceRateID"].ValueList = null;
			Infragistics.Win.ValueList valueList2 = new Infragistics.Win.ValueList();
			Infragistics.Win.ValueListItem valueListItem;
			valueList2.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
			foreach (RatePickList.RatePickListInfo info in ratecache)
			{
				if (info.Selectable && info.RateType==RateTypes.Service)
					valueList2.ValueListItems.Add(info.ID, info.Name);
			}
            valueList2.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;

			//add missing items
			foreach (WorkorderItem item in workorder.WorkorderItems)
			{
				foreach (WorkorderItemScheduledUser schedUser in item.ScheduledUsers)
				{
					// Guid.Empty is already present as the no-selection item, so unset rates are
					// skipped here.
					if (valueList2.FindByDataValue(schedUser.ServiceRateID) != null)
						continue;
					valueListItem = valueList2.ValueListItems.Add(
						schedUser.ServiceRateID,
						ratecache[schedUser.ServiceRateID].Name);
					valueListItem.Appearance.ForeColor = SystemColors.GrayText;
				}
			}

			gridScheduledUsers.DisplayLayout.Bands[0].Columns["ServiceRateID"].ValueList = valueList2;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["ServiceRateID"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
			gridScheduledUsers.DisplayLayout.Bands[0].Columns["ServiceRateID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
		}
		/// <summary>
		/// Intercepts the add row: for an open work order, a scheduled user is added to the current
		/// item's business collection instead.
		/// </summary>
		private void _fgridSchedule_BeforeRowInsert_Catch_And_Cancel_Add_A_New_Row(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
		{
			if (workorder.Closed || workorder.ServiceCompleted)
				return;
			WorkorderItemScheduledUser itemSchedUser = currentWorkorderItem.ScheduledUsers.Add(currentWorkorderItem);
			// Cancelling stops the grid from inserting its own row, so the collection add above is
			// the only new record.
			e.Cancel = true;
		}
		private void _gridSchedule_InitializeRow_SetRowAccess(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			Util.GridShowBrokenRulesErrorIcons(e);
		}
		private void _gridSchedule_MouseMove_ErrorTooltip(object sender, Infragistics.Win.UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e, toolTip1);
		}
		/// <summary>
		/// Deletes the active scheduled-user row when the special F2-delete column is activated, in
		/// the same way as the parts grid.
		/// </summary>
		private void _gridSchedule_AfterCellActivate_F2_Delete_Row_Handler(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			if(e.Cell.Column.Key == "Special_F2Delete_For_Selecting_Grid_Row")
				gridScheduledUsers.DisplayLayout.ActiveRow.Delete();
		}
		#endregion
	}
}
