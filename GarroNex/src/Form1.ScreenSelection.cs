/*
 * Routes a side-bar choice, made of a group key and an item key, to the screen shown in the main
 * window's client panel. The single method first compares the requested pair with the last pair it
 * stored and then records the new pair. It picks a screen through a switch on the group key, with
 * a nested switch on the item key, and then sets the window title, swaps which screen is visible
 * and closes any open flyout pane. Most items open a named list in one shared grid screen, and a
 * few open dedicated screens. Each screen is created once inside clientFillPanel and kept in a
 * form field for reuse.
 */
using System;
using System.Drawing;
using System.Threading;
using GARRATO.GarroNex.BLL;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinExplorerBar;
namespace GarroNex
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Shows the screen for a side-bar group and item in the main area, creating it on first
        /// use and reusing it afterwards. Returns false only for an unknown group key; in that case
        /// SecurityGroupToView and SecurityGroupToViewDesc already hold the new keys, so the same pair asked again with useCache true
        /// returns true without showing anything. A null groupKey also ends in the default branch.
        /// </summary>
        internal bool SelectServiceNodeToLoad(string groupKey, string itemKey, bool useCache)
        {
            // With useCache false the last-shown keys are cleared, so the early return below
            // cannot fire and the screen is rebuilt even when the same group and item are picked
            // again.
            if (!useCache)
            {
                // Both stored keys become empty strings, not null. A call whose group key and item
                // key are both empty therefore matches them straight away and returns true, even
                // with useCache false, instead of reaching the default branch. For example, ("",
                // "", false) clears the keys, then finds "" == "" twice and takes the early
                // return.
                SecurityGroupToView = "";
                SecurityGroupToViewDesc = "";
            }
            // Picking the same group and item twice in a row with useCache true is a no-op that
            // still reports success.
            if (groupKey == SecurityGroupToView && itemKey == SecurityGroupToViewDesc)
            {
                // This return also skips the wait cursor, the title update, the visibility swap
                // and the flyout close that follow, so the window is left exactly as the previous
                // call set it.
                return true;
            }
            // The keys are stored before the switch runs, so a later branch that fails or does
            // nothing still counts as the current selection for the early return above.
            SecurityGroupToView = groupKey;
            SecurityGroupToViewDesc = itemKey;
            // Cursor.Current is left as set here; the method never restores it.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // Holds the screen that was showing before this call so it can be hidden once the new
            // one is visible.
            System.Windows.Forms.Form c = ActiveSubForm;
            // The shared grid screen is created once and serves every list-based item. It takes
            // the dock and size of clientFillPanel and is hosted inside it as a child control rather than as a
            // separate window, which is why TopLevel must be false before Parent is set.
            if (frmMainGrid == null)
            {
                // The grid is created here, before the group is known, so it exists even when the
                // chosen group goes on to show a different screen. Every later branch that uses
                // frmMainGrid relies on this and does no null check of its own.
                frmMainGrid = new MainGrid();
                frmMainGrid.Dock = clientFillPanel.Dock;
                // The size is copied only when the grid is created. This method never resizes the
                // grid again, even if the panel's size changes later.
                frmMainGrid.Size = clientFillPanel.Size;
                // Windows Forms raises an ArgumentException when a form that is still top-level is
                // added to a control, so this line must come before the Parent assignment.
                frmMainGrid.TopLevel = false;
                // Setting Parent adds the grid to the panel's controls, but the form is not shown
                // yet. It becomes visible only in the swap step near the end, and only when it is
                // the new front screen.
                frmMainGrid.Parent = clientFillPanel;
            }
            // Every branch that fills in a missing item key reads the group that is currently
            // selected in this bar, not the groupKey argument. The two are assumed to match.
            var explorerBar = this.explorerBar;
            // A null group key is turned into an empty string so the patterns can compare it. Each
            // case compares with ==, which is an ordinal, case-sensitive string comparison, so
            // "glcust" would not match "glCust". No case matches an empty string.
            switch (groupKey ?? "")
            {
                // Most list groups follow the same two steps: fill in itemKey from the bar when it
                // is empty, then map itemKey to a list name for the shared grid. Item keys are
                // unique only within one group. ExplorerBarItem_1 opens GenAppointment here but
                // GenWorkorderQuote under glSchedule.
                case var groupCase0 when groupCase0 == "GarroNex_0":
                    {
                        // An empty item key means only a group was picked. The first visible item
                        // in the selected group is then checked and its key is used. If no item is
                        // visible, itemKey stays empty, no inner case matches, and the previous
                        // screen stays in front.
                        if ("" == itemKey)
                        {
                            // loopTo is Count - 1, so every index from 0 upward is visited. When
                            // the selected group has no items, loopTo is -1 and the body never
                            // runs, leaving itemKey empty.
                            for (int i = 0, loopTo = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo; i++)
                            {
                                // Hidden items are skipped. For example, if item 0 is hidden and
                                // items 1 and 2 are visible, index 1 is checked and its key is
                                // used.
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    // The check-state event is turned off around the programmatic
                                    // check so that it does not raise a second, nested navigation.
                                    // It is turned back on right after.
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    // The key is read from the item that was just checked, so the
                                    // inner switch below works on the same item that the bar now
                                    // shows as checked.
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    // Only the first visible item is taken, and the loop ends
                                    // here.
                                    break;
                                }
                            }
                        }

                        // An item key that matches no case leaves ActiveSubForm unchanged. The call still
                        // goes on to update the title and return true.
                        switch (itemKey ?? "")
                        {
                            // In this group the first item key is GarroNex_0, the same text as the
                            // group key. The other groups number their first item
                            // ExplorerBarItem_0 instead.
                            case var case1 when case1 == "GarroNex_0":
                                {
                                    // ActiveSubForm is set before ShowList runs, so the grid is
                                    // already the recorded front screen while its list loads. It
                                    // is made visible only after the outer switch ends.
                                    ActiveSubForm = frmMainGrid;
                                    // useCache is passed on unchanged, so the grid receives the
                                    // same caching choice that the caller made for this selection.
                                    frmMainGrid.ShowList("GenSchedule", useCache);
                                    break;
                                }

                            case var case2 when case2 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // Each of the five cases in this group makes the shared grid
                                    // the front screen. They differ only in the list name handed
                                    // to ShowList.
                                    frmMainGrid.ShowList("GenAppointment", useCache);
                                    break;
                                }

                            case var case3 when case3 == "ExplorerBarItem_2":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenSchedulePreAppointments", useCache);
                                    break;
                                }

                            case var case4 when case4 == "ExplorerBarItem_3":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // GenCalendarEvent is also opened by the glCalendar group, so
                                    // two different side-bar choices lead to the same grid list.
                                    frmMainGrid.ShowList("GenCalendarEvent", useCache);
                                    break;
                                }

                            case var case5 when case5 == "ExplorerBarItem_4":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenUnit", useCache);
                                    break;
                                }
                        }

                        // This break leaves the outer switch and moves on to the title step. The
                        // breaks inside the inner cases only leave the inner switch.
                        break;
                    }

                // glSchedule maps nine item keys, ExplorerBarItem_0 through ExplorerBarItem_8, to
                // work order, parts request and project lists in the shared grid.
                case var groupCase1 when groupCase1 == "glSchedule":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo1 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo1; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        // An item key that no case in this group names, such as ExplorerBarItem_9,
                        // falls out of this inner switch with the previous screen still in front.
                        switch (itemKey ?? "")
                        {
                            case var case6 when case6 == "ExplorerBarItem_0":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // Every list in this group goes through the same grid
                                    // instance. Switching between items here only changes the list
                                    // name that the grid is asked to show.
                                    frmMainGrid.ShowList("GenWorkorder", useCache);
                                    break;
                                }

                            case var case7 when case7 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWorkorderQuote", useCache);
                                    break;
                                }

                            case var case8 when case8 == "ExplorerBarItem_2":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWorkorderItem", useCache);
                                    break;
                                }

                            case var case9 when case9 == "ExplorerBarItem_3":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWorkorderCategory", useCache);
                                    break;
                                }

                            case var case10 when case10 == "ExplorerBarItem_4":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWorkorderStatus", useCache);
                                    break;
                                }

                            case var case11 when case11 == "ExplorerBarItem_5":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWorkorderType", useCache);
                                    break;
                                }

                            case var case12 when case12 == "ExplorerBarItem_6":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_6 and ExplorerBarItem_7 open the parts
                                    // request list and its status list, which sit between the work
                                    // order lists and the project list.
                                    frmMainGrid.ShowList("GenPartsRequest", useCache);
                                    break;
                                }

                            case var case13 when case13 == "ExplorerBarItem_7":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenPartsRequestStatus", useCache);
                                    break;
                                }

                            case var case14 when case14 == "ExplorerBarItem_8":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_8 is the last key this group handles. A
                                    // higher key from the bar matches nothing here.
                                    frmMainGrid.ShowList("GenProject", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // glMaster maps ten item keys, ExplorerBarItem_0 through ExplorerBarItem_9, to
                // customer, contract and warranty lists.
                case var groupCase2 when groupCase2 == "glMaster":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo2 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo2; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            case var case15 when case15 == "ExplorerBarItem_0":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // GenCustomer is also opened by the item keyed glHR in the
                                    // glHR group.
                                    frmMainGrid.ShowList("GenCustomer", useCache);
                                    break;
                                }

                            case var case16 when case16 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomerServiceHistory", useCache);
                                    break;
                                }

                            case var case17 when case17 == "ExplorerBarItem_2":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenContract", useCache);
                                    break;
                                }

                            case var case18 when case18 == "ExplorerBarItem_3":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // Contract alerts sit next to the contract list, and customer
                                    // alerts are opened separately by ExplorerBarItem_8 further
                                    // down.
                                    frmMainGrid.ShowList("GenContractAlert", useCache);
                                    break;
                                }

                            case var case19 when case19 == "ExplorerBarItem_4":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenWarranty", useCache);
                                    break;
                                }

                            case var case20 when case20 == "ExplorerBarItem_5":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomerGroup", useCache);
                                    break;
                                }

                            case var case21 when case21 == "ExplorerBarItem_6":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomerRating", useCache);
                                    break;
                                }

                            case var case22 when case22 == "ExplorerBarItem_7":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomerType", useCache);
                                    break;
                                }

                            case var case23 when case23 == "ExplorerBarItem_8":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_8 opens GenCustomerAlert. The case after it
                                    // repeats the rating list rather than continuing the customer
                                    // lists.
                                    frmMainGrid.ShowList("GenCustomerAlert", useCache);
                                    break;
                                }

                            // ExplorerBarItem_6 and ExplorerBarItem_9 both open the same list.
                            case var case24 when case24 == "ExplorerBarItem_9":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomerRating", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // glService maps eight item keys, ExplorerBarItem_0 through ExplorerBarItem_7, to
                // inventory, vendor and category lists.
                case var groupCase3 when groupCase3 == "glService":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo3 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo3; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            case var case25 when case25 == "ExplorerBarItem_0":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // GenInventory is also opened by ExplorerBarItem_0 in the glHR
                                    // group.
                                    frmMainGrid.ShowList("GenInventory", useCache);
                                    break;
                                }

                            case var case26 when case26 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenInventoryInout", useCache);
                                    break;
                                }

                            case var case27 when case27 == "ExplorerBarItem_2":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // GenVendor is also opened by ExplorerBarItem_1 in the glHR
                                    // group.
                                    frmMainGrid.ShowList("GenVendor", useCache);
                                    break;
                                }

                            case var case28 when case28 == "ExplorerBarItem_3":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenInventoryManufacturer", useCache);
                                    break;
                                }

                            case var case29 when case29 == "ExplorerBarItem_4":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenInventoryVendorLink", useCache);
                                    break;
                                }

                            case var case30 when case30 == "ExplorerBarItem_5":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenInventoryCategory", useCache);
                                    break;
                                }

                            case var case31 when case31 == "ExplorerBarItem_6":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_6 opens the parts inventory category list,
                                    // which is separate from the inventory category list opened by
                                    // ExplorerBarItem_5.
                                    frmMainGrid.ShowList("GenPartsInventoryCategory", useCache);
                                    break;
                                }

                            // ExplorerBarItem_6 and ExplorerBarItem_7 both open the same list.
                            case var case32 when case32 == "ExplorerBarItem_7":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenPartsInventoryCategory", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // glParts maps eight item keys, ExplorerBarItem_0 through ExplorerBarItem_7, to
                // user, group, trade and technician lists.
                case var groupCase4 when groupCase4 == "glParts":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo4 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo4; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            case var case33 when case33 == "ExplorerBarItem_0":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenUser", useCache);
                                    break;
                                }

                            case var case34 when case34 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenGroup", useCache);
                                    break;
                                }

                            case var case35 when case35 == "ExplorerBarItem_2":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenTrade", useCache);
                                    break;
                                }

                            case var case36 when case36 == "ExplorerBarItem_3":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // The technician lists run from ExplorerBarItem_3 to
                                    // ExplorerBarItem_7: the technician list itself, pay rates,
                                    // titles, schedules and commissions.
                                    frmMainGrid.ShowList("GenTechnician", useCache);
                                    break;
                                }

                            case var case37 when case37 == "ExplorerBarItem_4":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenTechnicianPayrate", useCache);
                                    break;
                                }

                            case var case38 when case38 == "ExplorerBarItem_5":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenTechnicianTitle", useCache);
                                    break;
                                }

                            case var case39 when case39 == "ExplorerBarItem_6":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenTechnicianSchedule", useCache);
                                    break;
                                }

                            case var case40 when case40 == "ExplorerBarItem_7":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_7 is the last key handled in this group.
                                    frmMainGrid.ShowList("GenTechCommission", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // This group always shows the schedule view, whatever the item key. The date
                // navigator dateNavigator is rebound to that view's scheduler on every visit, not only when
                // the view is first created.
                case var groupCase5 when groupCase5 == "glCust":
                    {
                        // The schedule view is created on the first visit to glCust only and then
                        // kept in frmMainSchedule. It is hosted in the same panel and set up the
                        // same way as the grid.
                        if (frmMainSchedule is null)
                        {
                            frmMainSchedule = new ScheduleFormEx();
                            frmMainSchedule.Dock = clientFillPanel.Dock;
                            frmMainSchedule.Size = clientFillPanel.Size;
                            frmMainSchedule.TopLevel = false;
                            frmMainSchedule.Parent = clientFillPanel;
                        }

                        ActiveSubForm = frmMainSchedule;
                        // The navigator is pointed at the view's schedule control before it is
                        // handed to the view, so the view receives a navigator that is already
                        // tied to its own scheduler.
                        dateNavigator.SchedulerControl = frmMainSchedule.ScheduleControl;
                        frmMainSchedule.DateNav = dateNavigator;
                        break;
                    }

                // glHR handles only three item keys, and one of them is spelled the same as the
                // group key.
                case var groupCase6 when groupCase6 == "glHR":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo5 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo5; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            // The lists in this group reuse names that glMaster and glService also
                            // reach: GenCustomer, GenInventory and GenVendor.
                            case var case41 when case41 == "glHR":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenCustomer", useCache);
                                    break;
                                }

                            case var case42 when case42 == "ExplorerBarItem_0":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenInventory", useCache);
                                    break;
                                }

                            case var case43 when case43 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("GenVendor", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // glCalendar handles a single item key, glCalendar. Any other key, including one
                // the auto-pick loop finds, leaves the previous screen in front while the title
                // still changes.
                case var groupCase7 when groupCase7 == "glCalendar":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo6 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo6; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            case var case49 when case49 == "glCalendar":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // This is the same calendar-event list that ExplorerBarItem_3
                                    // opens in the first group.
                                    frmMainGrid.ShowList("GenCalendarEvent", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // This group ignores the item key and always shows the same list.
                case var groupCase8 when groupCase8 == "glNotify":
                    {
                        // No auto-pick loop runs for this group, so no side-bar item is checked by
                        // this method.
                        ActiveSubForm = frmMainGrid;
                        frmMainGrid.ShowList("glNotification", useCache);
                        break;
                    }

                // GarroNex_1 mixes grid lists with two dedicated notification screens. It is also
                // the only group whose title is built from the user name rather than the localized
                // group text.
                case var groupCase9 when groupCase9 == "GarroNex_1":
                    {
                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo7 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo7; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            case var case50 when case50 == "ExplorerBarItem_9":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // The text GarroNex_0 here is handed to the grid only as a
                                    // list name. It is the same text used elsewhere as a group key
                                    // and as an item key.
                                    frmMainGrid.ShowList("GarroNex_0", useCache);
                                    break;
                                }

                            // The same delivery-log form CurrentNotifyDeliveryLogsForm is shared with the administration
                            // group. AdminMode is set on every visit because the other group may
                            // have left it in the other mode.
                            case var case51 when case51 == "NotifySubscriptions":
                                {
                                    // The subscriptions form is created on the first visit only.
                                    // Later visits reuse the instance, so any state it holds
                                    // carries over from one visit to the next.
                                    if (CurrentNotifySubscriptionsForm is null)
                                    {
                                        CurrentNotifySubscriptionsForm = new NotifySubscriptionsForm();
                                        CurrentNotifySubscriptionsForm.Dock = clientFillPanel.Dock;
                                        CurrentNotifySubscriptionsForm.Size = clientFillPanel.Size;
                                        CurrentNotifySubscriptionsForm.TopLevel = false;
                                        CurrentNotifySubscriptionsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentNotifySubscriptionsForm;
                                    break;
                                }

                            case var case52 when case52 == "NotifyDeliveryLog":
                                {
                                    // Whichever of this group or glAcctg is visited first creates
                                    // the delivery-log form, and the other group reuses it.
                                    if (CurrentNotifyDeliveryLogsForm is null)
                                    {
                                        CurrentNotifyDeliveryLogsForm = new NotifyDeliveryLogsForm();
                                        CurrentNotifyDeliveryLogsForm.Dock = clientFillPanel.Dock;
                                        CurrentNotifyDeliveryLogsForm.Size = clientFillPanel.Size;
                                        CurrentNotifyDeliveryLogsForm.TopLevel = false;
                                        CurrentNotifyDeliveryLogsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentNotifyDeliveryLogsForm;
                                    // AdminMode is set after the form becomes ActiveSubForm but
                                    // before the swap step at the end makes it visible.
                                    CurrentNotifyDeliveryLogsForm.AdminMode = false;
                                    break;
                                }

                            // In this group ExplorerBarItem_8 opens glAcctgAccts, while under
                            // glAcctg the same key opens glAdmRestoreLog.
                            case var case53 when case53 == "ExplorerBarItem_8":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("glAcctgAccts", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                case var groupCase10 when groupCase10 == "glAcctg":
                    {
                        // Global settings (ExplorerBarItem_4) need the global right: below 2 a
                        // request for it is turned into an empty key, and the first visible item
                        // is picked instead.
                        string CurrentUserTypeIndicator = "Object.Global";
                        // The right is looked up for this one fixed name on every visit to the
                        // group, before the item key is used.
                        var CC = AyaBizUtils.Right(CurrentUserTypeIndicator);
                        // For example, with a value of 1 and itemKey ExplorerBarItem_4, itemKey
                        // becomes empty. With a value of 2 or more, or with any other item key,
                        // itemKey is kept as given.
                        if (CC < 2)
                        {
                            if (itemKey == "ExplorerBarItem_4")
                            {
                                // The key is cleared instead of returning, so the request goes on
                                // through the auto-pick loop and still shows a screen from this
                                // group.
                                itemKey = "";
                            }
                        }

                        if ("" == itemKey)
                        {
                            for (int i = 0, loopTo8 = explorerBar.SelectedGroup.Items.Count - 1; i <= loopTo8; i++)
                            {
                                if (explorerBar.SelectedGroup.Items[i].Visible)
                                {
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                                    explorerBar.SelectedGroup.Items[i].Checked = true;
                                    itemKey = explorerBar.SelectedGroup.Items[i].Key;
                                    explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                                    break;
                                }
                            }
                        }

                        switch (itemKey ?? "")
                        {
                            // The cases in this group are not in numeric order, so find a key by
                            // its text rather than by its position.
                            case var case54 when case54 == "ExplorerBarItem_4":
                                {
                                    // The settings form receives Util.GlobalSettings only when it
                                    // is first created. Later visits show the same form without
                                    // handing the settings to it again.
                                    if (CurrentGlobalSettingsForm is null)
                                    {
                                        CurrentGlobalSettingsForm = new GlobalSettingsForm();
                                        // The settings object is handed over before the form is
                                        // placed in the panel. Later visits show the form as it
                                        // already stands.
                                        CurrentGlobalSettingsForm.GlobalSettingToEdit = Util.GlobalSettings;
                                        CurrentGlobalSettingsForm.Dock = clientFillPanel.Dock;
                                        CurrentGlobalSettingsForm.Size = clientFillPanel.Size;
                                        CurrentGlobalSettingsForm.TopLevel = false;
                                        CurrentGlobalSettingsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentGlobalSettingsForm;
                                    break;
                                }

                            case var case55 when case55 == "ExplorerBarItem_0":
                                {
                                    // Regions, locales, customizable objects and security groups
                                    // each have a dedicated form. Each one is built like the grid,
                                    // kept in its own field and reused.
                                    if (CurrentRegionsForm is null)
                                    {
                                        CurrentRegionsForm = new RegionsForm();
                                        CurrentRegionsForm.Dock = clientFillPanel.Dock;
                                        CurrentRegionsForm.Size = clientFillPanel.Size;
                                        CurrentRegionsForm.TopLevel = false;
                                        CurrentRegionsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentRegionsForm;
                                    break;
                                }

                            case var case56 when case56 == "ExplorerBarItem_1":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_1 opens the glSecTrades list in the shared
                                    // grid rather than a dedicated form.
                                    frmMainGrid.ShowList("glSecTrades", useCache);
                                    break;
                                }

                            case var case57 when case57 == "ExplorerBarItem_9":
                                {
                                    if (CurrentLocalesForm is null)
                                    {
                                        // ExplorerBarItem_9 in this group opens the locales form,
                                        // although under glMaster and GarroNex_1 the same key
                                        // opens grid lists.
                                        CurrentLocalesForm = new LocalesForm();
                                        CurrentLocalesForm.Dock = clientFillPanel.Dock;
                                        CurrentLocalesForm.Size = clientFillPanel.Size;
                                        CurrentLocalesForm.TopLevel = false;
                                        CurrentLocalesForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentLocalesForm;
                                    break;
                                }

                            case var case58 when case58 == "ExplorerBarItem_7":
                                {
                                    if (CurrentCustomizableObjectsForm is null)
                                    {
                                        CurrentCustomizableObjectsForm = new CustomizableObjectsForm();
                                        CurrentCustomizableObjectsForm.Dock = clientFillPanel.Dock;
                                        CurrentCustomizableObjectsForm.Size = clientFillPanel.Size;
                                        CurrentCustomizableObjectsForm.TopLevel = false;
                                        CurrentCustomizableObjectsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentCustomizableObjectsForm;
                                    break;
                                }

                            case var case59 when case59 == "ExplorerBarItem_5":
                                {
                                    if (CurrentSecurityGroupsForm is null)
                                    {
                                        // ExplorerBarItem_5 opens the dedicated security groups
                                        // form, while ExplorerBarItem_6 below opens the
                                        // glSecGroups list in the grid.
                                        CurrentSecurityGroupsForm = new SecurityGroupsForm();
                                        CurrentSecurityGroupsForm.Dock = clientFillPanel.Dock;
                                        CurrentSecurityGroupsForm.Size = clientFillPanel.Size;
                                        CurrentSecurityGroupsForm.TopLevel = false;
                                        CurrentSecurityGroupsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentSecurityGroupsForm;
                                    break;
                                }

                            case var case60 when case60 == "ExplorerBarItem_6":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("glSecGroups", useCache);
                                    break;
                                }

                            case var case61 when case61 == "NotifyDeliveryLog":
                                {
                                    // This is the delivery-log instance shared with GarroNex_1. If
                                    // GarroNex_1 created it earlier, it is reused here and only
                                    // AdminMode changes.
                                    if (CurrentNotifyDeliveryLogsForm is null)
                                    {
                                        CurrentNotifyDeliveryLogsForm = new NotifyDeliveryLogsForm();
                                        CurrentNotifyDeliveryLogsForm.Dock = clientFillPanel.Dock;
                                        CurrentNotifyDeliveryLogsForm.Size = clientFillPanel.Size;
                                        CurrentNotifyDeliveryLogsForm.TopLevel = false;
                                        CurrentNotifyDeliveryLogsForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                                    }

                                    ActiveSubForm = CurrentNotifyDeliveryLogsForm;
                                    CurrentNotifyDeliveryLogsForm.AdminMode = true;
                                    break;
                                }

                            // In this group NotifySubscriptions opens the glLogsActivity list in
                            // the grid, not the subscriptions form used under GarroNex_1.
                            case var case62 when case62 == "NotifySubscriptions":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    frmMainGrid.ShowList("glLogsActivity", useCache);
                                    break;
                                }

                            case var case63 when case63 == "ExplorerBarItem_8":
                                {
                                    ActiveSubForm = frmMainGrid;
                                    // ExplorerBarItem_8 opens glAdmRestoreLog, the last case in
                                    // this group.
                                    frmMainGrid.ShowList("glAdmRestoreLog", useCache);
                                    break;
                                }
                        }

                        break;
                    }

                // glCRM ignores the item key and always shows the dashboard. Like glNotify, it
                // runs no auto-pick loop and checks no side-bar item.
                case var groupCase11 when groupCase11 == "glCRM":
                    {
                        // The dashboard is created on the first visit only and then kept in
                        // CurrentDashboardForm for later visits.
                        if (CurrentDashboardForm is null)
                        {
                            CurrentDashboardForm = new DashboardForm();
                            CurrentDashboardForm.Dock = clientFillPanel.Dock;
                            CurrentDashboardForm.Size = clientFillPanel.Size;
                            CurrentDashboardForm.TopLevel = false;
                            CurrentDashboardForm.Parent = (System.Windows.Forms.Control)clientFillPanel;
                        }

                        ActiveSubForm = CurrentDashboardForm;
                        break;
                    }

                default:
                    {
                        // By this point the shared grid has already been created, even though this
                        // path shows nothing and skips the title, visibility and flyout steps.
                        return false;
                    }
            }

            // For every group except GarroNex_1, the title comes from the localized text for the
            // group key with "Option" removed. For GarroNex_1, the title is the name of the current
            // thread's user instead.
            if (groupKey != "GarroNex_1")
            {
                // groupKey cannot be null here, because a null key reaches the default branch and
                // returns. Replace removes every occurrence of "Option", so a key such as glCust,
                // which has none, is looked up as glCust itself. The text " - GarroNex_0" is
                // always appended after the looked-up text.
                Text = Util._ControlText.GetLocalizedText(groupKey.Replace("Option", "")) + " - GarroNex_0";
            }
            else
            {
                // The name comes from the principal attached to the calling thread.
                Text = System.Threading.Thread.CurrentPrincipal.Identity.Name + " - GarroNex_0";
            }

            // The new screen is made visible before the old one is hidden, so the main area is not
            // left empty in between. When the two are the same object, nothing is toggled.
            if (ReferenceEquals(ActiveSubForm, c) == false)
            {
                ActiveSubForm.Visible = true;
                // On the first selection there is no previous screen, so nothing is hidden.
                if (c is object)
                {
                    c.Visible = false;
                }
                else
                {
                    c = ActiveSubForm;
                }
            }

            // ActiveMdiChildManager is cleared only when the grid is the screen in front. It is
            // left as it is for every other screen.
            if (ReferenceEquals(ActiveSubForm, frmMainGrid))
            {
                // This runs whenever the grid is in front, including when the same grid stays in
                // front across two list changes.
                toolbarsManager.ActiveMdiChildManager = null;
            }

            // If a flyout pane is open, it is closed so the newly shown screen is not covered.
            if (dockManager.FlyoutPane is object)
            {
                dockManager.FlyIn();
            }

            // Callers can tell from the result only whether the group key was recognised, not
            // whether a new screen was actually shown.
            return true;
        }
    }
}
