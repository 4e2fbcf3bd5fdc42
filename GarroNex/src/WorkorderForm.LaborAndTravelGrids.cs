using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm.Controls;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win;
namespace GarroNex
{
	/// <summary>
	/// Workorder lines form
	/// </summary>
	public partial class WorkorderForm : System.Windows.Forms.Form
	{
		#region EventHandlers
		#region Grid custom handlers

		/// <summary>
		/// Cell button handler for the labor grid, banks the item or deletes the row
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void gridLabor_ClickCellButton(object sender, CellEventArgs e)
		{
			//BANKING
			if (e.Cell.Column.Key == UltraGridUtil.grcst)
			{
				//Without a service type it can't be banked
				if (((System.Guid)(e.Cell.Row.Cells[UltraGridUtil.grcserviceType].Value)) == System.Guid.Empty)
					return;
				//If no hours then no need to bank it just return
				if (((decimal)e.Cell.Row.Cells[UltraGridUtil.grchours].Value) == (decimal)0.00)
					return;
				//Already banked and linked to this item so don't show bank check for it
				if (((System.Guid)e.Cell.Row.Cells[UltraGridUtil.grcbanktransactionid].Value) != System.Guid.Empty)
					return;
				//Use unit ID if unit is set and unit is banked then use this as the default suggested bank
				TypeAndID suggestedbank = null;
				// A unit with banking on takes priority over the client bank held in bankableResolved.
				if (currentWorkorderItem.UnitID != System.Guid.Empty)
				{
					if (unitcache[currentWorkorderItem.UnitID].UsesBanking)
						suggestedbank = new TypeAndID(RootObjectTypes.Unit, currentWorkorderItem.UnitID);
				}
				//Current suggested bank is client or what's already set as bank
				if (suggestedbank == null)
				{
					// With no banked unit and no client bank there is nowhere to charge, so the
					// click does nothing.
					if (bankableResolved == null)
						return;//no suggested, no banking id in use so no banking or banking transactions possible for this row

					suggestedbank = bankableResolved;
				}

				//Get rate charge for this item
				decimal currency = ratecache[(System.Guid)e.Cell.Row.Cells[UltraGridUtil.grcserviceType].Value].Charge;
				// A bank record may already exist for this saved labor item even though its row
				// shows no transaction id; in that case the existing id is linked and the user is
				// not prompted again.
				System.Guid bankID = ServiceBankCheckAlreadyBanked.GetBankID(new System.Guid(e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()), RootObjectTypes.WorkorderItemLabor);
				if (bankID != System.Guid.Empty)
				{
					// The row is locked before the link is applied, matching how InitializeRow
					// shows banked rows.
					e.Cell.Row.Activation = Activation.ActivateOnly;
					e.Cell.Activation = Activation.NoEdit;
					// Linking the existing bank id instead of banking again keeps the item from
					// being charged to the bank a second time.
					currentWorkorderItem.Labors[e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()].ApplyServiceBankID(bankID);
					return;
				}
				// Yes is the only answer that banks; No and Cancel both leave the item untouched.
				if (BankServicePrompt(suggestedbank, currency, (decimal)e.Cell.Row.Cells[UltraGridUtil.grchours].Value) != DialogResult.Yes)
					return;

				// The item's hours and the rate charge are banked against the suggested bank, with
				// the service number as the description.
				currentWorkorderItem.Labors[e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()].ApplyToServiceBank(suggestedbank, currency, Util._ControlText.GetLocalizedText("on service") + " #" + workorder.WorkorderService.ServiceNumber.ToString());
				//set it up
				e.Cell.Row.Activation = Activation.ActivateOnly;
				e.Cell.Activation = Activation.NoEdit;
			}
			// Delete is checked separately from banking, so both keys must differ or one click
			// would do both.
			if (e.Cell.Column.Key == UltraGridUtil.grcdelete)
			{
				// This deletes the active row, which is taken to be the row whose button was
				// clicked.
				gridLabor.DisplayLayout.ActiveRow.Delete();
			}
		}
		/// <summary>
		/// Cell button handler for the travel grid, banks the item or deletes the row
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void gridTravel_ClickCellButton(object sender, CellEventArgs e)
		{
			//BANKING
			if (e.Cell.Column.Key == UltraGridUtil.grcst)
			{
				//Without a service type it can't be banked
				if (((System.Guid)(e.Cell.Row.Cells[UltraGridUtil.grtserviceType].Value)) == System.Guid.Empty)
					return;
				//If no hours then no need to bank it just return
				if (((decimal)e.Cell.Row.Cells[UltraGridUtil.grthours].Value) == (decimal)0.00)
					return;
				//Already banked and linked to this item so don't show bank check for it
				if (((System.Guid)e.Cell.Row.Cells[UltraGridUtil.grcbanktransactionid].Value) != System.Guid.Empty)
					return;

				//Use unit ID if unit is set and unit is banked then use this as the default suggested bank
				TypeAndID suggestedbank = null;

				if (currentWorkorderItem.UnitID != System.Guid.Empty)
				{
					if (unitcache[currentWorkorderItem.UnitID].UsesBanking)
						suggestedbank = new TypeAndID(RootObjectTypes.Unit, currentWorkorderItem.UnitID);
				}
				//Current suggested bank is client or what's already set as bank
				if (suggestedbank == null)
				{
					if (bankableResolved == null)
						return;//no suggested, no banking id in use so no banking or banking transactions possible for this row

					suggestedbank = bankableResolved;
				}

				//Get rate charge for this item
				decimal expense = ratecache[(System.Guid)e.Cell.Row.Cells[UltraGridUtil.grtserviceType].Value].Charge;
				// Same as the labor grid: an existing bank record for this travel item is linked
				// instead of banking it again.
				System.Guid bankID = ServiceBankCheckAlreadyBanked.GetBankID(new System.Guid(e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()), RootObjectTypes.WorkorderItemTravel);
				if (bankID != System.Guid.Empty)
				{
					e.Cell.Row.Activation = Activation.ActivateOnly;
					e.Cell.Activation = Activation.NoEdit;
					currentWorkorderItem.Travels[e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()].ApplyServiceBankID(bankID);
					return;
				}

				// The travel rate charge and the row's travel hours are what the prompt shows and
				// what gets banked.
				if (BankServicePrompt(suggestedbank, expense, (decimal)e.Cell.Row.Cells[UltraGridUtil.grthours].Value) != DialogResult.Yes)
					return;
				// Travel rows are found in currentWorkorderItem.Travels by the id stored in the row's id cell.
				currentWorkorderItem.Travels[e.Cell.Row.Cells[UltraGridUtil.grcID].Value.ToString()].ApplyToServiceBank(suggestedbank, expense, Util._ControlText.GetLocalizedText("on service") + " #" + workorder.WorkorderService.ServiceNumber.ToString());
				//set it up
				e.Cell.Row.Activation = Activation.ActivateOnly;
				e.Cell.Activation = Activation.NoEdit;


			}
			if (e.Cell.Column.Key == UltraGridUtil.grcdelete)
			{
				gridTravel.DisplayLayout.ActiveRow.Delete();
			}
		}


