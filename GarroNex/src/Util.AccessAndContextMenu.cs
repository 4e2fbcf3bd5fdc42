/*
 * Sets the read-only state of form editors and grids, and builds and handles popup context menus
 * for clients, units and loan items. SetAccess walks a control's children and recurses into
 * panels, while SetAccessOnGrid handles one grid and also keeps its delete button in step.
 * DisplayObjectContextMenu creates a new toolbars manager inside the given control and registers
 * button tools whose Tag holds a TypeAndID. It adds those tools by key to a popup, attaches
 * MenuToolColorAction_ToolClick and shows the popup. The click handler dispatches on the tool key:
 * it starts a new work order, quote or PM, opens client notes, or sets link criteria on a grid
 * layout in _GridLayouts and moves _MainForm to that list. NewWorkorder asks for a template
 * through ClientSelector and then opens the lite or the full work order form.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;

using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using GARRATO.WinForm.Controls;

namespace GarroNex
{
    /// <summary>
    /// Utility functions shared across the app
    /// </summary>
    /// 

    public partial class Util
    {
        /// <summary>
        /// Applies ReadOnly to each direct child of c by its type, and recurses only into Panel
        /// children, so editors inside other container types are not reached. Text, currency and
        /// combo editors use ReadOnly, the date picker uses GZReadOnly, and the check editor is
        /// enabled or disabled instead. bNoDelete matters only for grids that are being made
        /// editable.
        /// </summary>
        public static void SetAccess(Boolean ReadOnly, Control c, Boolean bNoDelete)
        {
            foreach (Control x in c.Controls)
            {
                //RECURSE CHILDREN
                if (x is System.Windows.Forms.Panel)
                {
                    // The same flags are passed down, so nested panels get the same treatment as
                    // the top level.
                    SetAccess(ReadOnly, x, bNoDelete);
                }
                else if (x is UltraTextEditor)
                {
                    ((UltraTextEditor)x).ReadOnly = ReadOnly;
                }
                else if (x is UltraCurrencyEditor)
                {
                    ((UltraCurrencyEditor)x).ReadOnly = ReadOnly;
                }
                else if (x is GZDateTimePicker)
                {
                    ((GZDateTimePicker)x).GZReadOnly = ReadOnly;
                }
                else if (x is UltraComboEditor)
                {
                    ((UltraComboEditor)x).ReadOnly = ReadOnly;
                }
                else if (x is UltraCheckEditor)
                {
                    ((UltraCheckEditor)x).Enabled = !ReadOnly;
                }
                else if (x is UltraGrid)
                {
                    // In this path a read-only grid loses add, delete and update, but no delete
                    // button is added or removed, unlike in SetAccessOnGrid.
                    UltraGrid ug = (UltraGrid)x;
                    if (ReadOnly)
                    {
                        ug.DisplayLayout.Override.AllowAddNew = AllowAddNew.No ;
                        ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                        ug.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
                    }
                    else
                    {
                        // A grid named mvContractItemsGrid keeps its current add-new and delete
                        // settings when made editable, and only AllowUpdate is switched on.
                        // Example: SetAccess(false, form, true) on a form with that grid and one
                        // other grid gives the other grid FixedAddRowOnTop and AllowDelete False,
                        // while the named grid only gets AllowUpdate True.
                        if (ug.Name != "mvContractItemsGrid")
                        {
                            ug.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                            if (bNoDelete == false)
                                ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                            else
                                ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                        }
                        // This runs for every editable grid, including the named one.
                        ug.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
                    }
                } 
            }

        }





        /// <summary>
        /// Works on one grid. c must be an UltraGrid or the cast throws InvalidCastException. The
        /// delete button is added or removed together with the AllowDelete flag.
        /// </summary>
        public static void SetAccessOnGrid(Boolean ReadOnly, Control c, Boolean bNoDelete)
        {
            UltraGrid ug = (UltraGrid)c;
            if (ReadOnly)
            {
                ug.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                ug.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
                // When the grid is read-only, the delete button is removed whatever bNoDelete is.
                GarroNex.Util.GridRemoveDeleteButton(ug);
            }
            else
            {
                // The same exception as in SetAccess applies: the named grid's add and delete
                // settings and its delete button are left untouched.
                if (ug.Name != "mvContractItemsGrid")
                {
                    ug.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                    if (bNoDelete == false)
                    {
                        ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                        // Trace for ReadOnly false and bNoDelete false on an ordinary grid:
                        // FixedAddRowOnTop, AllowDelete True, delete button added, then
                        // AllowUpdate True.
                        GarroNex.Util.GridAddDeleteButton(ug);
                    }
                    else
                    {
                        ug.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                        GarroNex.Util.GridRemoveDeleteButton(ug);
                    }
                }
                ug.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            }
        }


        /// <summary>
        /// Display an interactive context menu based on passed in type
        /// </summary>
        /// <param name="ObjectType"></param>
        /// <param name="ID"></param>
        /// <param name="InsideForm"></param>
        public static bool DisplayObjectContextMenu(RootObjectTypes ObjectType, Guid ID, Control InsideForm)
        {
            // An empty ID returns false before any menu objects are created. The caller gets true
            // only when a popup was actually shown.
            if (ID == Guid.Empty)
                return false;
            // A new manager is made on every call and docked within InsideForm. Tools must be in
            // the manager's Tools collection before the popup can refer to them by key.
            UltraToolbarsManager mvuToolBar2 = new UltraToolbarsManager();
            mvuToolBar2.DockWithinContainer = InsideForm;
            mvuToolBar2.UseLargeImagesOnMenu = true;
            PopupMenuTool ConTextMenu = new PopupMenuTool("ConTextMenu");
            // The popup is registered under the key "ConTextMenu", and ShowPopup uses that key at
            // the end.
            mvuToolBar2.Tools.Add(ConTextMenu);

            switch (ObjectType)
            {
                case RootObjectTypes.Client:
                    #region CLIENT
                    ConTextMenu.Settings.SideStripText = _ControlText.GetLocalizedText("Actions");
                    ConTextMenu.Settings.SideStripWidth = 12;
                    ConTextMenu.Settings.IsSideStripVisible = DefaultableBoolean.True;
                    // Each button's Tag holds the object type and ID, so the shared click handler
                    // knows the target without any other state.
                    ButtonTool mvToolWView = new ButtonTool("WorkOrderInsertView");
                    mvToolWView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.ServiceWorkorder32;
                    mvToolWView.SharedProps.Caption = _ControlText.GetLocalizedText("Work order");
                    mvToolWView.SharedProps.Tag = new TypeAndID(ObjectType, ID);
                    ButtonTool mvToolQView = new ButtonTool("QuoteInsertView");
                    mvToolQView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.Quote32;
                    mvToolQView.SharedProps.Caption = _ControlText.GetLocalizedText("Quote");
                    mvToolQView.SharedProps.Tag = new TypeAndID(ObjectType, ID);
                    ButtonTool mvToolPMView = new ButtonTool("PMInsertView");
                    mvToolPMView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.PreventiveMaintenance32;
                    mvToolPMView.SharedProps.Caption = _ControlText.GetLocalizedText("Preventive maintenance");
                    mvToolPMView.SharedProps.Tag = new TypeAndID(ObjectType, ID);

                    ButtonTool mvToolNotesView = new ButtonTool("ClientNotes");
                    mvToolNotesView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.ClientNotes32;
                    mvToolNotesView.SharedProps.Caption = _ControlText.GetLocalizedText("Client notes");
                    mvToolNotesView.SharedProps.Tag = new TypeAndID(ObjectType, ID);

                    // The Info Link button gets no image, unlike the other client entries.
                    ButtonTool mvToolTriggerView = new ButtonTool("InfoLinkTriggerView");
                    mvToolTriggerView.SharedProps.Caption = _ControlText.GetLocalizedText("Info Link");
                    mvToolTriggerView.SharedProps.Tag = new TypeAndID(ObjectType, ID);





                    // Registering a tool and adding it to the popup are separate steps. The keys
                    // must match the ButtonTool constructor names and the cases in the click
                    // handler's switch.
                    int iWin = mvuToolBar2.Tools.Add(mvToolWView);
                    // In Lite mode the quote and PM tools are neither registered nor added. The
                    // Lite check is repeated for AddTool, so both checks must agree, or the popup
                    // would refer to a key the manager doesn't hold.
                    if (!AyaBizUtils.Lite)
                    {
                        int iQui = mvuToolBar2.Tools.Add(mvToolQView);
                        int iPM = mvuToolBar2.Tools.Add(mvToolPMView);
                    }
                    int iNotes = mvuToolBar2.Tools.Add(mvToolNotesView);
                    int iTrigger = mvuToolBar2.Tools.Add(mvToolTriggerView);

                    ConTextMenu.Tools.AddTool("WorkOrderInsertView");
                    if (!AyaBizUtils.Lite)
                        ConTextMenu.Tools.AddTool("QuoteInsertView");
                    if (!AyaBizUtils.Lite)
                        ConTextMenu.Tools.AddTool("PMInsertView");
                    ToolBase MenuClientNotes = ConTextMenu.Tools.AddTool("ClientNotes");
                    ToolBase MenuTrigger = ConTextMenu.Tools.AddTool("InfoLinkTriggerView");

                    // Plugin entries are added only when AyaBizUtils.Right returns more than 1 for
                    // this type. The client is loaded so that the plugin menu data carries the
                    // full object.
                    if (AyaBizUtils.Right(ObjectType) > 1)
                    {
                        Client myTempClient = Client.GetItem(ID);
                        PluginInsertMenu(mvuToolBar2, new PluginMenuOptionData(true, ObjectType, myTempClient, null));
                    }
                    #endregion
                    break;
                case RootObjectTypes.Unit:
                    #region UNIT
                    // The unit menu always offers work order and PM, with no Lite check, unlike
                    // the client menu.
                    ConTextMenu.Settings.SideStripText = _ControlText.GetLocalizedText("Asset");
                    ConTextMenu.Settings.SideStripWidth = 24;
                    ConTextMenu.Settings.IsSideStripVisible = DefaultableBoolean.True;
                    ButtonTool mvToolQWView = new ButtonTool("WorkOrderInsertView");
                    mvToolQWView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.ServiceWorkorder32;
                    mvToolQWView.SharedProps.Caption = _ControlText.GetLocalizedText("Work order");
                    mvToolQWView.SharedProps.Tag = new TypeAndID(ObjectType, ID);
                    ButtonTool mvToolQPMView = new ButtonTool("PMInsertView");
                    mvToolQPMView.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.PreventiveMaintenance32;
                    mvToolQPMView.SharedProps.Caption = _ControlText.GetLocalizedText("Preventive maintenance");
                    mvToolQPMView.SharedProps.Tag = new TypeAndID(ObjectType, ID);
                    ButtonTool mvToolQTriggerView = new ButtonTool("InfoLinkTriggerView");
                    mvToolQTriggerView.SharedProps.Caption = _ControlText.GetLocalizedText("Info Link");
                    mvToolQTriggerView.SharedProps.Tag = new TypeAndID(ObjectType, ID);


                    int iQWin = mvuToolBar2.Tools.Add(mvToolQWView);
                    int iQPM = mvuToolBar2.Tools.Add(mvToolQPMView);
                    int iQTrigger = mvuToolBar2.Tools.Add(mvToolQTriggerView);

                    ConTextMenu.Tools.AddTool("WorkOrderInsertView");
                    ConTextMenu.Tools.AddTool("PMInsertView");
                    ConTextMenu.Tools.AddTool("InfoLinkTriggerView");

                    // The same rights check as for clients decides whether the unit is loaded and
                    // plugin entries are added.
                    if (AyaBizUtils.Right(ObjectType) > 1)
                    {
                        Unit myTempUnit = Unit.GetItem(ID);
                        PluginInsertMenu(mvuToolBar2, new PluginMenuOptionData(true, ObjectType, myTempUnit, null));
                    }
                    #endregion
                    break;
                case RootObjectTypes.LoanItem:
                    #region SERVICEBIN
                    // A loan item gets only Info Link, plus the copy-link entry below when not
                    // Lite, and no plugin entries.
                    ConTextMenu.Settings.SideStripText = _ControlText.GetLocalizedText("Service bin");
                    ConTextMenu.Settings.SideStripWidth = 24;
                    ConTextMenu.Settings.IsSideStripVisible = DefaultableBoolean.True;
                    ButtonTool mvToolSBTrigger = new ButtonTool("InfoLinkTriggerView");
                    mvToolSBTrigger.SharedProps.Caption = _ControlText.GetLocalizedText("Info Link");
                    mvToolSBTrigger.SharedProps.Tag = new TypeAndID(ObjectType, ID);


                    int iSBTrigger = mvuToolBar2.Tools.Add(mvToolSBTrigger);

                    ToolBase MenuSBTrigger = ConTextMenu.Tools.AddTool("InfoLinkTriggerView");

                    #endregion
                    break;
                // Any other type returns false, and no popup is shown.
                default:
                    return false;
            }

            // When not Lite, the copy-link entry is added last to the menu of every supported
            // type.
            if (!AyaBizUtils.Lite)
            {
                ButtonTool mvToolCopyLink = new ButtonTool("CopyGarroNexLink");
                mvToolCopyLink.SharedProps.AppearancesLarge.Appearance.Image = GarroNex.Properties.Resources.GarroNexLink32;
                mvToolCopyLink.SharedProps.Tag = new TypeAndID(ObjectType, ID);
                int iCopyLink = mvuToolBar2.Tools.Add(mvToolCopyLink);
                ToolBase MenuCopyLink = ConTextMenu.Tools.AddTool("CopyGarroNexLink");
            }

            // The handler is attached to this call's own manager. Each menu built here therefore
            // has exactly one subscription.
            mvuToolBar2.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(MenuToolColorAction_ToolClick);
            mvuToolBar2.ShowPopup("ConTextMenu", InsideForm);
            return true;
        }







        /// <summary>
        /// Handles every entry of the context menu by tool key. A null Tag is ignored for all keys
        /// except CopyGarroNexLink, which casts the Tag without checking it.
        /// </summary>
        private static void  MenuToolColorAction_ToolClick(System.Object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
        {
            // The cases match the keys given to the ButtonTools in DisplayObjectContextMenu.
            switch (e.Tool.Key)
            {
                case "WorkOrderInsertView":
                    if (e.Tool.SharedProps.Tag != null)
                        NewWorkorder((TypeAndID)e.Tool.SharedProps.Tag);
                    break;
                case "QuoteInsertView":
                    if (e.Tool.SharedProps.Tag != null)
                        NewQuote((TypeAndID)e.Tool.SharedProps.Tag);
                    break;
                case "PMInsertView":
                    if (e.Tool.SharedProps.Tag != null)
                        NewPM((TypeAndID)e.Tool.SharedProps.Tag);
                    break;
                case "ClientNotes":
                    if (e.Tool.SharedProps.Tag != null)
                    {
                        // The notes dialog is modal and gets only the ID from the Tag.
                        ClientNotesForm cfm = new ClientNotesForm();
                        cfm.ClientID = ((TypeAndID)e.Tool.SharedProps.Tag).ID;
                        cfm.ShowDialog();
                    }
                    break;

                case "InfoLinkTriggerView":
                    // Info Link builds an SQL fragment wrapped in a CDATA section inside a Link
                    // element. It stores that fragment as SubstituteCriteria on a named grid
                    // layout, then moves the main form to that list.
                    if (e.Tool.SharedProps.Tag == null)
                        break;
                    TypeAndID tScribeKey = (TypeAndID)e.Tool.SharedProps.Tag;
                    // A Tag whose type is not one of the three cases below does nothing.
                    switch (tScribeKey.RootObjectType)
                    {
                        case RootObjectTypes.Client:
                            System.Text.StringBuilder sbWin = new System.Text.StringBuilder();
                            sbWin.Append(@"<Link><![CDATA[AND WORKORDER.ID IN (");
                            sbWin.Append(@"SELECT nfi.A FROM NeuralNodeItem nfi INNER JOIN  NeuralNode nf ON  nfi.NeuralNodeID = nf.ID ");
                            sbWin.Append("where nfi.ObjectType=3 AND nf.Name ='");
                            // Single quotes are doubled so the name can sit inside an SQL string
                            // literal; for example Bob's Shop becomes Bob''s Shop.
                            sbWin.Append(NameFetcher.GetItem("NeuralNode", "Client", tScribeKey.ID).RecordName.Replace("'", "''"));
                            sbWin.Append("' AND nf.ClientID='");
                            sbWin.Append(tScribeKey.ID.ToString().ToUpper());
                            sbWin.Append(@"'");
                            sbWin.Append(@")]]></Link>");
                            // The criteria are stored before the list node is selected and loaded.
                            // The explorer group and the tree node are then both set, so the
                            // selection shown matches the loaded list.
                            _GridLayouts["WorkorderItemList"].SubstituteCriteria = sbWin.ToString();
                            _MainForm.SelectServiceNodeToLoad("Workorders", "Workorders", true);
                            _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Workorders"];
                            _MainForm.MainServiceTree.Nodes["Workorders"].Selected=true;
                            break;
                        case RootObjectTypes.Unit:
                            System.Text.StringBuilder sbUnitTrigger = new System.Text.StringBuilder();
                            sbUnitTrigger.Append(@"<Link><![CDATA[AND WORKORDERITEM.UNITID IN (");
                            sbUnitTrigger.Append(@"SELECT nfi.A FROM NeuralNodeItem nfi INNER JOIN  NeuralNode nf ON  nfi.NeuralNodeID = nf.ID ");
                            sbUnitTrigger.Append("where nfi.ObjectType=7 AND nf.Name ='");
                            // The unit's name comes from UnitNameFetcher and gets the same quote
                            // doubling as the client name.
                            sbUnitTrigger.Append(UnitNameFetcher.GetUnitNameFromUnitID(tScribeKey.ID).Replace("'", "''"));
                            sbUnitTrigger.Append("' AND nf.ClientID='");
                            sbUnitTrigger.Append(tScribeKey.ID.ToString().ToUpper());
                            sbUnitTrigger.Append(@"'");
                            sbUnitTrigger.Append(@")]]></Link>");
                            // The unit case targets the UnitWorkorderItemList layout and filters
                            // WORKORDERITEM.UNITID instead of WORKORDER.ID.
                            _GridLayouts["UnitWorkorderItemList"].SubstituteCriteria = sbUnitTrigger.ToString();
                            _MainForm.SelectServiceNodeToLoad("Workorders","Units", true);
                            _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Workorders"];
                            _MainForm.MainServiceTree.Nodes["Workorders"].Nodes["Units"].Selected = true;
                            break;
                        case RootObjectTypes.LoanItem:
                            System.Text.StringBuilder sbSbTrigger = new System.Text.StringBuilder();
                            sbSbTrigger.Append(@"<Link><![CDATA[ AND WORKORDER.ID IN (");
                            sbSbTrigger.Append(@"SELECT nfi.A FROM NeuralNodeItem nfi INNER JOIN  NeuralNode nf ON  nfi.NeuralNodeID = nf.ID ");
                            sbSbTrigger.Append(@"where nfi.ObjectType=15 ");
                            // The loan item case matches any node name containing !SERVICEBIN!
                            // through LIKE, so no name lookup is needed.
                            sbSbTrigger.Append(@"AND nf.Name LIKE '%!SERVICEBIN!%");
                            sbSbTrigger.Append("' AND nf.ClientID='");
                            sbSbTrigger.Append(tScribeKey.ID.ToString().ToUpper());
                            sbSbTrigger.Append(@"'");
                            sbSbTrigger.Append(@")]]></Link>");
                            // The loan item case uses the ServiceBinWorkorderItemList layout and
                            // selects the Service bins node below Workorders and Units.
                            _GridLayouts["ServiceBinWorkorderItemList"].SubstituteCriteria = sbSbTrigger.ToString();
                            _MainForm.SelectServiceNodeToLoad("Workorders", "Service bins", true);
                            _MainForm.UltraExplorerBar1.SelectedGroup = _MainForm.UltraExplorerBar1.Groups["Workorders"];
                            _MainForm.MainServiceTree.Nodes["Workorders"].Nodes["Units"].Nodes["Service bins"].Selected = true;
                            break;
                    }
                    break;
                case "CopyGarroNexLink":
                    // Sends the Tag's type and ID on to CopyGarroNexUrl.
                    CopyGarroNexUrl((TypeAndID)e.Tool.SharedProps.Tag);
                    break;
            }
        }


        public static void NewWorkorder(TypeAndID From)
        {
            #region workorder
            // Only a Client or Unit source is handled, and anything else returns without any
            // dialog.
            if (From.RootObjectType != RootObjectTypes.Client && From.RootObjectType != RootObjectTypes.Unit)
                return;

            Unit u = null;
            // For a unit source the unit is loaded first, because its ClientID preselects the
            // client in the selector and later becomes the work order's client.
            if (From.RootObjectType == RootObjectTypes.Unit)
                u = Unit.GetItemMRU(From.ID, false);

            Workorder myWorkOrder = null;
            try
            {
                switch (From.RootObjectType)
                {
                    case RootObjectTypes.Client:
                        // The selector offers service templates, and Cancel returns without
                        // creating anything. With a template chosen, the work order is built from
                        // that template and the selected client. Otherwise it is a plain service
                        // work order. Either way, ClientID is then set to From.ID further down.
                        ClientSelector cs = new ClientSelector(WorkorderTypes.TemplateService);
                        cs.SelectedClientID = From.ID;
                        System.Windows.Forms.DialogResult dr = cs.ShowDialog();
                        if(dr==DialogResult.Cancel)return;
                        if (cs.SelectedTemplateID != Guid.Empty)
                            myWorkOrder = Workorder.NewItem(cs.SelectedTemplateID, cs.SelectedClientID);
                        else
                            myWorkOrder = Workorder.NewItem(WorkorderTypes.Service);
                        break;
                    case RootObjectTypes.Unit:
                        ClientSelector cs2 = new ClientSelector(WorkorderTypes.TemplateService);
                        cs2.SelectedClientID = u.ClientID;
                        System.Windows.Forms.DialogResult dr2 = cs2.ShowDialog();
                        if (dr2 == DialogResult.Cancel) return;
                        if(cs2.SelectedTemplateID != Guid.Empty)
                            myWorkOrder = Workorder.NewItem(cs2.SelectedTemplateID, cs2.SelectedClientID);
                        else
                            myWorkOrder = Workorder.NewItem(WorkorderTypes.Service);
                        break;
                }
            }
            catch (TrialException tex)
            {
                string s = tex.ToString();
                PromptRestricted();
                return;
            }

            // For a unit source, the first work order item gets the unit and the work order takes
            // the unit's client, so WorkorderItems must hold at least one item here.
            switch (From.RootObjectType)
            {
                case RootObjectTypes.Client:
                    myWorkOrder.ClientID = From.ID;
                    break;
                case RootObjectTypes.Unit:
                    myWorkOrder.WorkorderItems[0].UnitID = From.ID;
                    myWorkOrder.ClientID = u.ClientID;
                    break;
            }
            // The lite form is used only for a client source in Lite mode; it is shown modally and
            // disposed afterwards. A unit source, or any source when not Lite, opens the full form
            // without blocking, and that form is not disposed here.
            if (AyaBizUtils.Lite && From.RootObjectType == RootObjectTypes.Client)
            {
                WorkorderFormLite f = new WorkorderFormLite();
                f.WorkorderToEdit = myWorkOrder;
                f.GoTo = RootObjectTypes.WorkorderItem;
                System.Windows.Forms.DialogResult dr = f.ShowDialog();
                f.Dispose();
            }
            else
            {
                GarroNex.WorkorderForm f = new GarroNex.WorkorderForm();
                f.WorkorderToEdit = myWorkOrder;
                // GoTo is set before Show, so the form has it when it opens.
                f.GoTo = RootObjectTypes.WorkorderItem;
                f.Show();
            }
            #endregion
        }
    }
}
