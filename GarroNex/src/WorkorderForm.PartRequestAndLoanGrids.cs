/*
 * Sets up and reacts to two Infragistics grids on the work order form: one for the current item's
 * part requests and one for its loans. Each InitializeLayout handler runs its setup once. It waits
 * until band 0 has columns and uses a completion flag, then hides every column, reveals and
 * formats a chosen set, and builds dropdown value lists from the cached pick lists and from
 * entries already on the work order. The part request grid's visibility and its share of
 * panelParts depend on the work order, the inventory setting and the current item. The loan
 * handlers add new rows through the business object, set ccm on changes and recompute Charges. The
 * drag and drop handlers pass dropped documents to Util together with the work order's doc
 * collection.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using GARRATO.GarroNex.BLL;

namespace GarroNex
{
	public partial class WorkorderForm : System.Windows.Forms.Form
	{
		#region PART REQUEST GRID EVENTS
		/// <summary>
		/// Runs on each InitializeLayout event, but m_partRequestsLayoutCompleted is set only at
		/// the very end, so after one complete pass any later event returns at once.
		/// </summary>
		private void myGridInitHandlerApp(System.Object objectSent, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
		{
			//Prevent multiple grid initting, nothing to do if inventory isn't used or the grid isn't bound yet
			if (!Util.GlobalSettings.UseInventory || m_partRequestsLayoutCompleted || gridPartRequests.DisplayLayout.Bands[0].Columns.Count == 0)
				return;

			gridPartRequests.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
			gridPartRequests.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
			gridPartRequests.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;
			Util.GridPreLocalize("WorkorderItemPartRequest", gridPartRequests.DisplayLayout.Bands[0]);
			Util.LocalizeHelperSuckOutKeys(this.Name, gridPartRequests);

			//LAYOUT
			Util.FetchGridLayout("WorkorderItemPartRequests", "", gridPartRequests);
			// Every column starts hidden and Disabled, so only the columns named below appear.
			// Revealed columns whose CellActivation is not set again here stay Disabled unless a
			// later Util call changes them.
			foreach (UltraGridColumn c in gridPartRequests.DisplayLayout.Bands[0].Columns)
			{
				c.Hidden = true;
				c.CellActivation = Activation.Disabled;
			}

			gridPartRequests.DisplayLayout.Bands[0].Columns["Warehouse"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Name"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Quantity"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Received"].Hidden = false;

			// "#,##0.00" adds group separators and two decimals, so 1234.5 shows as 1,234.50 in a
			// culture that uses a comma for grouping and a dot for decimals.
			gridPartRequests.DisplayLayout.Bands[0].Columns["Quantity"].Format = "#,##0.00";
			gridPartRequests.DisplayLayout.Bands[0].Columns["Received"].Format = "#,##0.00";
			gridPartRequests.DisplayLayout.Bands[0].Columns["Received"].CellActivation = Activation.NoEdit;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Closed"].Hidden = false;

			gridPartRequests.DisplayLayout.Bands[0].Columns["Description"].Header.Caption = Util._ControlText.GetLocalizedText("WorkorderItemPartRequest.Label.Description");
			gridPartRequests.DisplayLayout.Bands[0].Columns["Description"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Description"].CellActivation = Activation.NoEdit;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Notes"].Header.Caption = Util._ControlText.GetLocalizedText("WorkorderItemPartRequest.Label.Notes");
			gridPartRequests.DisplayLayout.Bands[0].Columns["Notes"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Notes"].CellActivation = Activation.NoEdit;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Edit"].Header.Caption = Util._ControlText.GetLocalizedText("UI.Command.Edit");
			gridPartRequests.DisplayLayout.Bands[0].Columns["Edit"].Hidden = false;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Edit"].Style = ColumnStyle.Button;

			Util.LocalizeGrid(gridPartRequests);

			//value list PartWarehouse
			gridPartRequests.DisplayLayout.ValueLists.Clear();
			// This list is added to the layout's ValueLists by key and read back by that key for
			// the Warehouse column. Guid.Empty maps to NoSelectionString, so a row with no
			// warehouse shows that text.
			ValueList v = gridPartRequests.DisplayLayout.ValueLists.Add("PartWarehouses");
			v.ValueListItems.Add((object)Guid.Empty, Util.NoSelectionString);

			//Juno 8.2 - support active/deactivated settings for selectors where appropriate
			foreach (GARRATO.GarroNex.BLL.PartWarehousePickList.PartWarehousePickListInfo w in warehousecache)
			{
				// Inactive warehouses stay in the list but in grey text, so rows that already
				// point at one still display its name.
				if (w.Active)
				{
					var vi = v.ValueListItems.Add(w.ID, w.Name);
				}
				else
				{
					var vi = v.ValueListItems.Add(w.ID, w.Name);
					vi.Appearance.ForeColor = SystemColors.GrayText;
				}
			}

			gridPartRequests.DisplayLayout.Bands[0].Columns["Warehouse"].ValueList = (IValueList)gridPartRequests.DisplayLayout.ValueLists["PartWarehouses"];
			gridPartRequests.DisplayLayout.Bands[0].Columns["Warehouse"].Style = ColumnStyle.DropDownValidate;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Warehouse"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			//value list Part
			gridPartRequests.DisplayLayout.Bands[0].Columns["Name"].ValueList = (IValueList)null;
			// The part list stays outside the layout's ValueLists collection and is assigned
			// straight to the Name column. At first it holds only active parts, shown in the
			// configured default part display format.
			v = new ValueList();
			v.ValueListItems.Add((object)Guid.Empty, Util.NoSelectionString);
			foreach (GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo p in partcache)
			{
				if (p.Active)
				{
					v.ValueListItems.Add(p.ID, p.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
				}
			}
			v.SortStyle = ValueListSortStyle.Ascending;

			//COULD be some on the workorder that are deactivated and don't exist in the picklist, so must loop through them to add them to make sure they are preserved
			//when saved again
			foreach (GARRATO.GarroNex.BLL.WorkorderItem wi in workorder.WorkorderItems)
			{
				// This scans the parts of every item on the work order, not only the current item,
				// and checks the PartID of WorkorderItemPart entries.
				foreach (GARRATO.GarroNex.BLL.WorkorderItemPart p in wi.Parts)
				{
					// Parts already on the workorder but left out above as inactive are added back
					// greyed, so the Name cell still shows their name and the value is kept on
					// save. This lookup assumes every such part ID is in partcache.
					if (v.FindByDataValue(p.PartID) == null)
					{
						GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo pinfo = partcache[p.PartID];
						var vi = v.ValueListItems.Add(p.PartID, pinfo.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat));
						vi.Appearance.ForeColor = SystemColors.GrayText;
					}
				}
			}

			gridPartRequests.DisplayLayout.Bands[0].Columns["Name"].ValueList = (IValueList)v;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Name"].Style = ColumnStyle.DropDownValidate;
			gridPartRequests.DisplayLayout.Bands[0].Columns["Name"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			Util.SetTextColumnsNullable(gridPartRequests);

			// Both flags are negated: the first argument is true when part requests may not be
			// edited, and the third is true when they may not be deleted.
			Util.SetAccessOnGrid(!workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemPartRequest), gridPartRequests, !workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemPartRequest));
			m_partRequestsLayoutCompleted = true;
		}

		/// <summary>
		/// If any row in the selection has Closed set to true, the whole delete is cancelled with a
		/// single error prompt. Rows in the same selection that are not closed are kept as well.
		/// </summary>
		private void myGridBeforeRowsDeletedHandler(System.Object objectSent, Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs e)
		{
			//If it's marked closed it can't be deleted
			foreach (UltraGridRow r in e.Rows)
			{
				if ((bool)r.Cells["Closed"].Value == true)
				{
					Util.PromptWithIconOKOnlyFromLocaleKey("noworkorderitemtaskDeletePermission", MessageBoxIcon.Error);
					e.Cancel = true;
					return;
				}
			}
		}

		/// <summary>
		/// Only reruns ShowHidePartRequestGrid, so the event wired to it makes the grid check the
		/// work order type, the inventory setting and the request count again.
		/// </summary>
		private void myPartsVisibilityHandler(object sender, System.EventArgs e)
		{
			ShowHidePartRequestGrid();
		}

		/// <summary>
		/// The Delete column removes the grid's active row. For any other button cell, the value
		/// must be a GridNameValueCellItem, and a record editor opens only when that item's Value
		/// is a non-empty Guid.
		/// </summary>
		private void myPartsGridClickCellButtonHandler(object sender, CellEventArgs e)
		{
			if (e.Cell.Column.Key == "Delete")
			{
				gridPartRequests.DisplayLayout.ActiveRow.Delete();
				return;
			}

			if (e.Cell.Value != null)
			{
				GARRATO.GarroNex.BLL.GridNameValueCellItem item = (GARRATO.GarroNex.BLL.GridNameValueCellItem)e.Cell.Value;
				if (item.Value != Guid.Empty)
					Util.EditRecord(item);
			}
		}

		/// <summary>
		/// The height is split only while the request grid is visible, because a hidden request
		/// grid leaves gridParts docked Fill. Integer division can leave a remainder: a 601 pixel
		/// panel gives 200 and 400.
		/// </summary>
		private void myPanelResizeHandler(object sender, System.EventArgs e)
		{
			if (gridPartRequests.Visible)
			{
				gridPartRequests.Height = panelParts.Height / 3;
				gridParts.Height = panelParts.Height / 3 * 2;
			}
		}

		/// <summary>
		/// Part requests grid is only shown for service workorders using inventory that have part requests
		/// </summary>
		private void ShowHidePartRequestGrid()
		{
			// currentWorkorderItem is dereferenced here, so it must be set before this method is
			// called.
			if (workorder.IsServiceWorkorder && Util.GlobalSettings.UseInventory && currentWorkorderItem.PartRequests.Count > 0)
			{
				gridPartRequests.Visible = true;
				// gridParts is docked Top with a fixed height while the request grid takes the remaining
				// third. For a 600 pixel panel, gridPartRequests is 200 and gridParts is 400.
				gridParts.Dock = System.Windows.Forms.DockStyle.Top;
				gridPartRequests.Height = panelParts.Height / 3;
				gridParts.Height = panelParts.Height / 3 * 2;
			}
			else
			{
				gridPartRequests.Visible = false;
				// Fill docking lets gridParts take the whole panel whenever the request grid is
				// hidden.
				gridParts.Dock = System.Windows.Forms.DockStyle.Fill;
			}
		}
		#endregion

		#region DOCS DRAG AND DROP
		private void myDragEnterHandler(object sender, System.Windows.Forms.DragEventArgs e)
		{
			Util.DragEnter(e);
		}

		private void myDragDropHandler(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// The dropped files go to the work order's Docs collection, together with its ID, the
			// Workorder type and the work order's RootObjectType.
			Util.DragDrop(e, workorder.Docs, RootObjectTypes.Workorder, workorder.ID, workorder.RootObjectType);
		}
		#endregion

		#region LOAN GRID EVENTS
		/// <summary>
		/// Follows the same once-only pattern as the part request grid, guarded by
		/// m_loansLayoutCompleted but not by the UseInventory setting.
		/// </summary>
		private void myGridInitHandlerLoan(System.Object objectSent, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
		{
			if (m_loansLayoutCompleted || gridLoans.DisplayLayout.Bands[0].Columns.Count == 0)
				return;

			// The permissions are read once at the start. They decide which date editors are
			// attached and the access passed to SetAccessOnGrid at the end.
			bool deletable = workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemLoan);
			bool editable = workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemLoan);

			gridLoans.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
			// A fixed add row at the top is where new loans start. Inserting from it fires
			// BeforeRowInsert, which the handler below takes over.
			gridLoans.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
			Util.GridPreLocalize("WorkorderItemLoan", gridLoans.DisplayLayout.Bands[0]);
			Util.LocalizeHelperSuckOutKeys(this.Name, gridLoans);
			Util.FetchGridLayout("WorkorderItemLoan", "", gridLoans);

			foreach (UltraGridColumn c in gridLoans.DisplayLayout.Bands[0].Columns)
				c.Hidden = true;

			gridLoans.DisplayLayout.Bands[0].Columns["Charges"].Hidden = false;
			// "c" is the .NET standard currency format, which uses the current culture's symbol
			// and decimals.
			gridLoans.DisplayLayout.Bands[0].Columns["Charges"].Format = "c";
			gridLoans.DisplayLayout.Bands[0].Columns["Charges"].CellAppearance.TextHAlign = HAlign.Right;

			gridLoans.DisplayLayout.Bands[0].Columns["OutDate"].Hidden = false;
			// The date editor gridDateEditor is attached only when loans are editable, so read-only grids
			// keep the default editor.
			if (editable)
				gridLoans.DisplayLayout.Bands[0].Columns["OutDate"].Editor = gridDateEditor;

			gridLoans.DisplayLayout.Bands[0].Columns["DueDate"].Hidden = false;
			if (editable)
				gridLoans.DisplayLayout.Bands[0].Columns["DueDate"].Editor = gridDateEditor;

			gridLoans.DisplayLayout.Bands[0].Columns["ReturnDate"].Hidden = false;
			if (editable)
				gridLoans.DisplayLayout.Bands[0].Columns["ReturnDate"].Editor = gridDateEditor;

			gridLoans.DisplayLayout.Bands[0].Columns["Notes"].Hidden = false;
			// Notes cells wrap across lines, grow while being edited and get a vertical scroll
			// bar.
			gridLoans.DisplayLayout.Bands[0].Columns["Notes"].CellMultiLine = DefaultableBoolean.True;
			gridLoans.DisplayLayout.Bands[0].Columns["Notes"].AutoSizeEdit = DefaultableBoolean.True;
			gridLoans.DisplayLayout.Bands[0].Columns["Notes"].VertScrollBar = true;

			gridLoans.DisplayLayout.Bands[0].Columns["TaxCodeID"].Hidden = false;
			gridLoans.DisplayLayout.Bands[0].Columns["LoanItemID"].Hidden = false;
			gridLoans.DisplayLayout.Bands[0].Columns["Rate"].Hidden = false;
			gridLoans.DisplayLayout.Bands[0].Columns["Quantity"].Hidden = false;
			gridLoans.DisplayLayout.Bands[0].Columns["Quantity"].Format = "#,##0.00";

			Util.LocalizeGrid(gridLoans);
			// Clears the layout's value lists before they are rebuilt. Only the Rate list is added
			// back to this collection, and the LoanItemID and TaxCodeID lists are assigned
			// directly to their columns.
			gridLoans.DisplayLayout.ValueLists.Clear();

			//value list LoanItem - only active items not already out on loan
			gridLoans.DisplayLayout.Bands[0].Columns["LoanItemID"].ValueList = (IValueList)null;
			ValueList v = new ValueList();
			v.ValueListItems.Add((object)Guid.Empty, Util.NoSelectionString);
			foreach (GARRATO.GarroNex.BLL.LoanItemPickList.LoanItemPickListInfo li in loanitemcache)
			{
				// A loan item is offered only if it is active and its WorkorderItemLoanID is
				// Guid.Empty. Its text is Name, a space and Serial, so Name "Drill" with Serial
				// "S1" shows "Drill S1".
				if (li.Active && li.WorkorderItemLoanID == Guid.Empty)
					v.ValueListItems.Add(li.ID, li.Name + " " + li.Serial);
			}
			v.SortStyle = ValueListSortStyle.Ascending;

			//Loan items already on the workorder must be in the list too
			foreach (GARRATO.GarroNex.BLL.WorkorderItem wi in workorder.WorkorderItems)
			{
				// This covers the loans of every item on the work order. Their loan items may be
				// out on loan or inactive and so missing from the filtered list; they are added in
				// grey so existing rows keep their text.
				foreach (GARRATO.GarroNex.BLL.WorkorderItemLoan loan in wi.Loans)
				{
					if (v.FindByDataValue(loan.LoanItemID) == null)
					{
						// Assumes every loan item ID on the workorder is in loanitemcache.
						var vi = v.ValueListItems.Add(loan.LoanItemID, loanitemcache[loan.LoanItemID].Name + " " + loanitemcache[loan.LoanItemID].Serial);
						vi.Appearance.ForeColor = SystemColors.GrayText;
					}
				}
			}

			gridLoans.DisplayLayout.Bands[0].Columns["LoanItemID"].ValueList = (IValueList)v;
			gridLoans.DisplayLayout.Bands[0].Columns["LoanItemID"].Style = ColumnStyle.DropDownValidate;
			gridLoans.DisplayLayout.Bands[0].Columns["LoanItemID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			//value list TaxCode
			gridLoans.DisplayLayout.Bands[0].Columns["TaxCodeID"].ValueList = (IValueList)null;
			ValueList taxCodes = new ValueList();
			taxCodes.ValueListItems.Add((object)Guid.Empty, Util.NoSelectionString);
			foreach (GARRATO.GarroNex.BLL.TaxCodeList.TaxCodeListInfo tc in taxcodecache)
			{
				// Unlike parts and loan items, every tax code goes in, and inactive ones are shown
				// in grey.
				var vi = taxCodes.ValueListItems.Add(tc.ID, tc.Name);
				if (!tc.Active)
					vi.Appearance.ForeColor = SystemColors.GrayText;
			}
			taxCodes.SortStyle = ValueListSortStyle.Ascending;
			gridLoans.DisplayLayout.Bands[0].Columns["TaxCodeID"].ValueList = (IValueList)taxCodes;
			gridLoans.DisplayLayout.Bands[0].Columns["TaxCodeID"].Style = ColumnStyle.DropDownValidate;
			gridLoans.DisplayLayout.Bands[0].Columns["TaxCodeID"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			//value list Rate
			ValueList rates = gridLoans.DisplayLayout.ValueLists.Add("LoanItemRates");
			// Each LoanItemRates value maps to a localized label. The Rate cell holds the enum
			// value itself, which the after-update handler casts back.
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.None, Util._ControlText.GetLocalizedText("LoanItem.Label.RateNone"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.Hours, Util._ControlText.GetLocalizedText("LoanItem.Label.RateHour"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.HalfDays, Util._ControlText.GetLocalizedText("LoanItem.Label.RateHalfDay"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.Days, Util._ControlText.GetLocalizedText("LoanItem.Label.RateDay"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.Weeks, Util._ControlText.GetLocalizedText("LoanItem.Label.RateWeek"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.Months, Util._ControlText.GetLocalizedText("LoanItem.Label.RateMonth"));
			rates.ValueListItems.Add((object)GARRATO.GarroNex.BLL.LoanItemRates.Years, Util._ControlText.GetLocalizedText("LoanItem.Label.RateYear"));
			gridLoans.DisplayLayout.Bands[0].Columns["Rate"].ValueList = (IValueList)gridLoans.DisplayLayout.ValueLists["LoanItemRates"];
			gridLoans.DisplayLayout.Bands[0].Columns["Rate"].Style = ColumnStyle.DropDownValidate;
			gridLoans.DisplayLayout.Bands[0].Columns["Rate"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			Util.SetTextColumnsNullable(gridLoans);
			// Both flags are negated here too: the first argument is true when loans may not be
			// edited, and the third is true when they may not be deleted.
			Util.SetAccessOnGrid(!editable, gridLoans, !deletable);

			//Finished doing setup
			m_loansLayoutCompleted = true;
		}

		/// <summary>
		/// On a closed or service-completed work order, this returns before touching the Loans
		/// collection or e.Cancel. Otherwise a loan is added to the current item's Loans
		/// collection, the grid's own insert is cancelled, and ccm records the change.
		/// </summary>
		private void myLoanGridBeforeRowInsertHandler(object sender, BeforeRowInsertEventArgs e)
		{
			if (workorder.Closed || workorder.ServiceCompleted)
				return;

			currentWorkorderItem.Loans.Add(currentWorkorderItem);
			e.Cancel = true;
			ccm = true;
		}

		private void myLoanGridChangedHandler(object sender, System.EventArgs e)
		{
			// Any change in the loan grid sets ccm.
			ccm = true;
		}

		private void myLoanGridAfterCellUpdateHandler(object sender, CellEventArgs e)
		{
			//Recalculate charges when the rate or quantity changes
			if (e.Cell.Column.Key == "Rate" || e.Cell.Column.Key == "Quantity")
			{
				// Rate, Quantity and LoanItemID are read from the same row and cast to their enum,
				// decimal and Guid types. With a rate of None, Charges is left as it was.
				GARRATO.GarroNex.BLL.LoanItemRates rate = (GARRATO.GarroNex.BLL.LoanItemRates)e.Cell.Row.Cells["Rate"].Value;
				decimal quantity = (decimal)e.Cell.Row.Cells["Quantity"].Value;
				Guid loanItemID = (Guid)e.Cell.Row.Cells["LoanItemID"].Value;
				if (rate == GARRATO.GarroNex.BLL.LoanItemRates.None)
					return;

				// The charge is the quantity times the cached rate value for that loan item and
				// rate. For example, a quantity of 3 with a RateValue of 25 gives 75.
				e.Cell.Row.Cells["Charges"].Value = quantity * loanitemcache.RateValue(loanItemID, rate);
			}
		}
		#endregion
	}//eoc


}