		/// <summary>
		/// Shows the proposed balances and asks the user whether to bank the service
		/// </summary>
		/// <param name="tid">TypeAndID containing a client or unit id used as the suggested bank id</param>
		/// <param name="currency">The cash amount being banked</param>
		/// <param name="hours">The time amount being banked</param>
		/// <returns>The user's answer</returns>
		public static DialogResult BankServicePrompt(TypeAndID tid, decimal currency, decimal hours)
		{
			ServiceBankCurrentBalanceFetcher sbfb = ServiceBankCurrentBalanceFetcher.GetItem(tid.ID, tid.RootObjectType);
			// The third argument is passed as 1; the charge and hours are what get shown as the
			// proposed change to the balance.
			string desc = sbfb.DisplayProposedBalances(currency, hours, 1) + Environment.NewLine + Environment.NewLine + Util._ControlText.GetLocalizedText("bank service prompt");

			MessageBoxIcon iconmboxIcon = MessageBoxIcon.Asterisk;
			// The proposed balance text marks a problem with "!!!", so the icon turns to a warning
			// whenever that marker appears anywhere in it.
			if (desc.Contains("!!!"))
				iconmboxIcon = MessageBoxIcon.Exclamation;
			// Cancel is the default button, so pressing Enter or closing the box never banks; only
			// an explicit Yes does.
			DialogResult mbr = MessageBox.Show(desc, "", MessageBoxButtons.YesNoCancel, iconmboxIcon, MessageBoxDefaultButton.Button3);
			return mbr;

		}

		private void gridTravel_InitializeLayout(object sender, InitializeLayoutEventArgs e)
		{
			// Layout is built only once; m_travelLayoutCompleted is set at the end so later layout events are skipped.
			// A grid with no columns yet has nothing to set up.
			if (m_travelLayoutCompleted || gridTravel.DisplayLayout.Bands[0].Columns.Count == 0)
				return;
			bool iscancel = workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemTravel);
			bool isedit = workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemTravel);

			gridTravel.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
			gridTravel.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;

			gridTravel.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;

