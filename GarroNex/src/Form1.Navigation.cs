/*
 * Runs Form1's navigation pane, its background notification polling, the work order search box and
 * the main toolbar. Explorer bar group changes, item checks and selections in the three tree
 * groups all end in SelectAndPrepGroup with a group key and an item key, and GetNavigationTitle
 * builds the docked pane's tab text from the same selection. A timer handler generates preventive
 * maintenance work orders and delivers notifications on single-user connections. It then polls
 * pop-up notifications and shows a desktop alert only for IDs not yet in popUpIdList. The toolbar
 * handler dispatches on tool keys, and its recently-used list is refilled from AyaBizUtils.MRU
 * before each dropdown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using System.Security.Principal;
using Infragistics.Win.UltraWinDock;
using GARRATO.GarroNex.BLL;
using GARRATO.WinForm;
using System.Timers;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Text;
using System.Collections.Generic;

namespace GarroNex {
	public partial class Form1 : System.Windows.Forms.Form {
		#region Nav Pane event handlers
        /// <summary>
        /// Expands every node of the trees in the three tree groups, each tree being the first
        /// control in its group's container. busy is set only after all three are expanded, so any
        /// later call finds it true and returns at once.
        /// </summary>
        public void ForceNavPaneTreesUpdate() {
            if (busy)
                return;
            var tree = (Infragistics.Win.UltraWinTree.UltraTree)explorerBar.Groups[global::A.W.A(19821)].Container.Controls[0];
            tree.ExpandAll();
            tree = (Infragistics.Win.UltraWinTree.UltraTree)explorerBar.Groups[global::A.W.A(57311)].Container.Controls[0];
            tree.ExpandAll();
            tree = (Infragistics.Win.UltraWinTree.UltraTree)explorerBar.Groups[global::A.W.A(57342)].Container.Controls[0];
            tree.ExpandAll();
            busy = true;
        }
        /// <summary>
        /// Picks the item key to load for the newly selected group. Tree groups use the selected
        /// node, or select the first node if there is none. Item groups use the first checked item,
        /// and a group with no checked item loads with an empty key.
        /// </summary>
        private void OnNavGroupChanged(object sender, Infragistics.Win.UltraWinExplorerBar.GroupEventArgs e) {
            if (e.Group.Key == global::A.W.A(19821) || e.Group.Key == global::A.W.A(57311) || e.Group.Key == global::A.W.A(57342)) {
                var tree = (Infragistics.Win.UltraWinTree.UltraTree)explorerBar.Groups[e.Group.Key].Container.Controls[0];
                tree.ExpandAll();
                //nothing selected? Then select the first one.
                if (tree.SelectedNodes.Count < 1) {
                    // A tree group is expected to hold at least one node here. After setting the
                    // selection, this path returns without calling SelectAndPrepGroup itself.
                    tree.Nodes[0].Selected = true;
                    return;
                }
                //load the stuff
                SelectAndPrepGroup(e.Group.Key, tree.SelectedNodes[0].Key);
                return;
            }
            // Only the first checked item counts; the loop returns as soon as it has loaded one.
            foreach (Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem item in e.Group.Items) {
                if (item.Checked) {
                    SelectAndPrepGroup(e.Group.Key, item.Key);
                    return;
                }
            }
            //load nothing
            SelectAndPrepGroup(e.Group.Key, "");
        }
		/// <summary>
		/// Title of the current navigation selection
		/// </summary>
		private string GetNavigationTitle(){
			// With no group selected, the title is the fixed text from A.W.A(39771), the same text
			// used as the alert footer below.
			if (explorerBar.SelectedGroup == null) return global::A.W.A(39771);
			var group = explorerBar.SelectedGroup;
			var title = group.Text;
			// For the three tree groups the title is the group text, a separator, then the
			// selected node's text. When nothing is selected it falls back to the first node's
			// text, which needs the tree to have at least one node.
			if (group.Key == global::A.W.A(19821) || group.Key == global::A.W.A(57311) || group.Key == global::A.W.A(57342)) {
				var tree = (Infragistics.Win.UltraWinTree.UltraTree)group.Container.Controls[0];
				if (tree.SelectedNodes.Count > 0)
					title += global::A.W.A(9762) + tree.SelectedNodes[0].Text;
				else
					title += global::A.W.A(9762) + tree.Nodes[0].Text;
			}
			else if(group.Key==global::A.W.A(34836)){
				// This group's title carries the selection start and end of dateNavigator, joined by the
				// same separator the other groups use.
				title = title + global::A.W.A(13449) + dateNavigator.SelectionStart.ToString() + global::A.W.A(9762) + dateNavigator.SelectionEnd.ToString();
			}else{
				// Appends the first checked item's text and returns. If no item is checked, the
				// title is the group text alone.
				foreach(var item in group.Items){
					if(item.Checked){
						title=title+global::A.W.A(9762)+item.Text;
						return title;
					}
				}
			}
			return title;
		}
		/// <summary>
		/// Opens the user's wiki page instead of changing the item
		///</summary>
        private void OnNavItemChanging(object sender, Infragistics.Win.UltraWinExplorerBar.CancelableItemEventArgs e) {
            // This key's item opens the current user's wiki page. Setting Cancel leaves the
            // previous item in place, so the check-state handler never loads a group for it. The
            // toolbar tool with the same key opens the global wiki page instead.
            if (e.Item.Key == global::A.W.A(4828)) {
                Util.OpenWikiPage(RootObjectTypes.User, User.CurrentThreadUserID, false);
                e.Cancel = true;
            }
        }
        /// <summary>
        /// Only the item that becomes checked triggers a load; unchecking an item does nothing
        /// here.
        /// </summary>
        private void OnNavItemCheckStateChanged(object sender, Infragistics.Win.UltraWinExplorerBar.ItemEventArgs e) {
            if (e.Item.Checked) {
                SelectAndPrepGroup(e.Item.Group.Key, e.Item.Key);
            }
        }
        private void OnFirstNavTreeAfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e) {
            // Selection events also fire for nodes leaving the selection; those are skipped, and
            // only a node that is now selected is loaded under this tree's group key.
            if (!e.NewSelections[0].Selected)
                return;
            SelectAndPrepGroup(global::A.W.A(19821), e.NewSelections[0].Key);
        }
        private void OnSecondNavTreeAfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e) {
            if (!e.NewSelections[0].Selected)
                return;
            SelectAndPrepGroup(global::A.W.A(57311), e.NewSelections[0].Key);
        }
        private void OnThirdNavTreeAfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e) {
            if (!e.NewSelections[0].Selected)
                return;
            SelectAndPrepGroup(global::A.W.A(57342), e.NewSelections[0].Key);
        }
		#endregion
		#region OnUpdateTimer
		/// <summary>
		/// On a single user connection generate preventive maintenance work orders
		/// and deliver notifications, then pop up any new notifications for the user
		/// </summary>
        private void OnUpdateTimerElapsed(object sender, ElapsedEventArgs e) {
            // The timer is stopped for the whole pass so a slow generation or delivery run cannot
            // overlap the next tick; it is restarted at the end, or before a generation or delivery
            // exception propagates.
            startupTimer.Stop();
            // Generation and delivery run only on a single-user connection; the pop-up check
            // further down runs on every tick either way.
            if (AyaBizUtils.GarroNexConnectionSetting.SingleUserConnection) {
                try {
                    // AyaBizUtils.TG is true only while generation and delivery run, because the
                    // finally block clears it on both success and failure.
                    AyaBizUtils.TG = true;
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    Status(global::A.W.A(73950));
                    GenProcessPM.GeneratePMWorkorders();
                    // Both delivery passes are skipped when notifications are off in global
                    // settings, but preventive maintenance generation still runs.
                    if (Util.GlobalSettings.UseNotification) {
                        Status(global::A.W.A(74005));
                        GenProcessDeliveries.DeliverNotifications();
                        Status(global::A.W.A(74070));
                        GenProcessClientNotifications.DeliverNotifications();
                    }
                }
                catch {
                    System.Windows.Forms.Cursor.Current = Cursors.Default;
                    // On failure the timer is restarted on the 5-minute interval before the
                    // exception is rethrown, so polling continues after the error surfaces.
                    startupTimer.Interval = 300000d;
                    startupTimer.Start();
                    throw;
                }
                finally {
                    AyaBizUtils.TG = false;
                }
                // The completion status with the current working time appears only when no
                // exception was thrown.
                Status(global::A.W.A(74139) + DBUtil.CurrentWorkingDateTime.ToShortTimeString());
            }
            // The interval is 300000 ms, which is 300 seconds or 5 minutes. It is set on every
            // pass, so the next tick comes five minutes after this pass ends, whatever interval
            // the first tick used.
            startupTimer.Interval = 300000d; //5 minutes
            // While the alert window with this key is still open, polling is skipped entirely, so
            // alerts never stack and popUpIdList is left as it is.
            if (!desktopAlert.IsOpen(global::A.W.A(74172))) {
                if (Util.GlobalSettings != null) {
                    if (Util.GlobalSettings.UseNotification) {
                        // popUpIdList keeps the notification IDs already shown for as long as the
                        // form lives, so each notification pops up once.
                        if (popUpIdList == null)
                            popUpIdList = new List<Guid>();
                        // The fetched list is kept in notifyPopUpList so that
                        // ShowNotificationPopUp can show the same items later.
                        notifyPopUpList = NotifyPopUpList.GetList();
                        if (notifyPopUpList.Count > 0) {
                            ShowNotificationTool(true);
                            bool hasNew = false;
                            StringBuilder message = new StringBuilder();
                            message.Append(global::A.W.A(74197));
                            int shown = 0;
                            foreach (NotifyPopUpList.NotifyPopUpListInfo info in notifyPopUpList) {
                                // Only unseen IDs are added to the message. For example, if the
                                // list holds IDs A and B and A was shown on an earlier tick, only
                                // B's text goes into the message.
                                if (!popUpIdList.Contains(info.ID)) {
                                    popUpIdList.Add(info.ID);
                                    hasNew = true;
                                    message.Append(global::A.W.A(74208));
                                    message.Append(info.LT_Notify_Label_NotificationMessage);
                                    message.Append(global::A.W.A(74215));
                                    shown++;
                                    // The check runs after appending, so the sixth new message is
                                    // still added before the overflow note.
                                    if (shown > 5) {
                                        message.Append(global::A.W.A(74224));
                                        // The overflow count is taken from the whole list, not
                                        // from the new items alone. With nine new items, six
                                        // messages are appended and the note carries 9 - 5 = 4.
                                        message.Append((notifyPopUpList.Count - 5).ToString());
                                        message.Append(global::A.W.A(74261));
                                        break;
                                    }
                                }
                            }
                            // If every fetched notification was already shown, no alert appears,
                            // but the notification tool stays enabled.
                            if (hasNew) {
                                var adc_WindowInfo = new Infragistics.Win.Misc.UltraDesktopAlertShowWindowInfo();
                                adc_WindowInfo.Caption = Thread.CurrentPrincipal.Identity.Name;
                                adc_WindowInfo.FooterText = global::A.W.A(39771);
                                adc_WindowInfo.Image = global::A.B.NotificationSubscription32;
                                adc_WindowInfo.PinButtonVisible = false;
                                adc_WindowInfo.Pinned = false;
                                adc_WindowInfo.Text = message.ToString();
                                // This key is the one checked by IsOpen above and closed in
                                // ShowNotificationPopUp.
                                adc_WindowInfo.Key = global::A.W.A(74172);
                                desktopAlert.AllowMove = Infragistics.Win.DefaultableBoolean.False;
                                desktopAlert.MultipleWindowDisplayStyle = Infragistics.Win.Misc.MultipleWindowDisplayStyle.Tiled;
                                desktopAlert.AutoClose = Infragistics.Win.DefaultableBoolean.True;
                                // The alert closes by itself after 5000 ms, which is five seconds,
                                // and moving it is turned off.
                                desktopAlert.AutoCloseDelay = 5000;
                                desktopAlert.AnimationStyleShow = Infragistics.Win.Misc.AnimationStyle.Scroll;
                                desktopAlert.AnimationStyleAutoClose = Infragistics.Win.Misc.AnimationStyle.Scroll;
                                desktopAlert.TreatCaptionAsLink = Infragistics.Win.DefaultableBoolean.False;
                                desktopAlert.TreatFooterTextAsLink = Infragistics.Win.DefaultableBoolean.False;
                                desktopAlert.Show(adc_WindowInfo);
                            }
                        }
                        else {
                            ShowNotificationTool(false);
                            // When the list comes back empty, the tool is hidden and the seen IDs
                            // are forgotten, so a notification that returns later pops up again.
                            popUpIdList.Clear();
                        }
                    }
                }
            }
            // The cursor is restored here on the normal path; an exception while building the alert
            // skips this line and the restart below.
            System.Windows.Forms.Cursor.Current = Cursors.Default;
            // Restarting here ends the stop-start window that began at the top of the handler.
            startupTimer.Start();
        }
        /// <summary>
        /// A link in the alert opens the same pop-up window as the toolbar tool.
        /// </summary>
        private void OnDesktopAlertLinkClicked(object sender, Infragistics.Win.Misc.DesktopAlertLinkClickedEventArgs e) {
            ShowNotificationPopUp();
        }
        /// <summary>
        /// The tool is enabled and made visible together, so it can never be visible but disabled.
        /// </summary>
        private void ShowNotificationTool(bool show) {
            toolbarsManager.Tools[global::A.W.A(57261)].SharedProps.Enabled = show;
            toolbarsManager.Tools[global::A.W.A(57261)].SharedProps.Visible = show;
        }
        /// <summary>
        /// Show the notification pop up window
        /// </summary>
        private void ShowNotificationPopUp() {
            // Closes the desktop alert first, so it does not stay on screen behind the modal
            // window.
            var isOpen = desktopAlert.IsOpen(global::A.W.A(74172));
            if (isOpen) {
                var adc_WindowInfo = desktopAlert.GetWindowInfo(global::A.W.A(74172));
                adc_WindowInfo.Close();
            }
            // Shows the list last loaded by OnUpdateTimerElapsed, not a fresh fetch.
            var popUp = new PopUp(notifyPopUpList);
            popUp.ShowDialog();
        }
        #endregion
        #region Search box code
        /// <summary>
        /// Each search button looks up the text as a different kind of work order. Buttons not
        /// matched below fall back to a service work order and its caption.
        /// </summary>
        private void OnSearchEditorButtonClick(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e) {
            Cursor.Current = Cursors.WaitCursor;
            System.Guid workorderID = System.Guid.Empty;
            string caption = Util._ControlText.GetLocalizedText(global::A.W.A(36365));
            WorkorderTypes workorderType = WorkorderTypes.Service;
            string buttonKey = e.Button.Key;
            if (buttonKey == global::A.W.A(56922)) {
                workorderType = WorkorderTypes.PreventiveMaintenance;
                caption = Util._ControlText.GetLocalizedText(global::A.W.A(36467));
            }
            else if (buttonKey == global::A.W.A(56933)) {
                workorderType = WorkorderTypes.Quote;
                caption = Util._ControlText.GetLocalizedText(global::A.W.A(36402));
            }
            // An empty Guid means no work order of that type matches the text.
            workorderID = WorkorderInternalIDFetcher.GetItem(filterEditor.Text, workorderType);
            // A match still opens only when its region is in the user's region; otherwise the user
            // sees the same not-found message.
            if (workorderID != System.Guid.Empty && AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Workorder, workorderID)))) {
                Util.EditRecord(RootObjectTypes.Workorder, workorderID);
            }
            else {
                // The localized text from A.W.A(51667) is used as a format string, and the
                // searched text fills its placeholder.
                MessageBox.Show(
                    string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(51667)), filterEditor.Text),
                    caption,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Asterisk
                    );
            }
        }
        /// <summary>
        /// Pressing Enter searches only for service work orders, like the default search button.
        /// Other keys are ignored.
        /// </summary>
        private void OnSearchKeyDown(object sender, KeyEventArgs e) {
            //search on enter or ignore
            if (e.KeyCode == Keys.Return) {
                Cursor.Current = Cursors.WaitCursor;
                Guid workorderID = Guid.Empty;
                string caption = Util._ControlText.GetLocalizedText(global::A.W.A(36365));
                WorkorderTypes workorderType = WorkorderTypes.Service;
                workorderID = WorkorderInternalIDFetcher.GetItem(filterEditor.Text, workorderType);
                if (workorderID != System.Guid.Empty && AyaBizUtils.InYourRegion(ObjectRegionIDFetcher.ObjectRegion(new TypeAndID(RootObjectTypes.Workorder, workorderID)))) {
                    Util.EditRecord(RootObjectTypes.Workorder, workorderID);
                }
                else {
                    MessageBox.Show(
                        string.Format(Util._ControlText.GetLocalizedText(global::A.W.A(51667)), filterEditor.Text),
                        caption,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Asterisk
                        );
                }
            }
        }
        //keep the nav pane flyout at least 60 pixels wide so its header stays legible
        private void OnDockPanesResized(object sender, PanesEventArgs e) {
            var pane = dockManager.ControlPanes[0];
            int width;
            // The flyout width follows the first resized pane's actual width, with a minimum of
            // 60. For example, 40 becomes 60, while 200 is kept; the height is left unchanged.
            width = e.Panes[0].ActualSize.Width;
            if (width < 60)
                width = 60;
            pane.FlyoutSize = new System.Drawing.Size(width, pane.FlyoutSize.Height);
        }
        /// <summary>
        /// The pane's tab text is recomputed each time the pane is displayed, so it reflects the
        /// current group and selection.
        /// </summary>
        private void OnDockPaneDisplayed(object sender, Infragistics.Win.UltraWinDock.ControlPaneEventArgs e) {
            e.Pane.TextTab = GetNavigationTitle();
        }
        #endregion
		#region Form code & IO
        /// <summary>
        /// Dispatches on the clicked tool's key, and only the first branch that matches runs.
        /// </summary>
        private void OnToolbarToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e) {
            string key = e.Tool.Key;
            if (key == global::A.W.A(5090)) {
                Close();
            }
            else if (key == global::A.W.A(57164)) {
                // Logout runs before Login, so the session is ended before a new one starts.
                Logout();

                Login();
            }
            else if (key == global::A.W.A(20094)
                || key == global::A.W.A(19821)
                || key == global::A.W.A(57311)
                || key == global::A.W.A(57342)
                || key == global::A.W.A(34836)
                || key == global::A.W.A(57403)
                || key == global::A.W.A(57440)
                || key == global::A.W.A(57477)
                || key == global::A.W.A(57518)) {
                // These keys are also group keys. The group is selected in the explorer bar and
                // then loaded with an empty item key, with no item preselected.
                explorerBar.SelectedGroup = explorerBar.Groups[key];
                SelectAndPrepGroup(key, "");
            }
            else if (key == global::A.W.A(57616)) {
                // Each list branch builds a GenericListForm over one freshly fetched list and
                // shows it modally, so the handler waits until the form closes.
                var ART4_General_Delivery_Zones = new GenericListForm() {
                    GridDataSource = GARRATO.GarroNex.BLL.DispatchZones.GetItems(true)
                };

                ART4_General_Delivery_Zones.ShowDialog();
            }
            else if (key == global::A.W.A(57565)) {
                var ART6_General_Client_Groups = new GenericListForm() {
                    GridDataSource = GARRATO.GarroNex.BLL.ClientGroups.GetItems()
                };

                ART6_General_Client_Groups.ShowDialog();
            }
            else if (key == global::A.W.A(31739)) {
                var ART9_General_Task_Types = new GenericListForm() {
                    GridDataSource = WorkorderItemTypes.GetItems()
                };

                ART9_General_Task_Types.ShowDialog();
            }
            else if (key == global::A.W.A(58160)) {
                var ART15_General_Service_Categories = new GenericListForm() {
                    GridDataSource = WorkorderCategories.GetItems()
                };

                ART15_General_Service_Categories.ShowDialog();
            }
            else if (key == global::A.W.A(31802)) {
                var ART16_General_Work_Statuses = new GenericListForm() {
                    GridDataSource = WorkorderStatuses.GetItems()
                };

                ART16_General_Work_Statuses.ShowDialog();
            }
            else if (key == global::A.W.A(31861)) {
                var ART17_General_Priority_Levels = new GenericListForm() {
                    GridDataSource = Priorities.GetItems(),
                    Visible = false
                };

                ART17_General_Priority_Levels.ShowDialog();
            }
            else if (key == global::A.W.A(57936)) {
                var ART22_Manager_Units_of_Measure = new GenericListForm() {
                    GridDataSource = UnitOfMeasures.GetItems()
                };

                ART22_Manager_Units_of_Measure.ShowDialog();
            }
            else if (key == global::A.W.A(57722)) {
                var ART23_Manager_Part_Category = new GenericListForm() {
                    GridDataSource = PartCategories.GetItems()
                };

                ART23_Manager_Part_Category.ShowDialog();
            }
            else if (key == global::A.W.A(57669)) {
                var partAssembliesForm = new GenericListForm() {
                    GridDataSource = PartAssemblies.GetItems()
                };

                partAssembliesForm.ShowDialog();
            }
            else if (key == global::A.W.A(58113)) {
                var ART32_Manager_Skill_Set = new GenericListForm() {
                    GridDataSource = UserSkills.GetItems()
                };

                ART32_Manager_Skill_Set.ShowDialog();
            }
            else if (key == global::A.W.A(58050)) {
                var ART16_General_Licensing_Skills_Certification = new GenericListForm() {
                    GridDataSource = UserCertifications.GetItems()
                };

                ART16_General_Licensing_Skills_Certification.ShowDialog();
            }
            else if (key == global::A.W.A(57991)) {
                var ART64_General_Unit_Service_Types = new GenericListForm() {
                    GridDataSource = UnitServiceTypes.GetItems()
                };

                ART64_General_Unit_Service_Types.ShowDialog();
            }
            else if (key == global::A.W.A(31957)) {
                // Rates and tax codes each use their own modal form instead of GenericListForm.
                var ART69_General_Work_Rates = new RatesForm();

                ART69_General_Work_Rates.ShowDialog();
            }
            else if (key == global::A.W.A(57830)) {
                var ART70_General_UnitServiceTypes = new TaxCodesForm();

                ART70_General_UnitServiceTypes.ShowDialog();
            }
            else if (key == global::A.W.A(57775)) {
                var ART69_Location = new GenericListForm() {
                    GridDataSource = PartWarehouses.GetItems(true)
                };

                ART69_Location.ShowDialog();
            }
            else if (key == global::A.W.A(57873)) {
                var unitModelCategoriesForm = new GenericListForm() {
                    GridDataSource = UnitModelCategories.GetItems()
                };
                unitModelCategoriesForm.ShowDialog();
            }
            else if (key == global::A.W.A(57261)) {
                ShowNotificationPopUp();
            }
            else if (key == global::A.W.A(58244)) {
                // Both help tools add a page path to Util.BaseHelpUrl.
                Util.OpenWebURL(Util.BaseHelpUrl + global::A.W.A(73715));
            }
            else if (key == global::A.W.A(58223)) {
                Util.OpenWebURL(Util.BaseHelpUrl + global::A.W.A(31322));
            }
            else if (key == global::A.W.A(58283)) {
                Util.OpenWebURL(global::A.W.A(73736));
            }
            else if (key == global::A.W.A(58436)) {
                new About().ShowDialog();
            }
            else if (key == global::A.W.A(58328)) {
                var assembly = System.Reflection.Assembly.GetExecutingAssembly();
                var versionInfo = FileVersionInfo.GetVersionInfo(assembly.Location);
                // The update page depends on whether AyaBizUtils.Lite is set. It is queried with
                // this assembly's file version.
                string updatePage = GARRATO.GarroNex.BLL.AyaBizUtils.Lite ? global::A.W.A(73830) : global::A.W.A(73807);
                var updateUrl = CheckForUpdate.UpdateUrl(updatePage, versionInfo.FileVersion);
                if (!string.IsNullOrEmpty(updateUrl)) {
                    //sometimes the prefix is erroneously prepended to the URL, remove it if so
                    if (updateUrl.StartsWith(global::A.W.A(73853)))
                        updateUrl = updateUrl.Replace(global::A.W.A(73853), global::A.W.A(73864));
                    // After the prefix is replaced, any URL that still lacks the expected prefix
                    // is reported through Util.Error and is not opened.
                    if (!updateUrl.StartsWith(global::A.W.A(73864))) {
                        Util.Error(global::A.W.A(73877), updateUrl);
                    }
                    else {
                        Util.OpenWebURL(updateUrl);
                    }
                }
                else {
                    // An empty or null update URL shows a plain message box instead of opening a
                    // page.
                    MessageBox.Show(global::A.W.A(73920));
                }
            }
            else if (key == global::A.W.A(58381)) {
                Util.OpenWebURL(global::A.W.A(31113));
            }
            else if (key == global::A.W.A(58483)) {
                var globalForm = new GlobalxForm(false);
                globalForm.ShowDialog();
            }
            else if (key == global::A.W.A(58520)) {
                // The connection setting is flipped first, and then the state is saved, the user
                // is logged out and the form is closed.
                AyaBizUtils.GarroNexConnectionSetting.TrialLiteFlip();
                SaveStateAndLogout();
                Close();
            }
            else if (key == global::A.W.A(58529)) {
                Infragistics.Win.UltraWinToolbars.ListTool listTool = (Infragistics.Win.UltraWinToolbars.ListTool)e.Tool;
                Infragistics.Win.UltraWinToolbars.ListToolItem item = listTool.SelectedItem;
                // The list item's key is the TypeAndID string written by
                // OnToolbarBeforeToolDropdown. If it does not parse, the result is null and
                // nothing opens.
                var typeAndID = TypeAndID.Parse(item.Key);
                if (typeAndID != null)
                    Util.EditRecord(typeAndID);
            }
            else if (key == global::A.W.A(4828)) {
                // This opens the global wiki page, while the nav item with the same key opens the
                // current user's page.
                Util.OpenWikiPage(RootObjectTypes.Global, Address.GlobalAddressID, false);
            }
        }
        private void OnToolbarBeforeToolDropdown(object sender, Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs e) {
            // Refills the recently-used list every time its menu drops down, so it always matches
            // AyaBizUtils.MRU.
            if (e.Tool.Key == global::A.W.A(57135)) {
                var popup = (Infragistics.Win.UltraWinToolbars.PopupMenuTool)e.Tool;
                var listTool = ((Infragistics.Win.UltraWinToolbars.ListTool)(object)popup.Tools[0]);
                // Clearing first avoids duplicates from earlier dropdowns, and checkmarks are off
                // since nothing stays selected.
                listTool.ListToolItems.Clear();
                listTool.DisplayCheckmark = false;
                foreach (System.Data.DataRowView row in AyaBizUtils.MRU.MRU) {
                    // Each row adds an item to the end of the list. Its key is the TypeAndID
                    // string that the click handler parses, and its text comes from the row's
                    // second column.
                    listTool.ListToolItems.Insert(listTool.ListToolItems.Count, ((GARRATO.GarroNex.BLL.TypeAndID)(row[global::A.W.A(73943)])).ToString(), row[global::A.W.A(37964)].ToString());
                }
            }
        }
        #endregion
        /// <summary>
        /// An empty handler, so any event wired to it has no effect.
        /// </summary>
        private void OnIgnoredEvent(object sender, EventArgs e) {
        }
	}
}
