/*
 * Connects GarroNex to QuickBooks (QB) through the host's plug-in interface. The host calls
 * Initialize, then asks which object types get menus, asks for the menu items, and finally passes
 * the chosen command key back for one object or a list of IDs. Three static fields are shared by
 * every instance: the license flag, the pre-flight-done flag and the list of handled object types.
 * Menu building is gated by type, then license, then a QB connection check that only has to
 * succeed once. Commands ask the user to confirm and then hand the real work to Util.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Text;
using System.Resources;
using System.Collections;
using GarroNex.PlugIn;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.QBI
{
    /// <summary>
    /// Implements IGarroNexPlugin; every member reads or writes the static state below, so all
    /// instances behave as one.
    /// </summary>
    internal class QBIPlugin : IGarroNexPlugin
    {
        #region IGarroNexPlugin Members

        /// <summary>
        /// Set only in Initialize; when false, the menu builders show a not-licensed message
        /// instead of returning items.
        /// </summary>
        private static bool bLicensed;

        //For "pre flight checks" ie first time access to menu items requiring QB operations we want to make sure QB is in fact
        //operational and ready to be used, this is set once pre flight check completes
        private static bool bPFCDone;

        /// <summary>
        /// Assigned only on Initialize's successful path. Every menu and command method calls
        /// Contains on it first.
        /// </summary>
        private static List<RootObjectTypes> ObjectsWeCanDealWith;


        public string PluginName
        {
            get { return Util.PLUG_IN_NAME; }
        }

        public Guid PluginID
        {
            // Parses the GUID string again on every read, so each call returns a new but equal
            // Guid.
            get { return new Guid(Util.PLUG_IN_GUID); }
        }

        public Image PluginSmallIcon
        {
            get
            {
                return Resource.QBI16;
            }
        }

        public Image PluginLargeIcon
        {
            get
            {
                return Resource.QBI32;
            }
        }


        public string PluginVersion
        {
            get { return Util.PLUG_IN_VERSION; }
        }



        public string About
        {
            // No about text is supplied; the host gets an empty string.
            get { return string.Empty; }
        }

        public ResourceManager GarroNexResourceManager
        {
            // Write-only: the host pushes its resource manager in and Util keeps it for later
            // lookups.
            set { Util.AyaResource = value; }
        }

        /// <summary>
        /// Returns false to refuse loading. Localized text is stored before any check, so it is set
        /// even when loading is refused.
        /// </summary>
        public bool Initialize(Version GarroNexVersion, LocalizedTextTable localizedText)
        {
            Util.LocaleText = localizedText;
            //Trial mode is unlicensed and you can't use it
            if (GARRATO.GarroNex.BLL.AyaBizUtils.Trial)
                return false;


            // Licensed only when the license's recorded plug-in version string exactly equals this
            // build's version. A mismatch does not stop loading; it only blocks the menus later.
            bLicensed = GARRATO.GarroNex.BLL.AyaBizUtils.PluginLicensedVersion(Util.PLUG_IN_GUID) == Util.PLUG_IN_VERSION;


            // Only the major number is compared, so for example 5.0 and 5.9 are both accepted and
            // 4.x or 6.x are rejected with a message.
            if (GarroNexVersion.Major != 5)
            {
                //The major version number must match
                MessageBox.Show("This integration is not compatible with the version of GarroNex you are using. You must run GarroNex version 5 to use this plug in");
                return false;
            }

            //Load global integration settings
            Util.GlobalSettings = AyaBizUtils.GlobalSettings;

            //set the list of objects we are going to deal with
            ObjectsWeCanDealWith = new System.Collections.Generic.List<RootObjectTypes>();
            // Nothing stands for the host's plug-in menu with no object selected, which offers the
            // editor launch and connection check.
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
            // No license or connection check here, so the menu entry is visible even when
            // unlicensed; those checks run when the options are requested.
            return ObjectsWeCanDealWith.Contains(objectType);
        }

        public bool MultipleObjectsMenuShow(RootObjectTypes objectType)
        {
            return ObjectsWeCanDealWith.Contains(objectType);
        }

        /// <summary>
        /// Returns null, meaning no menu, for an unhandled type, an unlicensed plug-in or a failed
        /// QB check; otherwise returns the items for the selected object.
        /// </summary>
        public List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, object garroNexObject)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType))
                return null;

            if (!bLicensed)
            {
                MessageBox.Show(AyaResStrings.NotLicensed);
                return null;
            }

            // On first use this contacts QB; later calls return true at once from the cached flag.
            if (!PreFlightCheck())
                return null;

            List<GarroNexPluginMenuItem> listMenus = new List<GarroNexPluginMenuItem>();

            switch (objectType)
            {
                case RootObjectTypes.Nothing:
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_LAUNCH, AyaResStrings.ShowEditor, Resource.QBI32, Resource.QBI16));
                    if (bPFCDone)
                    {
                        listMenus.Add(new GarroNexPluginMenuItem(Util.ME_CHECK_QB, AyaResStrings.CheckQBConnectionTIP, null, null));
                    }
                    break;

                case RootObjectTypes.Client:
                    {
                        // garroNexObject must be a Client here or the cast throws. A linked client
                        // gets two-way update items; an unlinked one is only offered import.
                        if (Util.IsLinked(((Client)garroNexObject).ID))
                        {
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_CLIENTTOQB, AyaResStrings.UpdateQB, null, null));
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_CLIENTTOAYA, AyaResStrings.UpdateGarroNex, null, null));
                        }
                        else
                        {
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_IMPORTCLIENT_OBJECT, AyaResStrings.SureToImport, null, null));
                        }
                    }
                    break;

                case RootObjectTypes.Part:
                    {
                        // Same pattern as clients: the object must be a Part, and its link state
                        // picks update items or the import item.
                        if (Util.IsLinked(((Part)garroNexObject).ID))
                        {
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_PARTTOQB, AyaResStrings.UpdateQB, null, null));
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_PARTTOAYA, AyaResStrings.UpdateGarroNex, null, null));
                        }
                        else
                        {
                            listMenus.Add(new GarroNexPluginMenuItem(Util.ME_IMPORTPART_OBJECT, AyaResStrings.SureToImport, null, null));
                        }
                    }
                    break;
            }

            return listMenus;
        }

        /// <summary>
        /// Same gating as SingleObjectMenuOptions, but there is no case for Nothing, so that type
        /// ends with an empty list.
        /// </summary>
        public List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType))
                return null;

            if (!bLicensed)
            {
                MessageBox.Show(AyaResStrings.NotLicensed);
                return null;
            }

            if (!PreFlightCheck())
                return null;

            List<GarroNexPluginMenuItem> listMenus = new List<GarroNexPluginMenuItem>();

            switch (objectType)
            {
                case RootObjectTypes.Client:
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_CLIENTTOQB, AyaResStrings.UpdateQB, null, null));
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_CLIENTTOAYA, AyaResStrings.UpdateGarroNex, null, null));
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_IMPORTCLIENT_OBJECT, AyaResStrings.ImportSelected, null, null));
                    break;

                case RootObjectTypes.Part:
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_PARTTOQB, AyaResStrings.UpdateQB, null, null));
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_PARTTOAYA, AyaResStrings.UpdateGarroNex, null, null));
                    listMenus.Add(new GarroNexPluginMenuItem(Util.ME_IMPORTPART_OBJECT, AyaResStrings.ImportSelected, null, null));
                    break;
            }
            // An empty list is turned into null, so for Nothing no multi-select menu is shown.
            if (listMenus.Count > 0)
                return listMenus;

            return null;

        }

        /// <summary>
        /// Returns false only for an unhandled type or a null or empty ID list; every other path,
        /// including a declined confirmation or an unknown key, returns true. No license or
        /// pre-flight check is repeated here.
        /// </summary>
        public bool CommandSelectedForList(string commandKey, RootObjectTypes objectType, List<Guid> objectIDList, object listObject)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType))
                return false;

            if (objectIDList == null || objectIDList.Count < 1)
                return false;


            switch (commandKey)
            {
                #region client

                case Util.ME_CLIENTTOQB:
                    // Declining the confirmation breaks out of the switch without doing anything,
                    // and the method still returns true.
                    if (!Util.AreYouSure(AyaResStrings.WriteGarroNexClientsDesc, AyaResStrings.SureToOverwrite))
                        break;

                    Util.RefreshGarroNexClientFromQB(objectIDList);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_CLIENTTOAYA:
                    if (!Util.AreYouSure(AyaResStrings.WriteQBClientsDesc, AyaResStrings.SureToOverwriteQB))
                        break;

                    Util.RefreshQBClientFromGarroNex(objectIDList);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_IMPORTCLIENT_OBJECT:
                    if (!Util.AreYouSure(AyaResStrings.ImportClientsDesc, AyaResStrings.SureToImport))
                        break;

                    Util.ImportAyaClient(objectIDList);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                #endregion client

                #region part

                case Util.ME_PARTTOQB:
                    if (!Util.AreYouSure(AyaResStrings.WriteGarroNexPartsDesc, AyaResStrings.SureToOverwrite))
                        break;

                    Util.RefreshGarroNexPartFromQB(objectIDList);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_PARTTOAYA:
                    if (!Util.AreYouSure(AyaResStrings.WriteQBPartsDesc, AyaResStrings.SureToOverwriteQB))
                        break;

                    Util.RefreshQBPartFromGarroNex(objectIDList);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_IMPORTPART_OBJECT:
                    if (!Util.AreYouSure(AyaResStrings.ImportPartsDesc, AyaResStrings.SureToImport))
                        break;

                    //Prompt for import accounts
                    SetQBImportInventoryAccounts frmQB = new SetQBImportInventoryAccounts();

                    // Part import first needs inventory accounts chosen in this dialog; anything
                    // other than OK skips the import without a message.
                    if (frmQB.ShowDialog() == DialogResult.OK)
                    {
                        Util.ImportAyaPart(objectIDList);
                        MessageBox.Show(AyaResStrings.DoneImportParts);
                    }
                    // Disposed whether or not the dialog returned OK.
                    frmQB.Dispose();
                    break;

                #endregion part
                default:
                    // Unknown command keys are ignored but still reported as handled.
                    return true;
            }

            return true;

        }


        /// <summary>
        /// Runs the single-object form of each command. The object is cast to Client or Part
        /// according to the key, so key and object type must match.
        /// </summary>
        public void CommandSelectedForSingleObject(string commandKey, RootObjectTypes objectType, object garroNexObject)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType))
                return;


            switch (commandKey)
            {
                #region main menu
                case Util.ME_LAUNCH:
                    // Opens a MainForm only when Util.bMainWindowOpen is false.
                    if (!Util.bMainWindowOpen)
                    {
                        MainForm mf = new MainForm();
                        mf.Show();
                    }
                    break;

                case Util.ME_CHECK_QB:
                    //Reset all the lists so they refresh from QB here
                    Util.PopulateQBListCache();
                    // The QB lists are cached first, then the GarroNex lists.
                    Util.PopulateAyaListCache();
                    break;
                #endregion main menu

                #region client
                case Util.ME_CLIENTTOQB:
                    if (!Util.AreYouSure(AyaResStrings.WriteGarroNexClientDesc, AyaResStrings.SureToOverwrite))
                        break;

                    Util.RefreshGarroNexClientFromQB((Client)garroNexObject);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_CLIENTTOAYA:
                    if (!Util.AreYouSure(AyaResStrings.WriteQBClientDesc, AyaResStrings.SureToOverwriteQB))
                        break;

                    Util.RefreshQBClientFromGarroNex((Client)garroNexObject);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_IMPORTCLIENT_OBJECT:
                    if (!Util.AreYouSure(AyaResStrings.ImportClientDesc, AyaResStrings.SureToImport))
                        break;

                    ArrayList alErrors = new ArrayList();
                    // Errors are collected in the list instead of stopping the import; each entry
                    // is read back as a string below.
                    Util.ImportAyaClient(((Client)garroNexObject).ID, alErrors);
                    if (alErrors.Count != 0)
                    {
                        //If there were errors then show the error list
                        StringBuilder sb = new StringBuilder();
                        // The header is appended with no separator, so the first error follows it
                        // directly; each error then ends with a newline.
                        sb.Append(AyaResStrings.ImportErrorList);
                        foreach (string s in alErrors)
                        {
                            sb.Append(s);
                            sb.Append(Environment.NewLine);
                        }
                        // A copyable dialog is used so the user can copy the error text; Done is
                        // still shown afterwards even when errors occurred.
                        CopyableMessageBox cmsg = new CopyableMessageBox(sb.ToString());
                        cmsg.ShowDialog();
                        cmsg.Dispose();
                    }
                    MessageBox.Show(AyaResStrings.Done);
                    break;
                #endregion client

                #region part
                case Util.ME_PARTTOQB:
                    if (!Util.AreYouSure(AyaResStrings.WriteGarroNexPartDesc, AyaResStrings.SureToOverwrite))
                        break;

                    Util.RefreshGarroNexPartFromQB((Part)garroNexObject);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_PARTTOAYA:
                    if (!Util.AreYouSure(AyaResStrings.WriteQBPartDesc, AyaResStrings.SureToOverwriteQB))
                        break;

                    Util.RefreshQBPartFromGarroNex((Part)garroNexObject);
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                case Util.ME_IMPORTPART_OBJECT:
                    if (!Util.AreYouSure(AyaResStrings.ImportPartDesc, AyaResStrings.SureToImport))
                        break;


                    //Prompt for import accounts
                    SetQBImportInventoryAccounts frmQB = new SetQBImportInventoryAccounts();

                    // On cancel the form is disposed and the switch exits; on OK it is disposed on
                    // the next line before the import runs.
                    if (frmQB.ShowDialog() != DialogResult.OK)
                    {
                        //Cancel clicked
                        frmQB.Dispose();
                        break;
                    }
                    frmQB.Dispose();
                    // else ok clicked simply proceed

                    ArrayList alErrorsPart = new ArrayList();
                    // Import errors for a part are collected and shown the same way as for a
                    // client.
                    Util.ImportAyaPart(((Part)garroNexObject).ID, alErrorsPart);
                    if (alErrorsPart.Count != 0)
                    {
                        //If there were errors then show the error list
                        StringBuilder sb = new StringBuilder();
                        sb.Append(AyaResStrings.ImportErrorList);
                        foreach (string s in alErrorsPart)
                        {
                            sb.Append(s);
                            sb.Append(Environment.NewLine);
                        }
                        CopyableMessageBox cmsg = new CopyableMessageBox(sb.ToString());
                        cmsg.ShowDialog();
                        cmsg.Dispose();
                    }
                    MessageBox.Show(AyaResStrings.Done);
                    break;

                #endregion part
            }

        }

        /// <summary>
        /// Success is cached in the static bPFCDone, so QB is checked at most once per process
        /// after it first works. A failure is logged and not cached, so the next menu request tries
        /// again.
        /// </summary>
        private bool PreFlightCheck()
        {
            //if already done we don't need to do it again
            if (bPFCDone)
                return true;


            //Check connection to QB
            if (Util.PreFlightCheck() != QBConnectionStatus.Success)
            {
                // The failure is logged under Util.QBID and the user sees no message, so the menu
                // simply does not appear.
                IntegrationLog.Log(Util.QBID, AyaResStrings.QBNotReady);
     
                bPFCDone=false;
                return false;
            }

            // From here on every later call returns at the first test without contacting QB.
            bPFCDone=true;
           
            return true;
        }
        #endregion
    }


}