			Util.GridPreLocalize(UserFields.wotravellayout, gridTravel.DisplayLayout.Bands[0]);
			Util.LocalizeHelperSuckOutKeys(this.Name, gridTravel);

			// The saved user layout is loaded before the visibility changes below, so the fixed
			// column rules win over whatever was saved.
			Util.FetchGridLayout(UserFields.wotravellayout, "", gridTravel);

			//Remove banking column if present
			if (gridTravel.DisplayLayout.Bands[0].Columns.Exists(UltraGridUtil.grcst))
				gridTravel.DisplayLayout.Bands[0].Columns.Remove(UltraGridUtil.grcst);

			// Every column is hidden first and only the wanted ones are shown again, so any other
			// column in the data source stays hidden.
			foreach (UltraGridColumn col in gridTravel.DisplayLayout.Bands[0].Columns)
				col.Hidden = true;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtuser].Hidden = false;

			// Templates have no real service, so the service type columns stay hidden for them.
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grserviceType].Hidden = workorder.IsTemplate;
			if (isedit)
				gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grserviceType].Editor = gridDateEditor;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grserviceTypeID].Hidden = workorder.IsTemplate;

			if (isedit)
				gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grserviceTypeID].Editor = gridDateEditor;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtserviceType].Hidden = false;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtaxCodeId].Hidden = false;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grctemU].Hidden = false;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grctemU].CellMultiLine = DefaultableBoolean.True;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grctemU].AutoSizeEdit = DefaultableBoolean.True;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grctemU].VertScrollBar = true;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grctemU].MaxLength = 255;


			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grthours].Hidden = false;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grttotal].Hidden = false;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtExpense].Hidden = false;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grthours].Format = UltraGridUtil.gridNumberFormatString;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grttotal].Format = UltraGridUtil.gridNumberFormatString;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtExpense].Format = UltraGridUtil.gridNumberFormatString;

			// Warranty work orders clear bankBalanceTooltip and rebuild the numeric editors for this grid.
			if (workorder.WorkorderType == WorkorderTypes.Service)
			{
				bankBalanceTooltip = null;
				ShowBankColumn(gridTravel);
			}

			Util.LocalizeGrid(gridTravel);
			// Value lists are rebuilt from scratch on every layout build, so old entries never
			// remain.
			gridTravel.DisplayLayout.ValueLists.Clear();


			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtserviceType].ValueList = null;

			ValueList rateList;
			rateList = new Infragistics.Win.ValueList();
			// Guid.Empty is the "no selection" entry, which is also the unset value the banking
			// checks reject.
			ValueListItem nullitem = rateList.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);

			foreach (RatePickList.RatePickListInfo rtinfo in ratecache)
			{
				if (!rtinfo.Selectable)
					continue;
				// Only selectable travel rates are offered for picking.
				if (rtinfo.RateType != RateTypes.Travel)
					continue;
				ValueListItem item = rateList.ValueListItems.Add(rtinfo.ID, rtinfo.Name);
			}
			rateList.SortStyle = ValueListSortStyle.Ascending;

			//Add inactive travel rates in use
			foreach (WorkorderItem item in workorder.WorkorderItems)
			{
				foreach (WorkorderItemTravel titem in item.Travels)
				{
					// A travel already using a rate that is not in the list, such as an inactive
					// one, still gets an entry in gray so its value can still be shown.
					ValueListItem itmfound = rateList.FindByDataValue(titem.TravelRateID);
					if (itmfound != null)
						continue;
					ValueListItem newVLitem = rateList.ValueListItems.Add(titem.TravelRateID, ratecache[titem.TravelRateID].Name);
					newVLitem.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
					continue;
				}
			}

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtserviceType].ValueList = rateList;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtserviceType].Style = ColumnStyle.DropDownValidate;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtserviceType].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtuser].ValueList = null;

			ValueList userList;
			userList = new Infragistics.Win.ValueList();
			ValueListItem userNullItem = userList.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);

			foreach (UserListScheduleable.UserListScheduleableInfo userInfo in usercache)
			{
				if (userInfo.Active)
					userList.ValueListItems.Add(userInfo.ID, userInfo.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
			}
			userList.SortStyle = ValueListSortStyle.Ascending;

			//Add inactive users in use
			foreach (WorkorderItem item in workorder.WorkorderItems)
			{
				foreach (WorkorderItemTravel titem in item.Travels)
				{
					ValueListItem itmfound = userList.FindByDataValue(titem.UserID);
					if (itmfound != null)
						continue;
					// Inactive users assigned to a travel are found again in usercache and added in gray
					// so the existing assignment still displays.
					foreach (UserListScheduleable.UserListScheduleableInfo userInfo in usercache)
					{
						if (userInfo.ID == titem.UserID)
						{
							ValueListItem newVLitem = userList.ValueListItems.Add(userInfo.ID, userInfo.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
							newVLitem.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
						}
						continue;
					}
				}
			}

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtuser].ValueList = userList;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtuser].Style = ColumnStyle.DropDownValidate;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtuser].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtaxCodeId].ValueList = null;
			ValueList taxCodeList;
			taxCodeList = new Infragistics.Win.ValueList();
			taxCodeList.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);

			// All tax codes are listed, inactive ones in gray, so codes already in use still
			// display.
			foreach (TaxCodeList.TaxCodeListInfo taxCodeInfo in taxcodecache)
			{
				ValueListItem item = taxCodeList.ValueListItems.Add(taxCodeInfo.ID, taxCodeInfo.Name);
				if (!taxCodeInfo.Active)
				{
					item.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
				}
			}
			taxCodeList.SortStyle = ValueListSortStyle.Ascending;

			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtaxCodeId].ValueList = taxCodeList;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtaxCodeId].Style = ColumnStyle.DropDownValidate;
			gridTravel.DisplayLayout.Bands[0].Columns[UltraGridUtil.grtaxCodeId].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;




			Util.SetTextColumnsNullable(gridTravel);
			// Editing and deleting come from separate permission checks; read-only access
			// overrides the other settings.
			Util.SetAccessOnGrid(!isedit, gridTravel, !iscancel);//readonly forces other settings, hst readonly is the delete button disabled based on permission

			m_travelLayoutCompleted = true;
			return;
		}

		private void travelGrid_BeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
		{
			//since .net2.0 if you use fastitemsource and scrollbounds there's no way for native processing to spot the last row
			//as there is no row collection so the click is caught here and used to create a new travel

			if (workorder.Closed || workorder.ServiceCompleted)
				return;

			// The new travel is added straight to the item's collection and the grid's own insert
			// is cancelled, which would otherwise add a second row.
			WorkorderItemTravel new_travel = currentWorkorderItem.Travels.Add(currentWorkorderItem);
			e.Cancel = true;

			// Marks the form as changed so the new row is treated as unsaved.
			ccm = true;
		}

		private void OnDataChanged(object sender, System.EventArgs e)
		{
			ccm = true;
		}

		private void gridTravel_BeforeAutoSizeEdit(object sender, CancelableAutoSizeEditEventArgs e)
		{
			//Set the actual width and height of the displayed MultiLineText editor window.
			//Make 5 pix smaller than workorder form so it hugs the border of the child form
			e.StartWidth = panelTravel.Width - 5;
			// The editor size follows the form and is capped at that same size, so it never goes
			// past the form's border.
			e.StartHeight = panelTravel.Height - 20;

			//Limit the maximum size of the editor window to the same size
			e.MaxHeight = panelTravel.Height - 20;
			e.MaxWidth = panelTravel.Width - 5;
		}

		private void gridTravel_InitializeRow(object sender, InitializeRowEventArgs e)
		{
			if (gridTravel.DisplayLayout.Bands[0].Columns.Exists(UltraGridUtil.grcst))
			{
				if ((System.Guid)e.Row.Cells[UltraGridUtil.grcbanktransactionid].Value == System.Guid.Empty)
				{
					//Not banked yet, only saved items can be banked
					e.Row.Cells[UltraGridUtil.grcst].Appearance.Image = global::GarroNex.Properties.Resources.BankedServiceNew16;
					// Banking is offered only for rows already saved; new or edited rows keep the
					// bank button disabled until they are saved.
					if (!((CSLA.BusinessBase)e.Row.ListObject).IsDirty && !((CSLA.BusinessBase)e.Row.ListObject).IsNew)
						e.Row.Cells[UltraGridUtil.grcst].Activation = Activation.ActivateOnly;
					else
						e.Row.Cells[UltraGridUtil.grcst].Activation = Activation.NoEdit;
				}
				else
				{
					//Banked items are locked
					e.Row.Activation = Activation.ActivateOnly;
					// Banked rows lose the bank button and its image and are shown in gray, so
					// they read as locked.
					e.Row.Cells[UltraGridUtil.grcst].Activation = Activation.NoEdit;
					e.Row.Cells[UltraGridUtil.grcst].Appearance.Image = null;
					e.Row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
				}
			}
			Util.GridShowBrokenRulesErrorIcons(e);
		}

		private void gridTravel_MouseEnterElement(object sender, UIElementEventArgs e)
		{
			Util.GridShowBrokenRulesToolTip(e, toolTip1);
		}
		#endregion
		#endregion
	}
}
