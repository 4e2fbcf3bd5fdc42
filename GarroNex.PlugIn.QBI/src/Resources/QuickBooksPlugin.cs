using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Resources;
using System.Drawing;
using System.Windows.Forms;

using GARRATO.GarroNex.BLL;
using GarroNex.PlugIn;
using GarroNex.PlugIn.QBI;
using GarroNex;
using Timestamp = GarroNex.PlugIn.QBI.Timestamp;

namespace Resources
{
    /// <summary>
    /// Host-facing entry point for the accounting link. The host calls Initialize first, and the
    /// menu methods rely on the state it sets up in the three static fields.
    /// </summary>
    internal class QuickBooksPlugin : GarroNex.PlugIn.IGarroNexPlugin
    {
        //indicator that we're ok to go
        static bool pluginAllowed = false;

        //indicator that the pre-flight check succeeded and integration menu options can be offered
        static bool preFlightPassed = false;

        //object types this plugin is permitted to run on, see function "SingleObjectMenuShow" for more info
        static System.Collections.Generic.List<RootObjectTypes> objectTypes = null;


        #region IGarroNexPlugin members


        public string PluginName
        {
            get { return StringTable.GetString(10000); }
        }

        public Guid PluginID
        {
            get { return new Guid((StringTable.GetString(17652))); }
        }

        public Image PluginSmallIcon
        {
            get { return Icons.QBI16; }
        }

        public Image PluginLargeIcon
        {
            get { return Icons.QBI32; }
        }

        public string PluginVersion
        {
            get { return StringTable.GetString(17729); }
        }

        public string About
        {
            get { return StringTable.GetString(17756);
            }
        }

        public ResourceManager GarroNexResourceManager //pointer to the GarroNex resource manager library 
        {
            set { GarroNex.PlugIn.QBI.Util.AyaResource = value; }
        }

        public bool Initialize(Version GarroNexVersion, LocalizedTextTable localizedText)//function called on GarroNex load
        {
            GarroNex.PlugIn.QBI.Util.LocaleText = localizedText;

            // Licence check comes first. A failure alone does not stop loading: Initialize returns
            // false only when PluginTooNew is also true. Otherwise pluginAllowed stays false, and
            // the menu methods later show a message and return null instead of offering commands.
            pluginAllowed = AyaBizUtils.PluginAllowed(StringTable.GetString(17793), Timestamp.BuildAt);
            if (!pluginAllowed)
            {
                if (AyaBizUtils.PluginTooNew(StringTable.GetString(17793), Timestamp.BuildAt))
                {
                    //subscription lapsed and plugin newer than subscription date, tell the user and return false
                    MessageBox.Show(StringTable.GetString(17846) + Timestamp.BuildAt.ToString() + StringTable.GetString(17933) + AyaBizUtils.PluginSubscriptionDate(StringTable.GetString(17793)).ToString() + StringTable.GetString(18024));
                    return false;
                }
            }
            // Only host major version 7 is accepted. Any other major version shows a message and
            // returns false before objectTypes is built.
            if (GarroNexVersion.Major != 7)
            {
                DialogResult dialogResult = MessageBox.Show(StringTable.GetString(18206));
                return false;
            }
            // GlobalSettings is copied into Util only after both checks pass, so Util code must
            // not rely on it when Initialize returned false.
            GarroNex.PlugIn.QBI.Util.GlobalSettings = AyaBizUtils.GlobalSettings;


            //build the object types permitted for this plugin
            objectTypes = new List<RootObjectTypes>();
            //main plugin menu
            objectTypes.Add(RootObjectTypes.Nothing);
            //Client
            objectTypes.Add(RootObjectTypes.Client);

            //part
            objectTypes.Add(RootObjectTypes.Part);

            // objectTypes is non-null only on this path. If Initialize returned false or was never
            // called, every method that calls objectTypes.Contains would throw on the null list.
            return true;
        }

        public void Close()//function called on GarroNex shut down
        {
        }

