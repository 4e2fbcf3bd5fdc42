/*
 * Adds two optional tools to a form's toolbar manager and gathers localization keys for the UI.
 * The first is a "Show All" popup whose buttons carry the source record's TypeAndID in their Tag.
 * A click writes a filter for that ID into a named grid layout, moves the main form's explorer bar
 * and trees to the matching list, then closes or minimizes the source form. The second is a
 * "Localization" button that opens a dialog listing the keys collected for the form. The
 * key-walking overloads store those keys in a lazily created static dictionary keyed by form name.
 * Each insert method first calls its remove counterpart, so repeated calls do not duplicate tools.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using BLL = GARRATO.GarroNex.BLL;

namespace GarroNex
{
    public partial class Util
    {
        /// <summary>
        /// Only band 0 is searched, so a "~DEL_BUTTON~" column on a child band stays in place,
        /// while AllowDelete is switched off for the whole layout.
        /// </summary>
        public static void GridRemoveDeleteButton(Infragistics.Win.UltraWinGrid.UltraGrid Grid)
        {
            if (Grid.DisplayLayout.Bands[0].Columns.Exists("~DEL_BUTTON~"))
                Grid.DisplayLayout.Bands[0].Columns.Remove("~DEL_BUTTON~");

            Grid.DisplayLayout.Override.AllowDelete= Infragistics.Win.DefaultableBoolean.False;
                    
        }



        /// <summary>
        /// The popup's Tag holds the form so the click handler can later close or minimize it; each
        /// button's Tag holds sourceTid.
        /// </summary>
        public static void ShowAllInsertMenu(UltraToolbarsManager T, BLL.TypeAndID sourceTid, System.Windows.Forms.Form theForm)
        {
            //remove existing menu item on Tools and context
            ShowAllRemoveMenu(T);

            PopupMenuTool popupTool;

            popupTool = new PopupMenuTool("ShowAllSpecialMenu");
            popupTool.SharedProps.Tag = theForm;
            popupTool.SharedProps.Caption = _ControlText.GetLocalizedText("Show All");
            popupTool.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;

            ShowAllInsertMenuItem(T, popupTool, "SHOW_ALL_SERVICE", sourceTid);
            // Service is always added. In full mode a non-Unit source also gets Quotes and PM,
            // plus Inventory unless it is a head office. For example, a Client gets 4 items, a
            // HeadOffice 3, and a Unit or any source in Lite mode only 1.
            if (BLL.AyaBizUtils.Lite == false && sourceTid.RootObjectType != BLL.RootObjectTypes.Unit)
            {
                if (sourceTid.RootObjectType != BLL.RootObjectTypes.HeadOffice)
                    ShowAllInsertMenuItem(T, popupTool, "SHOW_ALL_INVENTORY", sourceTid);
                ShowAllInsertMenuItem(T, popupTool, "SHOW_ALL_QUOTES", sourceTid);
                ShowAllInsertMenuItem(T, popupTool, "SHOW_ALL_PM", sourceTid);
            }

            if (popupTool.Tools.Count > 0)
            {
                //make main tool available
                int i = T.Tools.Add(popupTool); //must be added to tools for reference by other tools
                //add a single instance of the tool to the File menu
                UltraToolbar fileTbar = T.Toolbars[0];
                // Assumes the manager has at least one toolbar; the popup is placed on the first
                // one by its key.
                ToolBase itm = fileTbar.Tools.AddTool(popupTool.Key);
            }
        }

        /// <summary>
        /// The key prefix "ShowAllLocalize" is what ShowAllRemoveMenu matches on, and the click
        /// handler recognises the action by the menuName inside the key. The caption is the
        /// localized text of menuName itself.
        /// </summary>
        static void ShowAllInsertMenuItem(UltraToolbarsManager T, PopupMenuTool popupTool, string menuName, BLL.TypeAndID sourceTid)
        {
            ButtonTool b;
            b = new ButtonTool("ShowAllLocalize" + menuName);
            b.SharedProps.Caption = _ControlText.GetLocalizedText(menuName);
            b.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;
            b.SharedProps.Tag = sourceTid;
            b.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(ShowAllToolClick);

            // The button is registered with the manager before being added to the popup's own tool
            // list.
            T.Tools.Add(b);
            int rc2;
            rc2 = popupTool.Tools.Add(b);
        }

        static void ShowAllToolClick(object sender, ToolClickEventArgs e)
        {
            BLL.TypeAndID tid = (BLL.TypeAndID)e.Tool.SharedProps.Tag;
            // A record with an empty ID does nothing, and the form is neither closed nor
            // minimized.
            if (tid.ID == Guid.Empty)
                return;
            // The owning menu is the "ShowAllSpecialMenu" popup, whose Tag was set to the form
            // when the menu was built.
            System.Windows.Forms.Form theForm = e.Tool.OwningMenu.SharedProps.Tag as System.Windows.Forms.Form;
            string sCriteria = "";
            // Keys look like "ShowAllLocalizeSHOW_ALL_SERVICE", so Contains selects the action.
            if (e.Tool.Key.Contains("SHOW_ALL_SERVICE"))
            {
                if (tid.RootObjectType == BLL.RootObjectTypes.Client)
                {
                    // The ID is uppercased before it is quoted, giving criteria such as
                    // SOLDTOCUSTOMERID='<ID in upper case>'. The same format is used in every
                    // branch below.
                    sCriteria = "SOLDTOCUSTOMERID='" + tid.ID.ToString().ToUpper()+"'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Service"];
                    _GridLayouts["Service Orders"].SubstituteCriteria = sCriteria;
                    // The criteria is stored on the layout before the node is loaded, so the list
                    // opens already filtered.
                    _MainForm.SelectServiceNodeToLoad("Service", "navMainServiceTree", true);
                    _MainForm.MainServiceTree.Nodes["navMainServiceTree"].Selected = true;
                }
                else if (tid.RootObjectType == BLL.RootObjectTypes.Unit)
                {
                    // A unit can appear on many work order items, so the filter is a subquery:
                    // T1.GLOBALID IN ( SELECT WORKORDERID FROM WORKORDERITEM WHERE UNITID='<ID>').
                    // It is applied to the "Workorders All" layout.
                    StringBuilder sb = new StringBuilder();
                    sb.Append("T1.GLOBALID IN (");
                    sb.Append(" ");
                    sb.Append("SELECT WORKORDERID FROM WORKORDERITEM ");
                    sb.Append("WHERE ");
                    sb.Append("UNITID='");
                    sb.Append(tid.ID.ToString().ToUpper());
                    sb.Append("'");
                    sb.Append(")");
                    _MainForm.ForceNavPaneTreesUpdate();
                    _GridLayouts["Workorders All"].SubstituteCriteria = sb.ToString();
                    bool ret;
                    ret = _MainForm.SelectServiceNodeToLoad("Service", "navMainUnits", true);
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Service"];
                    _MainForm.MainServiceTree.Nodes["navMainServiceTree"].Nodes["navMainWorkorder"].Nodes["navMainUnits"].Selected = true;
                }
                else
                {
                    // Any source type other than Client or Unit filters "Workorders All" directly
                    // by UNITID.
                    sCriteria = "UNITID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _GridLayouts["Workorders All"].SubstituteCriteria = sCriteria;
                    bool x;
                    x = _MainForm.SelectServiceNodeToLoad("Service", "navMainWorkorder", true);
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Service"];
                    _MainForm.MainServiceTree.Nodes["navMainServiceTree"].Nodes["navMainWorkorder"].Selected = true;
                }
            }
            else if (e.Tool.Key.Contains("SHOW_ALL_QUOTES"))
            {
                if (tid.RootObjectType == BLL.RootObjectTypes.Client)
                {
                    sCriteria = "SOLDTOCUSTOMERID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Quotes"];
                    _GridLayouts["Quotes"].SubstituteCriteria = sCriteria;
                    _MainForm.SelectServiceNodeToLoad("Quotes", "navMainQuotes", true);
                    _MainForm.MainQuoteTree.Nodes["navMainQuotes"].Selected = true;
                }
                else
                {
                    // For non-Client sources the "Unit Quotes" layout and its node under
                    // navMainQuotes are used instead of "Quotes".
                    sCriteria = "UNITID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _GridLayouts["Unit Quotes"].SubstituteCriteria = sCriteria;
                    bool ret;
                    ret = _MainForm.SelectServiceNodeToLoad("Quotes", "navMainUnitQuotes", true);
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Quotes"];
                    _MainForm.MainQuoteTree.Nodes["navMainQuotes"].Nodes["navMainUnitQuotes"].Selected = true;
                }
            }
            else if (e.Tool.Key.Contains("SHOW_ALL_PM"))
            {
                if (tid.RootObjectType == BLL.RootObjectTypes.Client)
                {
                    sCriteria = "SOLDTOCUSTOMERID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["PM"];
                    _GridLayouts["PMs"].SubstituteCriteria = sCriteria;
                    bool ret;
                    ret = _MainForm.SelectServiceNodeToLoad("PM", "navMainPMs", true);
                    _MainForm.MainPMTree.Nodes["navMainPMs"].Selected = true;
                }
                else
                {
                    // For non-Client sources the "UnitPMs" layout is filtered by UNITID and its
                    // node under navMainPMs is selected.
                    sCriteria = "UNITID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.ForceNavPaneTreesUpdate();
                    _GridLayouts["UnitPMs"].SubstituteCriteria = sCriteria;
                    bool x;
                    x = _MainForm.SelectServiceNodeToLoad("PM", "navMainUnitPMs", true);
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["PM"];
                    _MainForm.MainPMTree.Nodes["navMainPMs"].Nodes["navMainUnitPMs"].Selected = true;
                }
            }
            else if (e.Tool.Key.Contains("SHOW_ALL_INVENTORY"))
            {
                // Only a Client source does anything here; other types still reach the close or
                // minimize step below.
                if (tid.RootObjectType == BLL.RootObjectTypes.Client)
                {
                    sCriteria = "SOLDTOCUSTOMERID='" + tid.ID.ToString().ToUpper() + "'";
                    _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Inventory"];
                    // Check-state events are disabled while the Inventory item is checked in code
                    // and re-enabled right after, so the change raises no ItemCheckStateChanged
                    // event.
                    _MainForm.UltraExplorerBar1.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, false);
                    _MainForm.UltraExplorerBar1.SelectedGroup.Items["Inventory"].Checked = true;
                    _MainForm.UltraExplorerBar1.EventManager.SetEnabled(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarEventIds.ItemCheckStateChanged, true);
                    _GridLayouts["Inventory by Workorder"].SubstituteCriteria = sCriteria;
                    bool ret;
                    ret = _MainForm.SelectServiceNodeToLoad("Inventory", "Inventory", true);
                }
            }

            // The unit, customer and head office edit forms are closed; every other form is
            // minimized.
            if ((theForm.Name == "FormEditUnit") || (theForm.Name == "FormEditCustomer") || (theForm.Name == "FormEditHeadOffice"))
            {
                theForm.Close();
                return;
            }
            theForm.WindowState = System.Windows.Forms.FormWindowState.Minimized;
        }



        /// <summary>
        /// Matching tools are gathered first and removed afterwards, so the collection is not
        /// changed while it is being enumerated.
        /// </summary>
        public static void ShowAllRemoveMenu(UltraToolbarsManager T)
        {
            System.Collections.ArrayList removeTools = new System.Collections.ArrayList();
            foreach (ToolBase t in T.Tools)
            {
                // This matches every button built by ShowAllInsertMenuItem and the popup itself.
                if (t.Key.StartsWith("ShowAllLocalize") == true || t.Key == "ShowAllSpecialMenu")
                    removeTools.Add(t);
            }
            foreach (ToolBase t in removeTools)
                T.Tools.Remove(t);
        }



        #region LOCALIZE helper
        //store form names and a list of all control and property names encountered as the UI is built.
        private static Dictionary<string, List<string>> LocalizeHelper
        {
            get
            {
                // Created on first access. It then lives for the rest of the process, so keys
                // accumulate across every form that is opened.
                if (_LocalizeHelper == null)
                {
                    _LocalizeHelper = new Dictionary<string, List<string>>() { };
                }
                return _LocalizeHelper;
            }
        }


        public static void LocalizeHelperInsertMenu(UltraToolbarsManager T, System.Windows.Forms.Form theForm)
        {
            //remove existing menu item on Tools and context
            LocalizeHelperRemoveMenu(T);

            // This result is also stored in the static ShowLocalizeMenu, which the grid overload
            // checks. Grid keys are therefore collected only after a call here has set it to true.
            ShowLocalizeMenu = (BLL.User.IsAdmin || BLL.AyaBizUtils.Lite);

            if (ShowLocalizeMenu == false)
                return;

            //suck em out
            if (!LocalizeHelper.ContainsKey(theForm.Name))
            {
                LocalizeHelperAddKey(theForm.Name, theForm);
            }

            //Create an instance of the button
            ButtonTool b;
            b = new ButtonTool("LocalizeHelperTool");
            b.SharedProps.Caption = _ControlText.GetLocalizedText("Localization");
            b.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;
            // The form name in Tag is the dictionary key the click handler uses to find the list.
            b.SharedProps.Tag = theForm.Name;
            b.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(LocalizeHelperToolClick);

            //make main tool available
            int i = T.Tools.Add(b); //must be added to tools for reference by other tools
            //add a single instance of the tool to the File menu
            UltraToolbar fileTbar = T.Toolbars[0];
            ToolBase itm = fileTbar.Tools.AddTool("LocalizeHelperTool");
        }

        /// <summary>
        /// Prefix matching removes the "LocalizeHelperTool" button and any tool whose key begins
        /// with that text.
        /// </summary>
        public static void LocalizeHelperRemoveMenu(UltraToolbarsManager T)
        {
            //remove
            System.Collections.ArrayList removeTools = new System.Collections.ArrayList();
            foreach (ToolBase t in T.Tools)
            {
                if (t.Key.StartsWith("LocalizeHelperTool") == true)
                    removeTools.Add(t);
            }
            foreach (ToolBase t in removeTools)
                T.Tools.Remove(t);
        }


        static void LocalizeHelperToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // The Tag is the form name set by LocalizeHelperInsertMenu.
            LocalizeDumpFormKeys((string)e.Tool.SharedProps.Tag);
        }
        static void LocalizeDumpFormKeys(string formName)
        {
            // The indexer needs the form to be in the dictionary; LocalizeHelperInsertMenu adds it
            // before the button exists. The dialog gets the stored list itself, not a copy.
            LocalizeHelperForm frmLH = new LocalizeHelperForm(LocalizeHelper[formName]);
            System.Windows.Forms.DialogResult dr = frmLH.ShowDialog();
            // The modal dialog is disposed once it closes; its result is not used.
            frmLH.Dispose();
        }

        /// <summary>
        /// Add a localization key to the list kept for a form
        /// </summary>
        static void LocalizeHelperAddKey(string formName, string theText)
        {
            //remvove ~Localize~ part since it is at the start of all captions
            //in ui controls (keyed ui controls)
            theText = theText.Replace("~Localize~", "");

            // The list for a form is created on the first key. A duplicate is skipped after the
            // marker is removed, so "~Localize~Save" seen twice is stored once as "Save".
            if (!LocalizeHelper.ContainsKey(formName))
                LocalizeHelper.Add(formName, new List<string>() { });
            if (!LocalizeHelper[formName].Contains(theText))
                LocalizeHelper[formName].Add(theText);
        }

        /// <summary>
        /// Go through UltraExplorerBar and extract keys
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar Bar)
        {
            foreach (Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup Group in Bar.Groups)
            {
                // Only keys with the marker are recorded. The group key is passed with its marker
                // and stripped in LocalizeHelperAddKey.
                if (Group.Key.StartsWith("~Localize~") == true)
                {
                    LocalizeHelperAddKey(formNameKey, Group.Key);
                }
                // A container group holds hosted controls rather than items. Those controls go to
                // the Control overload, and the item loop is skipped.
                if (Group.Settings.Style == Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer)
                {
                    foreach (System.Windows.Forms.Control c in Group.Container.Controls)
                        LocalizeHelperAddKey(formNameKey, c);
                    continue;
                }
                foreach (Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem Item in Group.Items)
                {
                    if (Item.Key.StartsWith("~Localize~") == true)
                    {
                        LocalizeHelperAddKey(formNameKey, Item.Key);
                    }
                }
            }
        }

        /// <summary>
        /// Go through the child nodes of an UltraTreeNode and extract keys
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, Infragistics.Win.UltraWinTree.UltraTreeNode t)
        {
            // Walks the whole subtree depth first. The text of the starting node itself is never
            // checked, only that of its descendants.
            foreach (Infragistics.Win.UltraWinTree.UltraTreeNode Node in t.Nodes)
            {
                if (Node.Text.StartsWith("~Localize~") == true)
                {
                    LocalizeHelperAddKey(formNameKey, Node.Text);
                }
                LocalizeHelperSuckOutKeys(formNameKey, Node);
            }
        }

        /// <summary>
        /// Go through Grid columns headers and suck out keys
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, UltraGrid Grid)
        {
            // Unlike the other overloads, this one does nothing until ShowLocalizeMenu has been
            // set to true.
            if (ShowLocalizeMenu == false)
                return;
            foreach (Infragistics.Win.UltraWinGrid.UltraGridBand B in Grid.DisplayLayout.Bands)
            {
                foreach (UltraGridColumn col in B.Columns)
                {
                    if (col.Header.Caption.StartsWith("~Localize~") == true)
                    {
                        // Colons are removed as well, so a caption "~Localize~Name:" is stored as
                        // "Name".
                        LocalizeHelperAddKey(formNameKey, col.Header.Caption.Replace("~Localize~", "").Replace(":", ""));
                    }
                }
            }
        }


        /// <summary>
        /// Go through UltraTabControl and extract keys
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, Infragistics.Win.UltraWinTabControl.UltraTab t)
        {
            // Each control on the tab page is handed to the Control overload of
            // LocalizeHelperAddKey.
            foreach (System.Windows.Forms.Control c in (t.TabPage.Controls))
                LocalizeHelperAddKey(formNameKey, c);
        }

        /// <summary>
        /// Go through UltraToolsManager and extract keys
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, Infragistics.Win.UltraWinToolbars.UltraToolbarsManager tbm)
        {
            // Toolbar keys are checked first, then every tool registered in the manager.
            foreach (Infragistics.Win.UltraWinToolbars.UltraToolbar utb in tbm.Toolbars)
            {
                if (utb.Key.StartsWith("~Localize~") == true)
                    LocalizeHelperAddKey(formNameKey, utb.Key);
            }
            foreach (Infragistics.Win.UltraWinToolbars.ToolBase tb in tbm.Tools)
            {
                if (tb.Key.StartsWith("~Localize~") == true)
                    LocalizeHelperAddKey(formNameKey, tb.Key);
                // Inside a popup only LabelTool and StateButtonTool children are examined. Other
                // child types are looked at only if they also appear in the manager's Tools.
                if (tb is Infragistics.Win.UltraWinToolbars.PopupMenuTool)
                {
                    Infragistics.Win.UltraWinToolbars.PopupMenuTool sm =
                        (Infragistics.Win.UltraWinToolbars.PopupMenuTool)tb;
                    foreach (Infragistics.Win.UltraWinToolbars.ToolBase t in sm.Tools)
                    {
                        if (t is Infragistics.Win.UltraWinToolbars.LabelTool)
                        {
                            Infragistics.Win.UltraWinToolbars.LabelTool l =
                                (Infragistics.Win.UltraWinToolbars.LabelTool)t;
                            if (l.Key.StartsWith("~Localize~") == true)
                                LocalizeHelperAddKey(formNameKey, l.Key);
                            continue;
                        }
                        if (t is Infragistics.Win.UltraWinToolbars.StateButtonTool)
                        {
                            Infragistics.Win.UltraWinToolbars.StateButtonTool l =
                                (Infragistics.Win.UltraWinToolbars.StateButtonTool)t;
                            if (l.Key.StartsWith("~Localize~") == true)
                                LocalizeHelperAddKey(formNameKey, l.Key);
                            continue;
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Go through UltraDockManager (DockableControlPane)
        /// </summary>
        public static void LocalizeHelperSuckOutKeys(string formNameKey, Infragistics.Win.UltraWinDock.UltraDockManager udm)
        {
            foreach (Infragistics.Win.UltraWinDock.DockAreaPane dap in udm.DockAreas)
            {
                foreach (Infragistics.Win.UltraWinDock.DockablePaneBase d in dap.Panes)
                {
                    // The pane's tab text is recorded when it carries the marker.
                    if (d.TextTab.StartsWith("~Localize~") == true)
                        LocalizeHelperAddKey(formNameKey, d.TextTab);
                    // A control pane's hosted control is also sent to the Control overload,
                    // whatever its tab text.
                    if (d is Infragistics.Win.UltraWinDock.DockableControlPane)
                        LocalizeHelperAddKey(formNameKey, ((Infragistics.Win.UltraWinDock.DockableControlPane)d).Control);
                }
            }
        }
        #endregion
    }
}
