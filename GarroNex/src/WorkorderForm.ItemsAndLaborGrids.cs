/*
 * Drives the work order form's items grid and labor grid. Item events add, delete and activate
 * work order items through the workorder business object, and then call
 * CommitDetailsAndBindActiveItem so the rest of the form follows the active item. The labor grid
 * builds its layout once: it hides every column except a chosen set, and fills the user, tax code
 * and service rate drop-downs from usercache, taxcodecache and ratecache. New labor rows are
 * created in currentWorkorderItem rather than by the grid. On service work orders a bank link
 * button column appears when the selected unit or bankableResolved uses banking, and the balance
 * text is cached in bankBalanceTooltip.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Collections.Generic;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTabControl;

using GARRATO.GarroNex.BLL;

namespace GarroNex
{
    public partial class WorkorderForm : System.Windows.Forms.Form
    {
        #region Items grid events

        /// <summary>
        /// Keeps the auto-size editor inside the items panel by limiting its width to the panel
        /// width minus 5 minus the cell's left edge. For example, a 600 wide panel and a cell at X
        /// 150 give a start and maximum width of 445.
        /// </summary>
        void gridItems_BeforeAutoSizeEdit(object sender, CancelableAutoSizeEditEventArgs e)
        {
            System.Drawing.Point pt = gridItems.ActiveCell.GetUIElement().Rect.Location;
            e.StartWidth = panelItems.Width - 5 - pt.X;
            e.MaxWidth = e.StartWidth;
        }

        /// <summary>
        /// On a closed or service-completed work order this handler adds nothing and leaves the
        /// event as it came.
        /// </summary>
        void gridItems_BeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
        {
            if (workorder.Closed || workorder.ServiceCompleted)
            {
                return;
            }

            // The item is created in the business collection, which is passed the workorder as its
            // parent. The grid's own insert is then cancelled so that it does not add a second,
            // unbound row.
            GARRATO.GarroNex.BLL.WorkorderItem oNewItem = workorder.WorkorderItems.Add(workorder);
            e.Cancel = true;
            // Runs after the add, so the new state of the items collection is committed and bound.
            CommitDetailsAndBindActiveItem();
        }

        /// <summary>
        /// Only the first row being deleted is checked for part requests on order. Either refusal
        /// shows a localized message and cancels the whole delete.
        /// </summary>
        void gridItems_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
        {
            // Casts the row's list object to WorkorderItem, so every row in this grid must be
            // bound to one.
            if (((GARRATO.GarroNex.BLL.WorkorderItem)e.Rows[0].ListObject).HasPartRequestsOnOrder)
            {
                MessageBox.Show(Util._ControlText.GetLocalizedText("WorkorderItem.Label.Error.HasPartRequestsOnOrder"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                e.Cancel = true;
                return;
            }

            //a workorder must keep at least one item
            if (gridItems.Rows.Count < 2)
            {
                string sMessage = Util._ControlText.GetLocalizedText("WorkorderItem.Label.Error.LastItem");
                MessageBox.Show(sMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                e.Cancel = true;
                return;
            }

            CommitDetailsAndBindActiveItem();
        }

        void gridItems_ActivateFirstRow(object sender, EventArgs e)
        {
            // Assumes the grid has at least one row; Rows[0] is read with no check.
            gridItems.ActiveRow = gridItems.Rows[0];
        }

        void gridItems_RowChanged(object sender, RowEventArgs e)
        {
            CommitDetailsAndBindActiveItem();
        }

        void gridItems_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            Util.GridShowBrokenRulesToolTip(e, toolTip1);
        }

        /// <summary>
        /// Only the column keyed "Delete" reacts. Its button deletes the active row, which raises
        /// gridItems_BeforeRowsDeleted and its checks.
        /// </summary>
        void gridItems_ClickCellButton(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.Key == "Delete")
            {
                bool bDeleted = gridItems.DisplayLayout.ActiveRow.Delete();
            }
        }

        /// <summary>
        /// Only a right click on a band opens the column chooser; any other button, or a click
        /// outside a band, does nothing.
        /// </summary>
        void gridItems_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
            {
                return;
            }

            UltraGridBand oBand = Util.BandRightClicked(gridItems, e);
            if (oBand == null)
            {
                return;
            }

            // The keys Column01 through Column26 are registered in HideColumns, each with the
            // value 0, before the dialog is shown for the clicked band.
            UtilGridColumnSelector oColSel = new UtilGridColumnSelector();
            oColSel.HideColumns.Add("Column01", 0);
            oColSel.HideColumns.Add("Column02", 0);
            oColSel.HideColumns.Add("Column03", 0);
            oColSel.HideColumns.Add("Column04", 0);
            oColSel.HideColumns.Add("Column05", 0);
            oColSel.HideColumns.Add("Column06", 0);
            oColSel.HideColumns.Add("Column07", 0);
            oColSel.HideColumns.Add("Column08", 0);
            oColSel.HideColumns.Add("Column09", 0);
            oColSel.HideColumns.Add("Column10", 0);
            oColSel.HideColumns.Add("Column11", 0);
            oColSel.HideColumns.Add("Column12", 0);
            oColSel.HideColumns.Add("Column13", 0);
            oColSel.HideColumns.Add("Column14", 0);
            oColSel.HideColumns.Add("Column15", 0);
            oColSel.HideColumns.Add("Column16", 0);
            oColSel.HideColumns.Add("Column17", 0);
            oColSel.HideColumns.Add("Column18", 0);
            oColSel.HideColumns.Add("Column19", 0);
            oColSel.HideColumns.Add("Column20", 0);
            oColSel.HideColumns.Add("Column21", 0);
            oColSel.HideColumns.Add("Column22", 0);
            oColSel.HideColumns.Add("Column23", 0);
            oColSel.HideColumns.Add("Column24", 0);
            oColSel.HideColumns.Add("Column25", 0);
            oColSel.HideColumns.Add("Column26", 0);
            oColSel.BandToEdit = oBand;
            oColSel.ShowDialog(this);
        }

        #endregion Items grid events

        #region Labor grid events

        void gridLabor_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Layout is set up only once, since m_laborLayoutCompleted is set at the end, and is skipped until the
            // band has columns.
            if (m_laborLayoutCompleted || gridLabor.DisplayLayout.Bands[0].Columns.Count == 0)
            {
                return;
            }

            // Edit and delete rights for labor come from the workorder and are applied to the
            // whole grid at the end through SetAccessOnGrid.
            bool bEditable = workorder.IsWorkorderItemChildEditable(GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderItemLabor);
            bool bDeletable = workorder.IsWorkorderItemChildDeletable(GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderItemLabor);

            gridLabor.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            // A fixed add row on top starts an insert, which gridLabor_BeforeRowInsert turns into
            // a business-object add.
            gridLabor.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
            gridLabor.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;

            Util.GridPreLocalize("WorkorderForm_gridLaborPartsExpenses", gridLabor.DisplayLayout.Bands[0]);
            Util.LocalizeHelperSuckOutKeys(this.Name, gridLabor);

            // The saved layout is fetched under the same key used for pre-localizing, after the
            // columns are localized and before the visibility settings below, so those settings
            // win over the fetched layout.
            Util.FetchGridLayout("WorkorderForm_gridLaborPartsExpenses", "", gridLabor);

            bool blah = gridLabor.DisplayLayout.Bands[0].Columns.Exists("_linkbankimage");
            // Any existing bank column is removed here and only re-created by ShowBankColumn on
            // service work orders. Other work order types therefore end up without it.
            if (blah)
            {
                gridLabor.DisplayLayout.Bands[0].Columns.Remove("_linkbankimage");
            }


            //  PROCESS COLUMNS
            foreach (UltraGridColumn oCol in gridLabor.DisplayLayout.Bands[0].Columns)
            {
                // Every column starts hidden, and only the columns named below are shown again. A
                // new bound property therefore stays hidden unless it is added here.
                oCol.Hidden = true;
            }

            gridLabor.DisplayLayout.Bands[0].Columns["Reporter"].Hidden = false;

            gridLabor.DisplayLayout.Bands[0].Columns["Taxable1"].Hidden = false;

            // Taxable2 and Taxable3 are hidden on templates and use gridDateEditor only when labor
            // is editable.
            gridLabor.DisplayLayout.Bands[0].Columns["Taxable2"].Hidden = workorder.IsTemplate;

            if (bEditable) gridLabor.DisplayLayout.Bands[0].Columns["Taxable2"].Editor = gridDateEditor;

            gridLabor.DisplayLayout.Bands[0].Columns["Taxable3"].Hidden = workorder.IsTemplate;

            if (bEditable) gridLabor.DisplayLayout.Bands[0].Columns["Taxable3"].Editor = gridDateEditor;

            gridLabor.DisplayLayout.Bands[0].Columns["Description"].Hidden = false;

            gridLabor.DisplayLayout.Bands[0].Columns["Notes"].Hidden = false;
            //Add this to mark notes column as able to wrap words
            gridLabor.DisplayLayout.Bands[0].Columns["Notes"].CellMultiLine = DefaultableBoolean.True;
            gridLabor.DisplayLayout.Bands[0].Columns["Notes"].AutoSizeEdit = DefaultableBoolean.True;
            gridLabor.DisplayLayout.Bands[0].Columns["Notes"].VertScrollBar = true;

            gridLabor.DisplayLayout.Bands[0].Columns["InsertDate"].Hidden = false;

            gridLabor.DisplayLayout.Bands[0].Columns["UpdateDate"].Hidden = false;

            gridLabor.DisplayLayout.Bands[0].Columns["InsertDate"].Format = Util.GlobalSettings.DefaultDateTimeFormatGridView; 
            gridLabor.DisplayLayout.Bands[0].Columns["UpdateDate"].Format = Util.GlobalSettings.DefaultDateTimeFormatGridView; 
            if (workorder.WorkorderType == GARRATO.GarroNex.BLL.WorkorderTypes.Service)
            {
                // Clearing the cached balance text makes ShowBankColumn fetch a fresh balance for
                // this layout pass.
                bankBalanceTooltip = null;
                ShowBankColumn(gridLabor);
            }

            Util.LocalizeGrid(gridLabor);

            // All value lists are cleared before being rebuilt, so a list from an earlier layout
            // is not reused.
            gridLabor.DisplayLayout.ValueLists.Clear();
            FillRateValueList();
            //
            //  USER
            //
            this.gridLabor.DisplayLayout.Bands[0].Columns["Reporter"].ValueList = null;
            ValueList oVUser = new ValueList();
            // Guid.Empty is the no-selection entry in every list here. A labor with no user
            // therefore already finds a match and is never added again in the loop below.
            oVUser.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (GARRATO.GarroNex.BLL.UserListScheduleable.UserListScheduleableInfo oLabor in usercache)
            {
                if (oLabor.Active)
                {
                    // Only active users are offered first; inactive ones appear only if some labor
                    // already uses them.
                    ValueListItem vli = oVUser.ValueListItems.Add(oLabor.ID, oLabor.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                }

            }

            // Sorting is set before the extra entries are added. Each is added at most once,
            // because FindByDataValue then finds it for any later labor with the same user.
            oVUser.SortStyle = ValueListSortStyle.Ascending;

            //look for additional users currently attached to the labor entries on this workorder that are not in the
            //user pick list above
            foreach (GARRATO.GarroNex.BLL.WorkorderItem oWI in workorder.WorkorderItems)
            {
                // A user already assigned to labor but not in the list above, for example an
                // inactive one, is added greyed so the cell still shows a name. A user ID that is
                // not in usercache at all gets no entry.
                foreach (GARRATO.GarroNex.BLL.WorkorderItemLabor oLabor in oWI.Labors)
                {
                    if (oVUser.FindByDataValue(oLabor.UserID) == null)
                    {
                        //find it in the user list
                        foreach (GARRATO.GarroNex.BLL.UserListScheduleable.UserListScheduleableInfo oExtra in usercache)
                        {
                            if (oExtra.ID == oLabor.UserID)
                            {
                                ValueListItem vli = oVUser.ValueListItems.Add(oExtra.ID, oExtra.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
                                vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                            }
                        }
                    }
                }
            }

            this.gridLabor.DisplayLayout.Bands[0].Columns["Reporter"].ValueList = oVUser;
            // DropDownValidate with SuggestAppend lets the user type a name, which is completed
            // from and checked against this list.
            this.gridLabor.DisplayLayout.Bands[0].Columns["Reporter"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            this.gridLabor.DisplayLayout.Bands[0].Columns["Reporter"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            //
            //  TAXCODE 1
            //
            this.gridLabor.DisplayLayout.Bands[0].Columns["Taxable1"].ValueList = null;
            ValueList oVTax1 = new ValueList();
            oVTax1.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            foreach (GARRATO.GarroNex.BLL.TaxCodeList.TaxCodeListInfo oTax in taxcodecache)
            {
                // Unlike users and rates, every tax code is listed. Inactive codes are kept but
                // shown greyed, so existing values still display.
                ValueListItem vli = oVTax1.ValueListItems.Add(oTax.ID, oTax.Name);
                if (!oTax.Active) vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
            oVTax1.SortStyle = ValueListSortStyle.Ascending;
            this.gridLabor.DisplayLayout.Bands[0].Columns["Taxable1"].ValueList = oVTax1;
            this.gridLabor.DisplayLayout.Bands[0].Columns["Taxable1"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            this.gridLabor.DisplayLayout.Bands[0].Columns["Taxable1"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;

            //cleanup incase text or other are null
            Util.SetTextColumnsNullable(gridLabor);

            // Both flags are negated: the first argument is true when labor is not editable, and
            // the third is true when labor is not deletable.
            Util.SetAccessOnGrid(!bEditable, gridLabor, !bDeletable);
            // The flag is set only after every step above succeeds, so an exception earlier lets a
            // later InitializeLayout try again.
            m_laborLayoutCompleted = true;
        }

        /// <summary>
        /// Fill the service rate pick list of the labor grid
        /// </summary>
        private void FillRateValueList()
        {
            // The Description column holds the service rate ID, so its list maps rate IDs to rate
            // names.
            gridLabor.DisplayLayout.Bands[0].Columns["Description"].ValueList = null;
            ValueList oVRate = new ValueList();
            oVRate.ValueListItems.Add(Guid.Empty, Util.NoSelectionString);
            //only selectable service rates
            foreach (GARRATO.GarroNex.BLL.RatePickList.RatePickListInfo oRate in ratecache)
            {
                // A rate is offered only when it is both selectable and of the Service type.
                if (oRate.Selectable && oRate.RateType == GARRATO.GarroNex.BLL.RateTypes.Service)
                {
                    ValueListItem vli = oVRate.ValueListItems.Add(oRate.ID, oRate.Name);
                }
            }
            oVRate.SortStyle = ValueListSortStyle.Ascending;

            //rates already used on this workorder but not in the list above are shown greyed out
            foreach (GARRATO.GarroNex.BLL.WorkorderItem oWI in workorder.WorkorderItems)
            {
                foreach (GARRATO.GarroNex.BLL.WorkorderItemLabor oLabor in oWI.Labors)
                {
                    // A labor whose rate was not offered gets a greyed entry named from ratecache
                    // by its ID. This keeps its description visible, and a second labor with the
                    // same rate finds the entry already added.
                    if (oVRate.FindByDataValue(oLabor.ServiceRateID) == null)
                    {
                        ValueListItem vli = oVRate.ValueListItems.Add(oLabor.ServiceRateID, ratecache[oLabor.ServiceRateID].Name);
                        vli.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                    }
                }
            }

            gridLabor.DisplayLayout.Bands[0].Columns["Description"].ValueList = oVRate;
            gridLabor.DisplayLayout.Bands[0].Columns["Description"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            gridLabor.DisplayLayout.Bands[0].Columns["Description"].AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend;
        }

        void gridLabor_BeforeAutoSizeEdit(object sender, CancelableAutoSizeEditEventArgs e)
        {
            // Like the items grid, but the height is also limited. For example, a panel 400 high
            // with the cell at Y 100 gives a start and maximum height of 280.
            System.Drawing.Point pt = gridLabor.ActiveCell.GetUIElement().Rect.Location;
            e.StartWidth = panelLabor.Width - 5 - pt.X;
            e.StartHeight = panelLabor.Height - 20 - pt.Y;
            e.MaxHeight = e.StartHeight;
            e.MaxWidth = e.StartWidth;
        }

        void gridLabor_BeforeRowInsert(object sender, BeforeRowInsertEventArgs e)
        {
            if (workorder.Closed || workorder.ServiceCompleted)
            {
                return;
            }

            // The new labor is added to the active work order item, not to the workorder, and the
            // grid's insert is cancelled. The row is then set up by gridLabor_InitializeRow like
            // any other.
            GARRATO.GarroNex.BLL.WorkorderItemLabor oNewLabor = currentWorkorderItem.Labors.Add(currentWorkorderItem);
            e.Cancel = true;
            // Sets ccm in the same way gridLabor_SetRowAddBypass does.
            ccm = true;
        }

        void gridLabor_SetRowAddBypass(object sender, EventArgs e)
        {
            ccm = true;
        }

        void gridLabor_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Bank state is shown only when the bank column exists, so non-service work orders
            // skip this block and only get the broken-rule icons.
            if (gridLabor.DisplayLayout.Bands[0].Columns.Exists("_linkbankimage"))
            {
                // Assumes ServiceBankID always holds a Guid; Guid.Empty means the labor has not
                // been banked.
                if ((Guid)e.Row.Cells["ServiceBankID"].Value == Guid.Empty)
                {
                    //not banked yet
                    e.Row.Cells["_linkbankimage"].Appearance.Image = global::GarroNex.Properties.Resources.BankedServiceNew16;
                    // The bank button can be activated only on a labor that is saved and
                    // unchanged. New or edited rows are set to NoEdit until they are saved.
                    if (!((CSLA.BusinessBase)e.Row.ListObject).IsDirty && !((CSLA.BusinessBase)e.Row.ListObject).IsNew)
                    {
                        e.Row.Cells["_linkbankimage"].Activation = Activation.ActivateOnly;
                    }
                    else
                    {
                        e.Row.Cells["_linkbankimage"].Activation = Activation.NoEdit;
                    }
                }
                else
                {
                    //already banked, row is read only
                    e.Row.Activation = Activation.ActivateOnly;
                    e.Row.Cells["_linkbankimage"].Activation = Activation.NoEdit;
                    e.Row.Cells["_linkbankimage"].Appearance.Image = null;
                    e.Row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                }
            }

            // Runs for every row, whether or not the bank column exists.
            Util.GridShowBrokenRulesErrorIcons(e);
        }

        void gridLabor_MouseEnterElement(object sender, UIElementEventArgs e)
        {
            Util.GridShowBrokenRulesToolTip(e, toolTip1);
        }

        void gridLabor_AfterRowEvent(object sender, RowEventArgs e)
        {
        }

        /// <summary>
        /// Show the bank link column and put the current bank balance in its header tooltip
        /// when banking applies, otherwise hide it
        /// </summary>
        private void ShowBankColumn(UltraGrid grid)
        {
            // The column is added only once per grid. It is unbound, with an empty caption, and
            // fixed at 24 wide by equal width, minimum and maximum.
            if (!grid.DisplayLayout.Bands[0].Columns.Exists("_linkbankimage"))
            {
                grid.DisplayLayout.Bands[0].Columns.Add("_linkbankimage", "");
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.Caption = "";
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.Appearance.Image = global::GarroNex.Properties.Resources.BankedServiceNew16;
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.Appearance.ImageHAlign = HAlign.Center;
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Width = 24;
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].MinWidth = 24;
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].MaxWidth = 24;
            }

            Guid unitID = Guid.Empty;
            // An empty unit combo leaves unitID as Guid.Empty, which skips the unit branch below.
            if (cmbUnit.Value != null)
            {
                unitID = (Guid)cmbUnit.Value;
            }

            // A banking unit takes precedence, and its balance is shown instead of bankableResolved's.
            if (unitID != Guid.Empty && unitcache.Contains(unitID) && unitcache[unitID].UsesBanking)
            {
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Hidden = false;
                if (bankBalanceTooltip == null)
                {
                    // The balance is fetched only while bankBalanceTooltip is null, then reused
                    // for later calls until gridLabor_InitializeLayout clears it.
                    bankBalanceTooltip = GARRATO.GarroNex.BLL.ServiceBankCurrentBalanceFetcher.GetItem(unitID, GARRATO.GarroNex.BLL.RootObjectTypes.Unit).DisplayBalances;
                }
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.ToolTipText = bankBalanceTooltip;
                return;
            }

            // Reached only when the unit does not bank. The balance is fetched for
            // bankableResolved by its own ID and root object type.
            if (bankableResolved != null)
            {
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Hidden = false;
                if (bankBalanceTooltip == null)
                {
                    // Shares the same bankBalanceTooltip cache as the unit branch, so whichever
                    // branch fills it first supplies the text until it is cleared.
                    bankBalanceTooltip = GARRATO.GarroNex.BLL.ServiceBankCurrentBalanceFetcher.GetItem(bankableResolved.ID, bankableResolved.RootObjectType).DisplayBalances;
                }
                grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.ToolTipText = bankBalanceTooltip;
                return;
            }

            // When neither the unit nor bankableResolved applies, the column stays hidden and its tooltip is
            // cleared.
            grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Hidden = true;
            // Blanks the tooltip, but bankBalanceTooltip itself is left as it is.
            grid.DisplayLayout.Bands[0].Columns["_linkbankimage"].Header.ToolTipText = "";
        }

        #endregion Labor grid events
    }
}
