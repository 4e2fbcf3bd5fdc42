/*
 * Runs the main window's startup, login, logout and shutdown, and handles otherwise unhandled
 * UI-thread exceptions. Form1_Load hides the window, registers the exception and exit handlers,
 * then calls Login, which shows the login dialog, loads the user's settings, layout and plugins,
 * runs the license and schema checks, and restores the last view before showing the window.
 * Closing goes the other way: Logout closes the open child forms while the user is still
 * authenticated, then SaveStateAndLogout saves layout, customization and last view and clears the
 * principal. The suppressRightAutoHideForm flag, set during login, stops that save. Status fills
 * the status bar with the user name and a message.
 */
using System;
using System.Drawing;
using System.Security;
using System.IO;
using System.Threading;
using System.ComponentModel;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Collections.Generic; //List<T>
using System.Diagnostics;
using System.Reflection;
using System.Security.Principal;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinTree;
using log4net;
using log4net.Config;
using GARRATO.GarroNex.BLL;


namespace GarroNex
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Application_ThreadException
        /// <summary>
        /// Reports an unhandled UI-thread exception in one of three ways: it ignores it, shows a
        /// dialog the user may continue from, or shows a final dialog and exits. A matching stack
        /// trace, or an InvalidOperationException while the static btnEditFilter flag is false,
        /// returns without any dialog.
        /// </summary>
        public static void Application_ThreadException(object sender, ThreadExceptionEventArgs e)
        {
            // Any failure while reporting falls through to the catch block. That block shows a
            // fixed message and always exits.
            try
            {
                string strErrorMessage = "";

                if (e.Exception.StackTrace.IndexOf(A.W.A(66466)) != -1) return;

                //don't report an InvalidOperationException unless flagged to
                if (!btnEditFilter && e.Exception is System.InvalidOperationException)
                    return;

                // Messages without the marked text are logged with the full exception and can be
                // continued from. Messages with it take the else branch, which shows a dialog and
                // exits.
                if (e.Exception.Message.IndexOf(A.W.A(66563)) == -1)
                {
                    _log.Fatal(A.W.A(66578), e.Exception);
                    // A TargetInvocationException wraps the real error, so its inner exception's
                    // message is shown instead.
                    if (e.Exception is TargetInvocationException)
                        strErrorMessage = e.Exception.InnerException.Message;
                    else
                        strErrorMessage = e.Exception.Message;
                }
                else
                {
                    strErrorMessage = e.Exception.Message;
                    _log.Fatal(strErrorMessage);
                    ExceptionDialog ed = new ExceptionDialog(strErrorMessage, true);
                    DialogResult dr = ed.ShowDialog();
                    Application.Exit();
                    return;
                }

                ExceptionDialog exceptionDialog = new ExceptionDialog(strErrorMessage, false);
                DialogResult res = exceptionDialog.ShowDialog();
                // Abort is the only result that ends the application; any other result just logs
                // that the user went on.
                if (res == DialogResult.Abort)
                {
                    _log.Warn(A.W.A(66617));
                    Application.Exit();
                }
                else
                {
                    _log.Warn(A.W.A(66716));
                }
            }//eo try
            catch
            {
                try
                {
                    // This second dialog is itself guarded: the finally block exits the
                    // application even if creating or showing the dialog throws.
                    ExceptionDialog ed = new ExceptionDialog(A.W.A(66793), true);
                    DialogResult dr = ed.ShowDialog();
                }
                finally
                {
                    Application.Exit();
                }
            }//eo catch
        }//eoproc
        #endregion Application_ThreadException


        #region HandlerFuncs: Startup, Closing

        #region OnLoad and OnClosing
        private void Form1_Load(object sender, System.EventArgs e)
        {
            this.helpProvider.HelpNamespace = Util.BaseHelpUrl + A.W.A(66816);

            // The window stays hidden until Login finishes; a successful login sets Visible to
            // true.
            Hide();
            statusStrip.Cursor = System.Windows.Forms.Cursors.Default;

            //Handle Exceptions in WinForms
            Application.ThreadException += new ThreadExceptionEventHandler(Application_ThreadException);

            // Both handlers are attached before Login, so exceptions raised during login reach
            // Application_ThreadException.
            Application.ApplicationExit += new EventHandler(this.OnApplicationExit);

            this.Icon = GarroNex.Properties.Resources.GarroNex5;
            Util.InitUtil(this);

            // Login can end with Close or Application.Exit, so the steps below check that someone
            // is authenticated before touching plugins or records.
            this.Login();

            //Check for plugins and insert any that provide the main form a menu
            if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                Util.PluginInsertMenu(toolbarsManager, new Util.PluginMenuOptionData(true, RootObjectTypes.Nothing, null, null));

            //check to see what's passed in command line for a garronex uri
            if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
            {
                string[] args = Environment.GetCommandLineArgs();
                if (args != null && args.Length > 0)
                {
                    // Only the last command-line argument is parsed. Opening a record depends on
                    // ParseAyaURL returning a non-null TypeAndID.
                    TypeAndID tai = TypeAndID.ParseAyaURL(args[args.Length - 1]);
                    if (tai != null)
                        Util.EditRecord(tai);
                }
            }
        }

        private void OnApplicationExit(object sender, EventArgs e)
        {
            _log.Info(A.W.A(66839));
        }


        /// <summary>
        /// Closing is cancelled while a work order form still has unsaved changes. In that case
        /// plugin menus, child forms and the session are left as they are.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            
            WorkorderForm wof = Util.OpenDirtyWorkOrder;
            if (wof != null)
            {
                e.Cancel = true;
                return;
            }
            //Tell the plugins to remove their menu items
            Util.PluginRemoveMenu(toolbarsManager);

            // Logout must run before SaveStateAndLogout: it only acts while the principal is
            // authenticated, and SaveStateAndLogout sets the principal to null.
            this.Logout();
            SaveStateAndLogout();
        }
        /// <summary>
        /// Closes each open child form and sets its field to null, but only when the current
        /// principal exists and is authenticated. Forms already null are skipped.
        /// </summary>
        private void Logout()
        {
            if (System.Threading.Thread.CurrentPrincipal != null)
            {
                if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                {
                    _log.Info(System.Threading.Thread.CurrentPrincipal.Identity.Name + A.W.A(66888));

                    // Unsaved global settings cause a switch to a fixed group and node through
                    // SelectAndPrepGroup before the forms are closed.
                    if (Util.GlobalSettings.IsDirty)
                        SelectAndPrepGroup(A.W.A(57518), A.W.A(64219));

                    if (this.CurrentGlobalSettingsForm != null) { this.CurrentGlobalSettingsForm.Close(); this.CurrentGlobalSettingsForm = null; }
                    if (frmMainSchedule != null)
                    {
                        // The date navigator is detached from the schedule form's scheduler before
                        // that form is closed.
                        this.dateNavigator.SchedulerControl = null;
                        frmMainSchedule.Close();
                        frmMainSchedule = null;
                    }
                    if (this.CurrentNotifySubscriptionsForm != null) { this.CurrentNotifySubscriptionsForm.Close(); this.CurrentNotifySubscriptionsForm = null; }
                    if (this.CurrentRegionsForm != null) { this.CurrentRegionsForm.Close(); this.CurrentRegionsForm = null; }
                    if (null != this.CurrentLocalesForm) { this.CurrentLocalesForm.Close(); this.CurrentLocalesForm = null; }
                    if (null != this.CurrentSecurityGroupsForm) { this.CurrentSecurityGroupsForm.Close(); this.CurrentSecurityGroupsForm = null; }
                    if (null != this.CurrentNotifyDeliveryLogsForm) { this.CurrentNotifyDeliveryLogsForm.Close(); this.CurrentNotifyDeliveryLogsForm = null; }
                    if (null != this.CurrentCustomizableObjectsForm) { this.CurrentCustomizableObjectsForm.Close(); this.CurrentCustomizableObjectsForm = null; }
                    if (null != frmMainGrid) { frmMainGrid.Close();frmMainGrid = null; }
                    if (null != CurrentDashboardForm) {CurrentDashboardForm.Close();CurrentDashboardForm = null;}

                }
            }
        }

        #endregion OnLoad and OnClosing

        #region Login

        /// <summary>
        /// Logs a user in and prepares the main window for them. When the credentials are rejected,
        /// it calls itself again, so each retry adds a nested call until a login succeeds, the
        /// dialog is cancelled or the form closes.
        /// </summary>
        private void Login()
        {
            
            //Probably logging in first time, but if not get rid of current user
            //so they'll get the login dialog
            if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                SaveStateAndLogout();
            
            // In Lite mode no dialog is shown: boolReturn stays true and the fixed user name and
            // password set here are used.
            bool boolReturn = true;
            String sUser = A.W.A(55499);
            String sPass = A.W.A(55499);

            if (!AyaBizUtils.Lite)
            {
                Login dlgLogin = null;
                // In trial mode the login dialog opens with preset user name and password values;
                // otherwise both fields start empty.
                if (AyaBizUtils.Trial)
                    dlgLogin = new Login(A.W.A(66921), A.W.A(66936));
                else
                    dlgLogin = new Login("", "");

                DialogResult dr = dlgLogin.ShowDialog(this);
                // LoggingIn, not the DialogResult, decides whether to try the credentials; the
                // dialog is disposed after its values are read.
                boolReturn = dlgLogin.LoggingIn;
                sUser = dlgLogin.Username;
                sPass = dlgLogin.Password;
                dlgLogin.Dispose();
            }

            if (boolReturn)
            {
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                Status(A.W.A(66951));
                // AyaBizUtils.Login reports success only through the thread's current principal,
                // which is checked next.
                AyaBizUtils.Login(sUser, sPass);
                Status("");
                if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                {
                    _log.Info(System.Threading.Thread.CurrentPrincipal.Identity.Name + A.W.A(66986));

                    //user object for various settings in login process
                    User u = User.GetItem(((CSLA.Security.BusinessPrincipal)System.Threading.Thread.CurrentPrincipal).ID);

                    //CLIENT OR HEADOFFICE MAY NOT LOG IN AT ALL
                    if (u.IsClientOrHeadOfficeAccount)
                    {
                        _log.Info(System.Threading.Thread.CurrentPrincipal.Identity.Name + A.W.A(67007));
                        DialogResult dr = MessageBox.Show(A.W.A(67110));
                        Application.Exit();
                        return;
                    }

                    // Administrators get a fixed LastView here, replacing their saved one, so the
                    // restore step below starts them at that view.
                    if (u.IsAdministrator)
                    {
                        u.LastView = A.W.A(67270);
                    }
                    Util.CurrentUserDefaultPartWarehouseID = u.DefaultWarehouseID;
                    Util.CurrentUserIsAdminType = u.UserType == UserTypes.Administrator;
                    //Load CURRENT USER'S default language from localization:
                    Util._ControlText = LocalizedTextTable.Load(u.DefaultLanguage);

                    //refresh the global settings from the actual db in case they were modified in another session
                    AyaBizUtils.GlobalSettings = null;
                    Util.GlobalSettings = AyaBizUtils.GlobalSettings;

                    Util.RegionalSettings = GARRATO.GarroNex.BLL.Region.GetItem(u.RegionID);
                    AyaBizUtils.RegionalSettings = Util.RegionalSettings;

                    // Plugins are loaded after global and regional settings are in place, and
                    // before form settings and grid layouts are read.
                    _log.Info(A.W.A(67395) + Util.FullSettingsInfo(u));
                    Util.LoadPluginsEx();

                    Util._FormSettings = UIUserFormSettings.GetItems(User.CurrentThreadUserID);
                    Util._FormSettingsDefault = UIUserFormSettings.GetItems(User.AdministratorID);
                    Util._GridLayouts = UIUserGridLastViews.GetItems(User.CurrentThreadUserID);

                    UIExplorerBarLayout b = UIExplorerBarLayout.GetItem(A.W.A(67418), User.CurrentThreadUserID);
                    // The saved layout is restored only when a stored layout exists and Shift is
                    // not held. Holding Shift at login keeps the default layout. A layout that
                    // fails to load is ignored, but the sizes are still applied.
                    if (b.LayoutSize > 0 && !((Control.ModifierKeys & Keys.Shift) > 0))
                    {
                        try
                        {
                            this.explorerBar.LoadFromBinary(b.GetExplorerBarLayoutContent());
                        }
                        catch { }
                        this.explorerBar.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Office2007;
                        dockManager.DockAreas[0].Size = new System.Drawing.Size(b.SplitPosition1, dockManager.DockAreas[0].Size.Height);
                        // The flyout width has a minimum of 60: a saved width of 40 gives a flyout
                        // 60 wide, while the dock area uses the saved 40 as it is.
                        int explorerBarDrawing = b.SplitPosition1;
                        if (explorerBarDrawing < 60)
                            explorerBarDrawing = 60;

                        DockableControlPane pnTest = dockManager.ControlPanes[0] as DockableControlPane;
                        pnTest.FlyoutSize = new Size(explorerBarDrawing, pnTest.FlyoutSize.Height);
                        calendarPanel.Height = b.SplitPosition2;
                    }

                    // The same key is used by SaveStateAndLogout to save the customization, so
                    // whatever is saved at logout is loaded here.
                    Util.LoadFormCustomization(A.W.A(67427), this, toolbarsManager, false);
                    Util.LocalizeInfragistics();

                    Status("");

                    //Finalize menu insertion: Insert help menu to main form menu
                    Util.LocalizeHelperInsertMenu(toolbarsManager, this);
                    //Localize form elements
                    Util.Localize(this);
                    Util.Localize(dockManager);

                    // Each check returns true after it has already started Application.Exit, so
                    // the form is closed and the rest of login is skipped.
                    PerformStartupChecks();

                    if (CheckPGPValid()) {Close();return;}

                    //display a warning if schema is out of date and shut down
                    if (CheckSchemaIsCurrent()) { Close(); return; }

                    if (explorerBar.Groups[A.W.A(20152)].Visible)
                        explorerBar.Groups[A.W.A(20152)].Text = System.Threading.Thread.CurrentPrincipal.Identity.Name;

                    string lastViewGroup = "";
                    string lastViewTreeNode = "";
                    // LastView holds a group key and a node key joined by the separator. Split
                    // with a limit of 2 divides it at the first separator only: "G<sep>N<sep>X"
                    // gives group "G" and node "N<sep>X".
                    if (u.LastView != "" && u.LastView.IndexOf(A.W.A(67444)) != -1)
                    {
                        string[] list = u.LastView.Split(A.W.A(67444).ToCharArray(), 2);
                        lastViewGroup = list[0];
                        lastViewTreeNode = list[1];
                    }
                    // When there is no saved group, or SelectAndPrepGroup returns false for it,
                    // the first visible group is selected and prepared with an empty node.
                    if (String.IsNullOrEmpty(lastViewGroup) || !SelectAndPrepGroup(lastViewGroup, lastViewTreeNode))
                    {
                        for (int i = 0; i < this.explorerBar.Groups.Count; i++)
                        {
                            if (this.explorerBar.Groups[i].Visible)
                            {
                                this.explorerBar.SelectedGroup = this.explorerBar.Groups[i];
                                SelectAndPrepGroup(this.explorerBar.SelectedGroup.Key, "");
                                break;
                            }

                        }
                    }
                    else
                    {
                        try
                        {
                            this.explorerBar.SelectedGroup = this.explorerBar.Groups[lastViewGroup];

                            //Expand the group so the node can be selected
                            if (lastViewGroup == A.W.A(19821) || lastViewGroup == A.W.A(57311) || lastViewGroup == A.W.A(57342))
                            {

                                //the contained control of the appropriate explorer bar group is the tree view
                                UltraTree MyTree = (UltraTree)this.explorerBar.Groups[lastViewGroup].Container.Controls[0];
                                MyTree.ExpandAll();

                                // An empty saved node, or one no longer in the tree, falls back to the
                                // first node of the tree.
                                UltraTreeNode node = MyTree.Nodes[0];
                                if (lastViewTreeNode != "")
                                    node = MyTree.GetNodeByKey(lastViewTreeNode) ?? node;
                                node.Selected = true;
                                node.BringIntoView(true);
                            }
                            else
                            {
                                // Other groups hold items, and a non-empty saved key marks one of
                                // them as checked.
                                string lastViewLastChild = lastViewTreeNode;
                                if (lastViewLastChild != null)
                                {
                                    if (lastViewLastChild != "")
                                    {
                                        //disable item click events while the checked item is restored
                                        this.explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemClicked, false);
                                        try
                                        {
                                            this.explorerBar.SelectedGroup.Items[lastViewLastChild].Checked = true;
                                        }
                                        finally
                                        {
                                            this.explorerBar.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemClicked, true);
                                        }
                                    }
                                }

                            }
                        }
                        catch (System.ArgumentException ex)
                        {
                            // An ArgumentException raised while restoring the saved group or node
                            // is only logged with both keys. Startup goes on with whatever
                            // selection was reached.
                            _log.Error(A.W.A(67447)
                                + lastViewGroup + A.W.A(67585) + lastViewTreeNode + A.W.A(67616), ex);
                        }
                    }

                    this.Login(false);
                    this.Visible = true;

                    // The startup timer runs only for users who are neither administrators nor in
                    // Lite mode, with a 500 ms interval.
                    if (!User.IsAdmin && !AyaBizUtils.Lite)
                    {
                        startupTimer.Enabled = true;
                        startupTimer.Interval = 500;
                        startupTimer.Start();
                    }


                    // The right status label is bold when the time zone is overridden and regular
                    // otherwise.
                    if (AyaBizUtils.OverrideTimeZone)
                        statusRightLabel.Font = new System.Drawing.Font(this.statusRightLabel.Font, System.Drawing.FontStyle.Bold);
                    else
                        statusRightLabel.Font = new System.Drawing.Font(this.statusRightLabel.Font, System.Drawing.FontStyle.Regular);

                    titleBarTimer.Enabled = true;

                    // A non-empty AyaBizUtils.stat is logged and shown, and then a fixed group and
                    // node is selected.
                    String s = AyaBizUtils.stat;
                    if (s != "")
                    {
                        _log.Info(s);
                        DialogResult dr1 = System.Windows.Forms.MessageBox.Show(s);
                        SelectAndPrepGroup(A.W.A(57518), A.W.A(64503));
                    }

                }
                else
                {
                    // After a failed login the session state is cleared. If the returned value
                    // equals the fixed text, the form closes; otherwise the user is warned and
                    // Login is called again.
                    String s = AyaBizUtils.SS(sUser, sPass);
                    SaveStateAndLogout();
                    if (s == A.W.A(67621))
                        Close();
                    else
                    {
                        _log.Info(A.W.A(67628));
                        MessageBox.Show(A.W.A(67711), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        //Do another login loop
                        Login();
                    }
                }
            }
            else
            {
                // A cancelled dialog clears any session state and closes the main form.
                SaveStateAndLogout();
                Close();
            }



        }//eoproc

        /// <summary>
        /// Returns true only when LicenseRequired is set, and every such path has already called
        /// Application.Exit. Non-administrators outside Lite mode are only told and exit. Others
        /// may open GlobalxForm before the application exits.
        /// </summary>
        private bool CheckPGPValid()
        {
            if (LicenseRequired)
            {
                string msgReplaceMeGlobalSettingNotValid = A.W.A(67788);
                if (!AyaBizUtils.Lite)
                {
                    if (User.AdministratorID != User.CurrentThreadUserID)
                    {
                        _log.Info(msgReplaceMeGlobalSettingNotValid + A.W.A(68242));
                        DialogResult dr = System.Windows.Forms.MessageBox.Show(msgReplaceMeGlobalSettingNotValid + A.W.A(68398));
                        Application.Exit();
                        return true;
                    }
                }

                _log.Info(msgReplaceMeGlobalSettingNotValid + A.W.A(68602));
                DialogResult res = System.Windows.Forms.MessageBox.Show(msgReplaceMeGlobalSettingNotValid + A.W.A(68663), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);
                if (res == DialogResult.OK)
                {
                    _log.Info(A.W.A(68758));
                    // GlobalxForm is shown modally before the exit, whatever result it returns.
                    GlobalxForm gf = new GlobalxForm(true);
                    DialogResult dlgResult = gf.ShowDialog();
                }
                else
                {
                    _log.Info(A.W.A(68831));
                }
                Application.Exit();
                return true;
            }
            return false;
        }

        private bool CheckSchemaIsCurrent()
        {
            // The result is kept in suppressRightAutoHideForm so that SaveStateAndLogout saves nothing while the schema
            // is outdated.
            this.suppressRightAutoHideForm = AyaBizUtils.SchemaOutdated;
            // Every outdated-schema path ends in Application.Exit and returns true, so the caller
            // closes the form.
            if (AyaBizUtils.SchemaOutdated)
            {
                // In Lite mode the schema is updated without asking, and the user is only told
                // afterwards.
                if(AyaBizUtils.Lite)
                {
                    AyaBizUtils.UpdateSchema();
                    MessageBox.Show(A.W.A(70107));
                    Application.Exit();
                    return true;
                }

                string msgReplaceMeSchemaOutOfDate = A.W.A(68874);
                // Only the administrator may update the schema; anyone else sees a message and the
                // application exits.
                if (User.AdministratorID != User.CurrentThreadUserID)
                {
                    _log.Info(msgReplaceMeSchemaOutOfDate + A.W.A(68242));
                    DialogResult dr = System.Windows.Forms.MessageBox.Show(msgReplaceMeSchemaOutOfDate + A.W.A(69290));
                    Application.Exit();
                    return true;
                }
                else
                {
                    _log.Info(msgReplaceMeSchemaOutOfDate + A.W.A(69480));
                    DialogResult dr = System.Windows.Forms.MessageBox.Show(msgReplaceMeSchemaOutOfDate + A.W.A(69579), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);
                    // OK updates the schema and Cancel skips it; either way the application then
                    // exits.
                    if (dr == DialogResult.OK)
                    {
                        _log.Info(A.W.A(69813));
                        Boolean bAns = AyaBizUtils.UpdateSchema();
                        DialogResult dlgResult = System.Windows.Forms.MessageBox.Show(A.W.A(69961));
                        Application.Exit();
                        return true;
                    }
                    else
                    {
                        _log.Info(A.W.A(68831));
                        Application.Exit();
                        return true;
                    }
                }

            }
            return false;
        }


        
        #endregion Login

        #region SAVING GUI STATE AND ANY OTHER SETTINGS AS PROGRAM IS SHUT DOWN

        /// <summary>
        /// Saves the explorer bar layout and panel sizes for the logged-in user under the same key
        /// Login reads them from. Nothing is saved when nobody is authenticated.
        /// </summary>
        private void savePersistedGUI()
        {
            //As app shuts down persist last used user's GUI settings:
            //--explorer bar layout
            //--panel sizes

            if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
            {
                //EXPLORER BAR
                UIExplorerBarLayout b = UIExplorerBarLayout.GetItem(A.W.A(67418), User.CurrentThreadUserID);
                System.IO.MemoryStream Stream = new System.IO.MemoryStream();
                // The explorer bar is written to a memory stream, and that stream is handed to the
                // layout record.
                this.explorerBar.SaveAsBinary(Stream);
                b.SetExplorerBarLayoutContent(Stream);
                DockableControlPane pnTest = this.dockManager.ControlPanes[0] as DockableControlPane;
                // The flyout width is stored as SplitPosition1. At the next login it sets both the
                // dock area width and the flyout width (with a minimum of 60 for the flyout).
                b.SplitPosition1 = pnTest.FlyoutSize.Width;
                b.SplitPosition2 = this.calendarPanel.Height;
                b.Save();
            }
        }

        /// <summary>
        /// Saves the session and ends it. Timers are stopped and pop-up ids cleared before the
        /// authentication check, so these happen even when nobody is logged in.
        /// </summary>
        private void SaveStateAndLogout()
        {
            startupTimer.Enabled = false;
            titleBarTimer.Enabled = false;
            if (popUpIdList != null)
                popUpIdList.Clear();

            if (System.Threading.Thread.CurrentPrincipal == null || !System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                return;

            _log.Info(System.Threading.Thread.CurrentPrincipal.Identity.Name + A.W.A(70279));

            //don't save anything if the schema is out of date
            if (suppressRightAutoHideForm)
                return;

            savePersistedGUI();
            Util.SaveFormCustomization(A.W.A(67427), this, toolbarsManager, false);

            User u = User.GetItem(((CSLA.Security.BusinessPrincipal)System.Threading.Thread.CurrentPrincipal).ID);
            // The group and description are joined with the same separator that Login splits
            // LastView on, so the saved view can be restored at the next login.
            u.LastView = SecurityGroupToView + A.W.A(67444) + SecurityGroupToViewDesc;
            u.Save();
            Util._FormSettings.Save();
            Util._GridLayouts.Save();
            AyaBizUtils.MRU.Save();

            // Plugins are unloaded and the window is hidden before the principal and settings are
            // cleared. The next Login starts from a hidden, empty session.
            Util.UnloadPluginsEx();
            WindowState = FormWindowState.Normal;
            this.Visible = false;
            System.Threading.Thread.CurrentPrincipal = null;
            Util.GlobalSettings = null;
            Util.RegionalSettings = null;
            Status("");
            // The view fields are cleared so an earlier session's group is not written as the next
            // user's LastView.
            SecurityGroupToView = "";
            SecurityGroupToViewDesc = "";
        }
        #endregion SAVING GUI STATE AND ANY OTHER SETTINGS AS PROGRAM IS SHUT DOWN

        #endregion HandlerFuncs: Startup, Closing



        #region Status handling for wall status messages
        /// <summary>
        /// Shows the logged-in user's name in the left label, or clears it when nobody is
        /// authenticated. The given text goes in the middle label.
        /// </summary>
        public void Status(string Text)
        {
            //left message
            if (System.Threading.Thread.CurrentPrincipal.Identity.IsAuthenticated)
                this.statusLeftLabel.Text = System.Threading.Thread.CurrentPrincipal.Identity.Name;
            else
                this.statusLeftLabel.Text = "";
            //last item message
            this.statusMiddleLabel.Text = Text;
        }//eoproc
        #endregion Status handling for wall status messages
    }//eoclass
}//eonamespace
