using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace GarroNex
{
    /// <summary>
    /// Util members that the program's files call and no file held: record editing, hotkeys, the
    /// wiki page opener, the localize helper's state and the control-tree walkers.
    /// </summary>
    public partial class Util
    {
        #region Localize helper state
        private static Dictionary<string, List<string>> _LocalizeHelper = null;

        /// <summary>Set by LocalizeHelperInsertMenu: true for an administrator or in Lite.</summary>
        internal static bool ShowLocalizeMenu = false;
        #endregion

        /// <summary>Plug-in loading trace, written only when debug logging is on.</summary>
        private static void debugLog(string msg)
        {
            if (log.IsDebugEnabled)
                log.Debug(msg);
        }

        /// <summary>Text of the empty entry that value lists put first.</summary>
        public static string NoSelectionString
        {
            get
            {
                return _ControlText.GetLocalizedText("UI.Label.NoSelection");
            }
        }

        #region Hotkeys
        /// <summary>
        /// The action bound to a key combination. Form-level hotkeys all use Ctrl (the callers
        /// pass only modified keys); anything else is NoAction.
        /// </summary>
        public static HotKeyAction HotKeys(Keys keyData)
        {
            switch (keyData)
            {
                case Keys.Control | Keys.W:
                case Keys.Control | Keys.F4:
                    return HotKeyAction.CloseForm;
                case Keys.Control | Keys.Shift | Keys.W:
                    return HotKeyAction.NewWorkorder;
                case Keys.Control | Keys.Shift | Keys.M:
                    return HotKeyAction.NewPreventiveMaintenance;
                case Keys.Control | Keys.Shift | Keys.Q:
                    return HotKeyAction.NewQuote;
                case Keys.Control | Keys.Shift | Keys.C:
                    return HotKeyAction.NewClient;
                case Keys.Control | Keys.Shift | Keys.U:
                    return HotKeyAction.NewUnit;
                case Keys.Control | Keys.Shift | Keys.P:
                    return HotKeyAction.NewPart;
                case Keys.Control | Keys.F1:
                    return HotKeyAction.Help;
                case Keys.Control | Keys.Shift | Keys.F:
                    return HotKeyAction.GridFilterCriteria;
                case Keys.Control | Keys.Shift | Keys.Alt | Keys.E:
                    return HotKeyAction.EmptyWorkingSet;
            }
            return HotKeyAction.NoAction;
        }
        #endregion

        #region Record editing
        /// <summary>
        /// Opens the editor for a record of the given type. AyaBizUtils.NewObjectGuid as the ID
        /// opens a new record. Editors are modal, except work orders, which open (or come to the
        /// front) in their own window. Returns true when an editor was shown, false when the type
        /// has no editor.
        /// </summary>
        public static bool EditRecord(RootObjectTypes ObjectType, Guid ID, Form Owner)
        {
            bool isNew = ID == AyaBizUtils.NewObjectGuid;
            Form f = null;
            switch (ObjectType)
            {
                case RootObjectTypes.Client:
                    { ClientInfoForm e = new ClientInfoForm(); e.ClientToEdit = isNew ? Client.NewItem() : Client.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.HeadOffice:
                    { HeadOfficeInfoForm e = new HeadOfficeInfoForm(); e.HeadOfficeToEdit = isNew ? HeadOffice.NewItem() : HeadOffice.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Unit:
                    { UnitInfoForm e = new UnitInfoForm(); e.UnitToEdit = isNew ? Unit.NewItem() : Unit.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.UnitModel:
                    { UnitModelInfoForm e = new UnitModelInfoForm(); e.UnitModelToEdit = isNew ? UnitModel.NewItem() : UnitModel.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Vendor:
                    { VendorInfoForm e = new VendorInfoForm(VendorTypes.All); e.VendorToEdit = isNew ? Vendor.NewItem() : Vendor.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Part:
                    { PartInfoForm e = new PartInfoForm(); e.PartToEdit = isNew ? Part.NewItem() : Part.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Project:
                    { ProjectInfoForm e = new ProjectInfoForm(); e.ProjectToEdit = isNew ? Project.NewItem() : Project.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Contract:
                    { ContractInfoForm e = new ContractInfoForm(); e.ContractToEdit = isNew ? Contract.NewItem() : Contract.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.LoanItem:
                    { LoanItemInfoForm e = new LoanItemInfoForm(); e.LoanItemToEdit = isNew ? LoanItem.NewItem() : LoanItem.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Region:
                    { RegionInfoForm e = new RegionInfoForm(); e.RegionToEdit = isNew ? Region.NewItem() : Region.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.SecurityGroup:
                    { SecurityGroupInfoForm e = new SecurityGroupInfoForm(); e.SecurityGroupToEdit = isNew ? SecurityGroup.NewItem() : SecurityGroup.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.PurchaseOrder:
                    { PurchaseOrderInfoForm e = new PurchaseOrderInfoForm(); e.PurchaseOrderToEdit = isNew ? PurchaseOrder.NewItem() : PurchaseOrder.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.PurchaseOrderReceipt:
                    { PurchaseOrderReceiptInfoForm e = new PurchaseOrderReceiptInfoForm(false); e.PurchaseOrderReceiptToEdit = isNew ? PurchaseOrderReceipt.NewItem() : PurchaseOrderReceipt.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.ScheduleMarker:
                    { ScheduleMarkerForm e = new ScheduleMarkerForm(); e.ScheduleMarkerToEdit = isNew ? ScheduleMarker.NewItem() : ScheduleMarker.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.ClientServiceRequest:
                    { ClientServiceRequestInfoForm e = new ClientServiceRequestInfoForm(); e.ClientServiceRequestToEdit = ClientServiceRequest.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Report:
                    { ReportInfoForm e = new ReportInfoForm(); e.ReportToEdit = isNew ? Report.NewItem() : Report.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.TaskGroup:
                    { TaskGroupsForm e = new TaskGroupsForm(); e.TaskGroupToEdit = isNew ? TaskGroup.NewItem() : TaskGroup.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.NotifySubscription:
                    { NotifySubscriptionInfoForm e = new NotifySubscriptionInfoForm(); e.NotifySubscriptionToEdit = isNew ? NotifySubscription.NewItem(User.CurrentThreadUserID) : NotifySubscription.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.WikiPage:
                    { WikiInfoForm e = new WikiInfoForm(false); e.WikiPageToEdit = WikiPage.GetItem(ID); f = e; }
                    break;
                case RootObjectTypes.Memo:
                    { MemoReaderForm e = new MemoReaderForm(); e.MemoToRead = MemoFetcher.GetItem(ID, User.CurrentUserLanguage); f = e; }
                    break;
                case RootObjectTypes.AyaFile:
                    OpenAyaFileAndUpdateWhenClosed(ID);
                    return true;
                case RootObjectTypes.Workorder:
                case RootObjectTypes.WorkorderService:
                case RootObjectTypes.WorkorderQuote:
                case RootObjectTypes.WorkorderPreventiveMaintenance:
                    {
                        if (isNew)
                        {
                            WorkorderTypes t = ObjectType == RootObjectTypes.WorkorderQuote ? WorkorderTypes.Quote
                                : ObjectType == RootObjectTypes.WorkorderPreventiveMaintenance ? WorkorderTypes.PreventiveMaintenance
                                : WorkorderTypes.Service;
                            WorkorderForm nf = new WorkorderForm();
                            nf.WorkorderToEdit = Workorder.NewItem(t);
                            nf.Show();
                            return true;
                        }
                        WorkorderForm wf = GetWorkorderForm(ID);
                        if (wf.WorkorderToEdit == null)
                            wf.WorkorderToEdit = Workorder.GetItem(ID);
                        wf.Show();
                        wf.BringToFront();
                        return true;
                    }
                default:
                    return false;
            }
            if (Owner != null)
                f.ShowDialog(Owner);
            else
                f.ShowDialog();
            f.Dispose();
            return true;
        }

        /// <summary>
        /// The open work order window showing the given work order, or a new, empty work order
        /// window when none shows it.
        /// </summary>
        public static WorkorderForm GetWorkorderForm(Guid WorkorderID)
        {
            foreach (Form f in Application.OpenForms)
            {
                WorkorderForm w = f as WorkorderForm;
                if (w != null && w.WorkorderToEdit != null && w.WorkorderToEdit.ID == WorkorderID)
                    return w;
            }
            return new WorkorderForm();
        }

        /// <summary>An open work order window whose work order has unsaved changes, or null.</summary>
        public static WorkorderForm OpenDirtyWorkOrder
        {
            get
            {
                foreach (Form f in Application.OpenForms)
                {
                    WorkorderForm w = f as WorkorderForm;
                    if (w != null && w.WorkorderToEdit != null && w.WorkorderToEdit.IsDirty)
                        return w;
                }
                return null;
            }
        }

        /// <summary>Opens the wiki page that belongs to a record.</summary>
        public static void OpenWikiPage(RootObjectTypes ObjectType, Guid ID, bool EditMode)
        {
            WikiInfoForm f = new WikiInfoForm(EditMode);
            f.WikiPageToEdit = WikiPage.GetItem(new TypeAndID(ObjectType, ID));
            f.Show();
        }

        /// <summary>Puts the record's program link (GarroNex:type,id) on the clipboard.</summary>
        public static void CopyGarroNexUrl(TypeAndID tid)
        {
            Clipboard.SetText(tid.ToAyaURL());
        }
        #endregion

        /// <summary>The settings a user signs in with, for the log.</summary>
        public static string FullSettingsInfo(User u)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("User: ").Append(u.FirstName).Append(' ').Append(u.LastName);
            sb.Append(", language: ").Append(u.DefaultLanguage);
            sb.Append(", region: ").Append(u.RegionID);
            sb.Append(", warehouse: ").Append(u.DefaultWarehouseID);
            sb.Append(", type: ").Append(u.UserType);
            return sb.ToString();
        }

        #region Control-tree walkers
        /// <summary>
        /// Localizes a form or control and everything inside it: each control whose text carries
        /// the localize prefix gets the localized text; explorer bars, toolbars managers, tabs and
        /// trees go through their own overloads.
        /// </summary>
        public static void Localize(Control C)
        {
            if (C is Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)
            {
                Localize((Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)C);
                return;
            }
            if (C is Infragistics.Win.UltraWinTree.UltraTree)
            {
                foreach (Infragistics.Win.UltraWinTree.UltraTreeNode n in ((Infragistics.Win.UltraWinTree.UltraTree)C).Nodes)
                    Localize(n);
                return;
            }
            if (C is UltraGrid)
            {
                LocalizeGrid((UltraGrid)C);
                return;
            }
            if (C.Text != null && C.Text.StartsWith("~Localize~"))
                C.Text = _ControlText.GetLocalizedText(C.Text.Replace("~Localize~", ""));
            if (C is Infragistics.Win.UltraWinTabControl.UltraTabControl)
            {
                foreach (Infragistics.Win.UltraWinTabControl.UltraTab t in ((Infragistics.Win.UltraWinTabControl.UltraTabControl)C).Tabs)
                    Localize(t);
            }
            foreach (Control c in C.Controls)
                Localize(c);
        }

        /// <summary>Adds the localize keys of a control and of everything inside it to a form's list.</summary>
        static void LocalizeHelperAddKey(string formName, Control C)
        {
            if (!LocalizeHelper.ContainsKey(formName))
                LocalizeHelper.Add(formName, new List<string>());
            if (C == null) return;
            if (C is Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)
            {
                LocalizeHelperSuckOutKeys(formName, (Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)C);
                return;
            }
            if (C is UltraGrid)
            {
                LocalizeHelperSuckOutKeys(formName, (UltraGrid)C);
                return;
            }
            if (C is Infragistics.Win.UltraWinTree.UltraTree)
            {
                foreach (Infragistics.Win.UltraWinTree.UltraTreeNode n in ((Infragistics.Win.UltraWinTree.UltraTree)C).Nodes)
                {
                    if (n.Text.StartsWith("~Localize~"))
                        LocalizeHelperAddKey(formName, n.Text);
                    LocalizeHelperSuckOutKeys(formName, n);
                }
                return;
            }
            if (C.Text != null && C.Text.StartsWith("~Localize~"))
                LocalizeHelperAddKey(formName, C.Text);
            if (C is Infragistics.Win.UltraWinTabControl.UltraTabControl)
            {
                foreach (Infragistics.Win.UltraWinTabControl.UltraTab t in ((Infragistics.Win.UltraWinTabControl.UltraTabControl)C).Tabs)
                {
                    if (t.Text.StartsWith("~Localize~"))
                        LocalizeHelperAddKey(formName, t.Text);
                    LocalizeHelperSuckOutKeys(formName, t);
                }
                return;
            }
            foreach (Control c in C.Controls)
                LocalizeHelperAddKey(formName, c);
        }
        #endregion
    }

    /// <summary>Names under which forms keep their saved layout.</summary>
    internal static class FormNames
    {
        /// <summary>The main window's name, as Form1 loads and saves its customization.</summary>
        internal static readonly string Form1 = global::A.W.A(67427);
    }

    /// <summary>Constants of the localized text keys.</summary>
    internal static class Constants
    {
        /// <summary>Separates an object name from a field name in a localized text key ("Client.Label.Name").</summary>
        internal const string KeySep = ".Label.";

        // The notification subscription list (NotifySubscriptionsForm): its help page, grid layout
        // key, the unbound name column and the list columns it reads.
        internal const string NOTIFYSUBSCRIPTIONLISTHELPPAGE = "NotifySubscriptionListForm.htm";
        internal const string NOTIFYSUBSCRIPTIONGRIDLAYOUTNAME = "NotifySubscriptionListGrid";
        internal const string nameVALUE = "NAMEVALUE";
        internal const string FIELD_EVENTTYPE = "LT_NotifySubscription_Label_EventDescription";
        internal const string FIELD_MODIFIERID = "GuidValue";
        /// <summary>Event text of a subscription made for another user (no event of this program has it).</summary>
        internal const string CREATESUBSCRIPTION = "NotifySubscription.Label.Event.Created";
        internal const string NAMEFETCHERTABLE = "aUser";
        /// <summary>Text after the name of the user a subscription was made for.</summary>
        internal static string MAILON
        {
            get { return Util._ControlText.GetLocalizedText("NotifySubscription.Label.MailOn"); }
        }
    }
}