        //EVENT firing resulting from user interface
        public bool SingleObjectMenuShow(RootObjectTypes objectType)
        {
            //if the object being offered for single object display is not in the list of objects,
            //allowed to work with this plugin tell caller to hide it by return False
            return (objectTypes.Contains(objectType));
        }

        //EVENT firing resulting from user interface
        public bool MultipleObjectsMenuShow(RootObjectTypes objectType)
        {
            //same as above method but for multi selected items
            return (objectTypes.Contains(objectType));
        }

        //EVENT firing resulting from user interface
        public List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, Object garroNexObject)
        {
            //if the object being offered for single object display is not in the list of objects allowed
            //to use this plugin then tell caller to hide it by returning null
            if (!objectTypes.Contains(objectType)) 
                return null;

            // The type filter runs before the licence message, so the message only appears for the
            // types this plugin handles.
            if(!pluginAllowed)
            {
                DialogResult dialogResult = MessageBox.Show(StringTable.GetString(18305));
                return null;
            }

            // A failing check logs and returns null on every menu request, so the connection is
            // retried each time the menu opens until it succeeds once.
            if (!PreFlightCheck())//preFlightPassed = false so all options locked up!
                return null;

            //instatiate our list for storing menu commands for caller to use
            List<GarroNexPluginMenuItem> list = new List<GarroNexPluginMenuItem>();

            //if we have Menu commands relevant to the object being selected we can create them here and add them to the list
            switch (objectType)
            {
                //Match to type of object passed in and add menus accordingly
                case RootObjectTypes.Nothing:
                    {
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18463), StringTable.GetString(18472), Icons.QBI32, Icons.QBI16));
                    // This is always true here, because PreFlightCheck either set preFlightPassed
                    // or returned null above.
                    if (preFlightPassed)
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18489), StringTable.GetString(18506), null, null));
                    }
                    break;
                case RootObjectTypes.Client:
                {
                    // A linked client gets the two update commands in either direction, and an
                    // unlinked one gets only the import command. The command keys must match the
                    // strings compared in CommandSelectedForSingleObject.
                    if (GarroNex.PlugIn.QBI.Util.IsLinked(((Client)garroNexObject).ID))
                    {
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18567), StringTable.GetString(18600), null, null));
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18645), StringTable.GetString(18680), null, null));
                    }
                    else
                    {
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18731), StringTable.GetString(18764), null, null));
                    }
                    break;
                }
                case RootObjectTypes.Part:
                {
                    // Same split as for clients. The descriptions reuse the client description
                    // strings, but the keys are different so that dispatch can tell parts from
                    // clients.
                    if (GarroNex.PlugIn.QBI.Util.IsLinked(((Part)garroNexObject).ID))
                    {
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18805), StringTable.GetString(18600), null, null));
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18834), StringTable.GetString(18680), null, null));
                    }
                    else
                    {
                        list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18865), StringTable.GetString(18764), null, null));
                    }
                    break;
                }
                default:
                    break;
            }

            return list;
        }
                
        /// <summary>
        /// The list version offers every command at once, whatever each item's link state is,
        /// because several objects with different link states may be selected.
        /// </summary>
        public List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType)
        {
            //if the object being offered for single object display is not in the list of objects allowed
            //to use this plugin then tell caller to hide it by returning null
            if (!objectTypes.Contains(objectType))
                return null;

            if (!pluginAllowed)
            {
                DialogResult dialogResult = MessageBox.Show(StringTable.GetString(18305));
                return null;
            }

            if (!PreFlightCheck())//preFlightPassed = false so all options locked up!
                return null;

            //instatiate our list for storing menu commands for caller to use
            List<GarroNexPluginMenuItem> list = new List<GarroNexPluginMenuItem>();

            //if we have Menu commands relevant to the object being selected we can create them here and add them to the list
            switch (objectType)
            {
                //Match to type of object passed in and add menus accordingly
                case RootObjectTypes.Client:
                {
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18567), StringTable.GetString(18600), null, null));
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18645), StringTable.GetString(18680), null, null));
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18731), StringTable.GetString(18894), null, null));
                    break;
                }
                case RootObjectTypes.Part:
                {
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18805), StringTable.GetString(18600), null, null));
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18834), StringTable.GetString(18680), null, null));
                    list.Add(new GarroNexPluginMenuItem(StringTable.GetString(18865), StringTable.GetString(18894), null, null));
                    break;
                }
                default:
                    break;
            }

            // On the first pass this returns the list if it holds any items and null if it is
            // empty. An empty list happens for RootObjectTypes.Nothing, which is in objectTypes
            // but has no case here, so that type gets no list menu.
            for (int i = 0; i <= list.Count; i++)
            {
                if (i < list.Count)
                {
                    return list;
                }
                else
                {
                        return null;
                }
            }

            return null;
        }

        /// <summary>
        /// Each command key is the menu text string, so changing one of those strings changes what
        /// is dispatched here. A true result means only that the type and the list were accepted,
        /// whether or not the user confirmed or an action ran.
        /// </summary>
        public bool CommandSelectedForList(string commandKey, RootObjectTypes objectType, List<Guid> objectIDList, Object listObject)
        {
            //if the object being worked with is not acceptable return immediately
            if (!objectTypes.Contains(objectType)) return false;

            //if there are no objects in the list, we can't do anything
            if ((objectIDList == null) || (objectIDList.Count < 1)) return false;

            

            if (commandKey == StringTable.GetString(18567))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(18965), StringTable.GetString(19080)))
                        {
                            GarroNex.PlugIn.QBI.Util.RefreshGarroNexClientFromQB(objectIDList);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18645))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19130), StringTable.GetString(19247)))
                        {
                        GarroNex.PlugIn.QBI.Util.RefreshQBClientFromGarroNex(objectIDList);
                        DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18731))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19282), StringTable.GetString(18764)))
                        {
                            GarroNex.PlugIn.QBI.Util.ImportAyaClient(objectIDList);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18805))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19420), StringTable.GetString(19080)))
                        {
                            GarroNex.PlugIn.QBI.Util.RefreshGarroNexPartFromQB(objectIDList);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18834))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19531), StringTable.GetString(19247)))
                        {
                            GarroNex.PlugIn.QBI.Util.RefreshQBPartFromGarroNex(objectIDList);
                            MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18865))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19644), StringTable.GetString(18764)))
                        {
                            // The import accounts dialog must be accepted before parts are
                            // imported. Cancelling skips the import, and the dialog is disposed
                            // either way.
                            SetQBImportInventoryAccounts importAccounts = new SetQBImportInventoryAccounts();
                            DialogResult result = importAccounts.ShowDialog();
                            if (result == DialogResult.OK)
                            {
                                GarroNex.PlugIn.QBI.Util.ImportAyaPart(objectIDList);
                                DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19769));
                            }
                            importAccounts.Dispose();
                        }
                    }
            return true;
        }



        /// <summary>
        /// Dispatch is by the same key strings used in SingleObjectMenuOptions. garroNexObject is
        /// cast to Client or Part according to the key, so a key must only reach here together with
        /// an object of the matching type.
        /// </summary>
        public void CommandSelectedForSingleObject(string commandKey, RootObjectTypes objectType, Object garroNexObject)
        {
            //if the object being worked with is not acceptable return immediately
            if (!objectTypes.Contains(objectType)) return;


            if (commandKey == StringTable.GetString(18463))
                    {
                        // The flag keeps a second main window from opening. It is assumed to be
                        // maintained by MainForm and Util.
                        if (!GarroNex.PlugIn.QBI.Util.bMainWindowOpen)
                        {
                            MainForm mainForm = new MainForm();
                            mainForm.Show();
                        }
                    }
            else if (commandKey == StringTable.GetString(18489))
                    {
                        // The accounting-package cache is rebuilt before the host's cache, which
                        // keeps the order used by this refresh command.
                        GarroNex.PlugIn.QBI.Util.PopulateQBListCache();
                        GarroNex.PlugIn.QBI.Util.PopulateAyaListCache();
                    }
            else if (commandKey == StringTable.GetString(18567))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19788), StringTable.GetString(19080)))
                        {
							GarroNex.PlugIn.QBI.Util.RefreshGarroNexClientFromQB((Client)garroNexObject);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18645))
                    {
                            if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(19901), StringTable.GetString(19247)))
                        {
							GarroNex.PlugIn.QBI.Util.RefreshQBClientFromGarroNex((Client)garroNexObject);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18731))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(20016), StringTable.GetString(18764)))
                        {
                            // ImportAyaClient fills retval with messages about items it could not
                            // import. They are listed in a copyable box before the general
                            // completion message.
                            ArrayList retval = new ArrayList();
                            GarroNex.PlugIn.QBI.Util.ImportAyaClient(((Client)garroNexObject).ID, retval);

                            if (retval.Count > 0)
                            {
                                StringBuilder sb = new StringBuilder();
                                sb.Append(StringTable.GetString(20091));
                                foreach (string s in retval)
                                {
                                    sb.Append(s);
                                    sb.Append(StringTable.GetString(1428));
                                }

                                CopyableMessageBox customerMessageBox = new CopyableMessageBox(sb.ToString());
                                DialogResult resultw = customerMessageBox.ShowDialog();
                                customerMessageBox.Dispose();
                            }
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18805))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(20168), StringTable.GetString(19080)))
                        {
							GarroNex.PlugIn.QBI.Util.RefreshGarroNexPartFromQB((Part)garroNexObject);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18834))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(20277), StringTable.GetString(19247)))
                        {
							GarroNex.PlugIn.QBI.Util.RefreshQBPartFromGarroNex((Part)garroNexObject);
                            DialogResult dialogResult = MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
            else if (commandKey == StringTable.GetString(18865))
                    {
                        if (GarroNex.PlugIn.QBI.Util.AreYouSure(StringTable.GetString(20388), StringTable.GetString(18764)))
                        {
                            SetQBImportInventoryAccounts importAccounts = new SetQBImportInventoryAccounts();
                            DialogResult result = importAccounts.ShowDialog();
                            // Cancelling leaves the method before anything is imported. The dialog
                            // is disposed on both paths.
                            if (result != DialogResult.OK)
                            {
                                importAccounts.Dispose();
                                return;
                            }
                            importAccounts.Dispose();


                            ArrayList retval = new ArrayList();
							GarroNex.PlugIn.QBI.Util.ImportAyaPart(((Part)garroNexObject).ID, retval);

                            if (retval.Count > 0)
                            {
                                StringBuilder sb = new StringBuilder();
                                sb.Append(StringTable.GetString(20091));
                                foreach (string s in retval)
                                {
                                    sb.Append(s);
                                    sb.Append(StringTable.GetString(1428));
                                }

                                CopyableMessageBox customerMessageBox = new CopyableMessageBox(sb.ToString());
                                customerMessageBox.ShowDialog();
                                customerMessageBox.Dispose();
                            }
                            MessageBox.Show(StringTable.GetString(19121));
                        }
                    }
        }

        //Runs to prove that we can talk to QuickBooks; once it has succeeded it is not run again
        bool PreFlightCheck()
        {
            // This result is cached for the life of the process. After one success the connection
            // is never checked again, and a failure is logged and retried on the next call.
            if (!preFlightPassed)
            {
                switch (GarroNex.PlugIn.QBI.Util.PreFlightCheck())
                {
                    case GarroNex.PlugIn.QBI.Util.pfstat.OK:
                        preFlightPassed = true;
                        return true;
                    default:
                        IntegrationLog.Log(GarroNex.PlugIn.QBI.Util.QBID, StringTable.GetString(20451));
                        preFlightPassed = false;
                        return false;
                }
            }
            return true;
        }
        #endregion

    }
}
