namespace GarroNex.PlugIn.PTI
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using GARRATO.GarroNex.BLL;
    using System.Resources;
    using System.Drawing;

    internal class PTIPlugin : IGarroNexPlugin
    {
        private const string PTIPlugInName = "PluginName";
        private const string PTIPluginVersion = "PluginVersion";
        private const string PTIPluginGUID = "00000000-0000-0000-0000-000000000000";
        private const string PTILicenseKey = "LicenseKey";
        private const string PTILicensedVersion = "LicensedVersion";
        private const string PluginCreatedForVersion = "PluginCreatedForVersion";
        private const string NotLicensedMessage = "NotLicensedMessage";
        private const string PTIBtn24Name = "PTIBtn24Name";
        private const string PTIAyaMenuCommandCode = "PTIAyaMenuCommandCode";
        private const string PTIBtnMainCmdMenu = "PTIBtnMainCmdMenu";
        private const string ConfigCommadKey = "ConfigCommadKey";
        private const string PFCCheckFailedErrorMessage = "PFCCheckFailedErrorMessage";

        #region IGarroNexPlugin Members

        public string PluginName
        {
            get
            {
                return PTIPlugInName;
            }
        }

        public Guid PluginID
        {
            get
            {
                return new Guid(PTIPluginGUID);
            }
        }

        public System.Drawing.Image PluginSmallIcon
        {
            get
            {
                return GarroNex.PlugIn.PTI.Resource.PTI16;
            }
        }

        public System.Drawing.Image PluginLargeIcon
        {
            get
            {
                return GarroNex.PlugIn.PTI.Resource.PTI32;
            }

        }

        public string PluginVersion
        {
            get
            {
                return PTIPluginVersion;
            }
        }

        public string About
        {
            get
            {
                return null;
            }
        }

        public System.Resources.ResourceManager GarroNexResourceManager
        {
            set
            {
                GarroNex.PlugIn.PTI.Util.AyaResource = value;
            }
        }

        public bool Initialize(Version GarroNexVersion, GARRATO.GarroNex.BLL.LocalizedTextTable localizedText)
        {
            //1.  Set plugin localized text object so all plugin localized text can refer to that primary table
            GarroNex.PlugIn.PTI.Util.LocaleText = localizedText;

            //2.  Validate license
            if (GARRATO.GarroNex.BLL.AyaBizUtils.Trial)//dont even load trial mode they dont have peachtree!
                return false;
            if (GARRATO.GarroNex.BLL.AyaBizUtils.PluginLicensedVersion(PTILicenseKey) != PTILicensedVersion)
                bLicensed = false;
            else
                bLicensed = true;

            //3.  Check that GarroNex version is correct major version for this plugin
            if (GarroNexVersion.Major != 5)
            {
                System.Windows.Forms.MessageBox.Show(PluginCreatedForVersion);
                return false;
            }


            //4. Obtain global settings (we don't need to persist them since we get them afresh on each load)
            //   call copies the object so our copy won't go stale and we don't have to save it on close.
            GarroNex.PlugIn.PTI.Util.GlobalSettings = GARRATO.GarroNex.BLL.AyaBizUtils.GlobalSettings;


            //5.  Set list of objects that we can deal with
            ObjectsWeCanDealWith = new List<RootObjectTypes>();
            ObjectsWeCanDealWith.Add(RootObjectTypes.Nothing);
            return true;
        }

        /// <summary>
        /// This method gets called when the user interface or middleware is 
        /// closing the plugin down.
        /// </summary>
        public void Close()
        {
        }

        /// <summary>
        /// Return whether plugin deals with this object type
        /// </summary>
        public bool SingleObjectMenuShow(GARRATO.GarroNex.BLL.RootObjectTypes objectType)
        {
            return (ObjectsWeCanDealWith.Contains(objectType));
        }

        /// <summary>
        /// Return whether plugin deals with this object type
        /// </summary>
        public bool MultipleObjectsMenuShow(GARRATO.GarroNex.BLL.RootObjectTypes objectType)
        {
            return (ObjectsWeCanDealWith.Contains(objectType));
        }


        public List<GarroNexPluginMenuItem> SingleObjectMenuOptions(RootObjectTypes objectType, object garroNexObject)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType)) return null;

            if (!bLicensed)
            {
                System.Windows.Forms.MessageBox.Show(NotLicensedMessage);
                return null;
            }

            if (!PreFlightCheck()) return null;

            //List of ui items they want on the menu
            List<GarroNexPluginMenuItem> returnValue = new List<GarroNexPluginMenuItem>();
            //CommandKey -- when this item is chosen the plugin will be called with this command key (CommandSelectedForSingleObject)
            if (objectType == RootObjectTypes.Nothing)
            {
                returnValue.Add(new GarroNexPluginMenuItem(PTIBtn24Name, PTIAyaMenuCommandCode, GarroNex.PlugIn.PTI.Resource.PTI32, GarroNex.PlugIn.PTI.Resource.PTI16));

                if (bPFCDone)
                    returnValue.Add(new GarroNexPluginMenuItem(PTIBtnMainCmdMenu, ConfigCommadKey, null, null));
            }



            return returnValue;
        }

        /// <seealso cref="IGarroNexPlugin.MultipleObjectsMenuOptions"/>
        public List<GarroNexPluginMenuItem> MultipleObjectsMenuOptions(RootObjectTypes objectType)
        {
            return null;
        }

        /// <seealso cref="IGarroNexPlugin.CommandSelectedForList"/> 
        public bool CommandSelectedForList(string commandKey, RootObjectTypes objectType, List<Guid> objectIDList, object listObject)
        {
            return false;//no work done
        }

        /// <seealso cref="IGarroNexPlugin.CommandSelectedForSingleObject"/>
        public void CommandSelectedForSingleObject(string commandKey, RootObjectTypes objectType, object garroNexObject)
        {
            if (!ObjectsWeCanDealWith.Contains(objectType)) return;

            switch (commandKey)
            {
                case PTIBtn24Name:
                    {

                        MainForm m = new MainForm();
                        m.Show();
                        break;
                    }

                case PTIBtnMainCmdMenu:
                    {
                        Util.PopulatePTListCache();
                        Util.PopulateAyaListCache();
                        break;
                    }
            }

            return;
        }



        #endregion

        /// <summary>
        /// Internal diagnostics routine that helps catch errors that would normally cause a crash in the plugin
        /// the risk is that they may be missed so we will log error and quit the procedure
        /// plugin Pre-flight Check
        /// </summary>
        private bool PreFlightCheck()
        {
            if (bPFCDone) return true;//if done, it passed right?

            if (PlugIn.PTI.Util.PreFlightCheck() != PreflightCheckResult.Passed)
            {
                string s = PFCCheckFailedErrorMessage;
                //Log this mess
                IntegrationLog.Log(PlugIn.PTI.Util.PTID, s);

                bPFCDone = false;
                return false;
            }

            bPFCDone = true;
            return bPFCDone;
        }

        /// <summary>
        /// Is plugin licensed properly
        /// </summary>
        private static bool bLicensed;

        /// <summary>
        /// If pre flight check passed this is true
        /// </summary>
        private static bool bPFCDone;


        /// <summary>
        /// List of object types that this plugin deals with
        /// </summary>
        private static List<RootObjectTypes> ObjectsWeCanDealWith;
    }
}
