/*
 * Connects GarroNex clients and parts to QB through the host's IGarroNexPlugin contract. The host
 * calls Initialize once, then asks which object types get menus, builds menu items, and calls back
 * with the chosen command key. Initialize records license state and the handled types in static
 * fields that the menu and command methods read. QBValidate caches a passing preflight check in a
 * second static flag. Menu items carry keys from QB.A, and the command methods compare the
 * incoming key against the same QB.A values to pick a Util call. Each refresh and import command
 * first asks for confirmation through Util.AreYouSure.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using System.Text;
using System.Drawing;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;
using GarroNex.PlugIn.QBOI;
using Timestamp = GarroNex.PlugIn.QBOI.Timestamp;
using CopyableMessageBox = GarroNex.CopyableMessageBox;

namespace A
{
    class QBOIPlugin : IGarroNexPlugin
    {
        /// <summary>
        /// Display strings come from QB.A lookups on every read, so nothing is cached on the
        /// instance.
        /// </summary>
        public string PluginName { get { return QB.A(11366); } }

        /// <summary>
        /// The ID string is parsed on each call, so a value from QB.A that is not in GUID format
        /// would throw FormatException here.
        /// </summary>
        public Guid PluginID { get { return new Guid(QB.A(18560)); } }

        public Image PluginSmallIcon { get { return NB.QBI16; } }

        public Image PluginLargeIcon { get { return NB.QBI32; } }


        public string PluginVersion { get { return QB.A(18637); } }

        public string About { get { return QB.A(18644); } }

        /// <summary>
        /// Static, so shared by every instance. bLicensed is set in Initialize. bValidated starts
        /// false and becomes true only after Util.PreFlightCheck returns 0 inside QBValidate;
        /// nothing in this class sets it back to false after that.
        /// </summary>
        private static bool bLicensed, bValidated;

        /// <summary>
        /// Stays null until Initialize passes every check. The menu and command methods therefore
        /// need a successful Initialize first, or Contains throws NullReferenceException.
        /// </summary>
        private static List<RootObjectTypes> ObjectsWeCanDealWith;

        /// <summary>
        /// Write-only: the host hands in its resource manager and it is stored on Util.AyaResource
        /// rather than on this instance.
        /// </summary>
        public System.Resources.ResourceManager GarroNexResourceManager { set { Util.AyaResource = value; } }


        /// <summary>
        /// Returns false to refuse loading. An unlicensed plugin still loads unless PluginTooNew
        /// also reports true. In that case bLicensed stays false, and the menu-option methods show
        /// the not-licensed message instead of returning items.
        /// </summary>
        public bool Initialize(Version GarroNexVersion, LocalizedTextTable localizedText)
        {
            // Stored before any check, so the locale table is in place even when Initialize
            // returns false.
            Util.LocaleText = localizedText;
            bLicensed = AyaBizUtils.PluginAllowed(QB.A(18683), Timestamp.BuildAt);
            if (!bLicensed)
            {
                var bTooNew = AyaBizUtils.PluginTooNew(QB.A(18683), Timestamp.BuildAt);
                // The body returns on its first pass, so this loop acts as an if. A too-new build
                // shows the build time and the subscription date, then refuses loading. The same
                // pattern is used for every early exit in this class.
                while (bTooNew)
                {
                    DialogResult drTooNew = MessageBox.Show(QB.A(18752) + Timestamp.BuildAt.ToString() + QB.A(18841) + AyaBizUtils.PluginSubscriptionDate(QB.A(18683)).ToString() + QB.A(18932));
                    return false;
                }
            }
            // The host must be major version 7 with minor 6 or higher. For example, 7.6 and 7.9
            // load, 7.5 fails the minor check and 8.0 fails the major check.
            var bWrongMajor = GarroNexVersion.Major != 7;
            while (bWrongMajor)
            {
                DialogResult drWrongMajor = MessageBox.Show(QB.A(19114));
                return false;
            }
            var bMinorTooOld = GarroNexVersion.Minor < 6;
            while (bMinorTooOld)
            {
                DialogResult drMinorTooOld = MessageBox.Show(QB.A(19215));
                return false;
            }
            // Global settings are taken only after the version is accepted. Exactly three types,
            // Nothing, Client and Part, are then registered as handled.
            Util.GlobalSettings = AyaBizUtils.GlobalSettings;
            ObjectsWeCanDealWith = new List<RootObjectTypes>();
            ObjectsWeCanDealWith.Add(RootObjectTypes.Nothing);
            ObjectsWeCanDealWith.Add(RootObjectTypes.Client);
            ObjectsWeCanDealWith.Add(RootObjectTypes.Part);
            return true;
        }

        public void Close()
        {

        }

        public bool SingleObjectMenuShow(RootObjectTypes objectType)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns true for Nothing as well. MultipleObjectsMenuOptions, however, builds no items
        /// for Nothing and returns null.
        /// </summary>
        public bool MultipleObjectsMenuShow(RootObjectTypes objectType)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns null rather than an empty list when the type is unhandled, when the plugin is
        /// unlicensed (after showing a message), or when preflight fails. Because the checks run in
        /// that order, an unhandled type never triggers the license message.
        /// </summary>
        public List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, Object garroNexObject)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return null;
            }
            var bAllowed = bLicensed;
            while (!bAllowed)
            {
                DialogResult drNotLicensed = MessageBox.Show(QB.A(19340));
                return null;
            }
            var bValid = QBValidate();
            while (!bValid)
            {
                return null;
            }
            List<GarroNexPluginMenuItem> Result = new List<GarroNexPluginMenuItem>();
            RootObjectTypes Item = objectType;
            switch (Item)
            {
                case RootObjectTypes.Nothing:
                    {
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19514), QB.A(19523), NB.QBI32, NB.QBI16));
                        // QBValidate has just returned true, which it does only when bValidated is
                        // true. So at this point the second item is added whenever the Nothing
                        // menu is built.
                        var bIsValidated = bValidated;

                        while (bIsValidated)
                        {
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19542), QB.A(19559), null, null));
                            break;
                        }
                    }
                    break;
                case RootObjectTypes.Client:
                    {
                        // garroNexObject is cast without a check. For Client and Part types the
                        // caller must pass a Client or Part, or this throws InvalidCastException.
                        var bLinked = Util.IsLinked(((Client)garroNexObject).ID);
                        // A linked object offers the two keys that the single-object handler maps
                        // to the refresh calls in each direction. An unlinked one offers only the
                        // import key.
                        if (bLinked)
                        {
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19620), QB.A(19653), null, null));
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19698), QB.A(19733), null, null));
                        }
                        else
                        {
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19798), QB.A(19831), null, null));
                        }
                    }
                    break;
                case RootObjectTypes.Part:
                    {
                        var bLinked = Util.IsLinked(((Part)garroNexObject).ID);
                        if (bLinked)
                        {
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19886), QB.A(19653), null, null));
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19915), QB.A(19733), null, null));
                        }
                        else
                        {
                            Result.Add(new GarroNexPluginMenuItem(QB.A(19946), QB.A(19831), null, null));
                        }
                    }
                    break;
            }
            return Result;
        }

        /// <summary>
        /// No objects are passed in, so all three commands are offered without a link check. The
        /// same type, license and preflight gates as the single-object menu apply.
        /// </summary>
        public List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return null;
            }
            var bAllowed = bLicensed;
            while (!bAllowed)
            {
                DialogResult drNotLicensed = MessageBox.Show(QB.A(19340));
                return null;
            }
            var bValid = QBValidate();
            while (!bValid)
            {
                return null;
            }
            List<GarroNexPluginMenuItem> Result = new List<GarroNexPluginMenuItem>();
            RootObjectTypes Item = objectType;
            switch (Item)
            {
                case RootObjectTypes.Client:
                    {
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19620), QB.A(19653), null, null));
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19698), QB.A(19975), null, null));
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19798), QB.A(20026), null, null));
                    }
                    break;

                case RootObjectTypes.Part:
                    {
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19886), QB.A(19653), null, null));
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19915), QB.A(19975), null, null));
                        Result.Add(new GarroNexPluginMenuItem(QB.A(19946), QB.A(20026), null, null));
                    }
                    break;
            }
            // An empty list becomes null. For example, for Nothing no case matches, Count is 0 and
            // null is returned.
            var count = Result.Count;
            var none = 0;
            while (count > none)
            {
                return Result;
            }
            return null;
        }

        /// <summary>
        /// Returns false only for an unhandled type or a null or empty ID list. Otherwise it
        /// returns true, even when the key matches no command or the user declines the
        /// confirmation.
        /// </summary>
        public bool CommandSelectedForList(string commandKey, RootObjectTypes objectType, List<Guid> objectIDList, object listObject)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return false;
            }
            var idList = objectIDList;
            // The null test comes first, so Count is never read on a null list.
            while (idList == null || objectIDList.Count < 1)
            {
                return false;
            }
            var command = commandKey;
            if (command == QB.A(19620))
            {
                if (Util.AreYouSure(QB.A(20097), QB.A(20212)))
                {
                    Util.RefreshGarroNexClientFromQB(objectIDList);
                    DialogResult drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19698))
            {
                if (Util.AreYouSure(QB.A(20262), QB.A(20379)))
                {
                    Util.RefreshQBClientFromGarroNex(objectIDList);
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19798))
            {
                if (Util.AreYouSure(QB.A(20414), QB.A(20552)))
                {
                    Util.ImportAyaClient(objectIDList);
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19886))
            {
                if (Util.AreYouSure(QB.A(20593), QB.A(20212)))
                {
                    Util.RefreshGarroNexPartFromQB(objectIDList);
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19915))
            {
                if (Util.AreYouSure(QB.A(20704), QB.A(20379)))
                {
                    Util.RefreshQBPartFromGarroNex(objectIDList);
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19946))
            {
                if (Util.AreYouSure(QB.A(20817), QB.A(20552)))
                {
                    // If the dialog is not confirmed with OK, nothing is imported. The form is
                    // disposed either way, and ImportPartAsInventory is read before that.
                    SetQBImportInventoryAccounts AccountsForm = new SetQBImportInventoryAccounts();
                    var drAccounts = AccountsForm.ShowDialog();
                    if (drAccounts == DialogResult.OK)
                    {
                        Util.ImportAyaPart(objectIDList, AccountsForm.ImportPartAsInventory);
                        var drDone = MessageBox.Show(QB.A(20253));
                    }
                    AccountsForm.Dispose();
                }
            }
            return true;
        }

        /// <summary>
        /// Unhandled types return without any message. Client and Part commands cast
        /// garroNexObject, so it must match objectType.
        /// </summary>
        public void CommandSelectedForSingleObject(string commandKey, RootObjectTypes objectType, Object garroNexObject)
        {
            var bHandled = ObjectsWeCanDealWith.Contains(objectType);
            while (!bHandled)
            {
                return;
            }
            var command = commandKey;
            if (command == QB.A(19514))
            {
                // Util.bMainWindowOpen stops a second MainForm from opening. The form is shown
                // modeless, so this method returns while it stays open.
                var bOpen = Util.bMainWindowOpen;
                while (bOpen)
                {
                    return;
                }
                MainForm Form = new MainForm();
                Form.Show();
                return;
            }
            else if (command == QB.A(19542))
            {
                // The QB list cache is filled before the GarroNex one; both are refreshed together
                // on request.
                Util.PopulateQBListCache();
                Util.PopulateAyaListCache();
            }
            else if (command == QB.A(19620))
            {
                if (Util.AreYouSure(QB.A(20942), QB.A(20212)))
                {
                    Util.RefreshGarroNexClientFromQB(((Client)garroNexObject));
                    DialogResult drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19698))
            {
                if (Util.AreYouSure(QB.A(21055), QB.A(20379)))
                {
                    Util.RefreshQBClientFromGarroNex(((Client)garroNexObject));
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19798))
            {
                if (Util.AreYouSure(QB.A(21170), QB.A(20552)))
                {
                    // Only when Util.QUSA is set, the tax-code dialog must end with OK. Otherwise
                    // the method returns before anything is imported.
                    if (Util.QUSA)
                    {
                        SetQBImportCustomerTaxCode TaxCodeForm = new SetQBImportCustomerTaxCode();
                        if (TaxCodeForm.ShowDialog() != DialogResult.OK)
                        {
                            TaxCodeForm.Dispose();
                            return;
                        }
                        TaxCodeForm.Dispose();
                    }
                    // ImportAyaClient appends strings to SomeList, and each element is cast to
                    // string. Each one is followed by the QB.A(2807) separator. For example, with
                    // two messages a and b the text is the header, then a, separator, b,
                    // separator.
                    ArrayList SomeList = new ArrayList();
                    Util.ImportAyaClient(((Client)garroNexObject).ID, SomeList);

                    if (SomeList.Count > 0)
                    {
                        StringBuilder Sb = new StringBuilder();
                        Sb.Append(QB.A(21245));
                        foreach (var str in SomeList)
                        {
                            Sb.Append((string)str);
                            Sb.Append(QB.A(2807));
                        }
                        CopyableMessageBox q = new CopyableMessageBox(Sb.ToString());
                        q.ShowDialog();
                        q.Dispose();
                    }
                    // The completion message is shown after every confirmed import, whether or not
                    // the message list was shown.
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19886))
            {
                if (Util.AreYouSure(QB.A(21322), QB.A(20212)))
                {
                    Util.RefreshGarroNexPartFromQB(((Part)garroNexObject));
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19915))
            {
                if (Util.AreYouSure(QB.A(21431), QB.A(20379)))
                {
                    Util.RefreshQBPartFromGarroNex(((Part)garroNexObject));
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
            else if (command == QB.A(19946))
            {
                if (Util.AreYouSure(QB.A(21542), QB.A(20552)))
                {
                    SetQBImportInventoryAccounts Form = new SetQBImportInventoryAccounts();
                    if (Form.ShowDialog() != DialogResult.OK)
                    {
                        Form.Dispose();
                        return;
                    }
                    // The inventory choice is copied out before Dispose, so the form is not read
                    // after it is released.
                    var bAsInventory = Form.ImportPartAsInventory;
                    Form.Dispose();
                    ArrayList SomeList = new ArrayList();
                    Util.ImportAyaPart(((Part)garroNexObject).ID, SomeList, bAsInventory);

                    if (SomeList.Count > 0)
                    {
                        StringBuilder Sb = new StringBuilder();
                        Sb.Append(QB.A(21245));
                        foreach (var str in SomeList)
                        {
                            Sb.Append((string)str);
                            Sb.Append(QB.A(2807));
                        }
                        CopyableMessageBox q = new CopyableMessageBox(Sb.ToString());
                        DialogResult drMessages = q.ShowDialog();
                        q.Dispose();
                    }
                    var drDone = MessageBox.Show(QB.A(20253));
                }
            }
        }

        /// <summary>
        /// Once bValidated is true, the preflight check is skipped on later calls. A nonzero result
        /// is logged under Util.QBID and returns false, and the next menu request runs the check
        /// again.
        /// </summary>
        private bool QBValidate()
        {
            var bAlreadyValid = bValidated;
            while (bAlreadyValid)
            {
                return true;
            }
            if (Util.PreFlightCheck() != 0)
            {
                IntegrationLog.Log(Util.QBID, QB.A(21605));
                bValidated = false;
                return false;
            }
            bValidated = true;
            return true;
        }
    }
}
