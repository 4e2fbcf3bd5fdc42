using System;
using System.Text;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Interop.QBFC7;
using System.Reflection;
using System.Text.RegularExpressions;
using CSLA;
using System.Drawing;
using GARRATO.GarroNex.BLL;
using System.Data;
using Resources;

namespace GarroNex.PlugIn.QBI
{
    public partial class Util
    {
        public static Guid QBID { get { return new Guid(StringTable.GetString(17652)); } }

        public static GARRATO.GarroNex.BLL.Global GlobalSettings = null;
        public static GARRATO.GarroNex.BLL.LocalizedTextTable LocaleText = null;

        //the current integration object
        public static GARRATO.GarroNex.BLL.Integration QBI = null;

        //object to hold QB data
        public static QBIDataEx QDat=null;

        //The local Aya-QB company file (.QBW)
        public static string QCountry = StringTable.GetString(27151);
        public static double QVersion = 1.1;
        public static string QCompanyFile = "";
        public static string QCompanyName = "";



        public static string sLastRequestXML = "";

        //Resource is where all of our images live
        public static System.Resources.ResourceManager AyaResource = null;

        public static Boolean bMainWindowOpen = false;
        public static string TRANSACTION_CLASS_NO_CLASS_SELECTED = StringTable.GetString(46378);

        private static GARRATO.GarroNex.BLL.ClientPickList ayaClientList;
        private static GARRATO.GarroNex.BLL.VendorPickList ayaVendorList;
        private static GARRATO.GarroNex.BLL.RatePickList ayaRateList;
        private static GARRATO.GarroNex.BLL.PartPickList ayaPartList;
        private static System.Data.DataTable itemTable;
        private static System.Data.DataTable classTable;
        private static System.Data.DataTable templateTable;
        private static System.Data.DataTable customerTable;
        private static System.Data.DataTable vendorTable;
        private static System.Data.DataTable accountTable;
        private static System.Data.DataTable mapCacheTable;

        #region various shared, utility methods

        public static Boolean AreYouSure(string msg, string title)
        {
            if (MessageBox.Show(msg, title, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                return true;
            else
                return false;
        }

        public static Image AyaImage(string sImageResourceName)
        {
            //if for some reason we don't have the resource catch it and be graceful
            if (Util.AyaResource == null)
                return new Bitmap(10, 10);

            return (Image)Util.AyaResource.GetObject(sImageResourceName);
        }
        public static Icon AyaIcon(string sImageResourceName)
        {
            // Unlike AyaImage, this does not guard against a null resource manager.
            return (Icon)Util.AyaResource.GetObject(sImageResourceName);
        }

        public static void OpenWebURL(object oUrl)
        {
            if (oUrl == null)
                return;
            string sUrl = oUrl.ToString();
            // Null and empty values are ignored rather than handed to the shell.
            if (sUrl == "")
                return;

            // Prefixes the configured text only when the lowercased URL does not already start
            // with it, so it is never added twice.
            if (sUrl.ToLower().StartsWith(StringTable.GetString(25052)))
            {
                System.Diagnostics.Process.Start(sUrl);
                return;
            }
            else
            {
                System.Diagnostics.Process.Start(StringTable.GetString(25052) + sUrl);
            }
        }

        //Used to retrieve embedded resource images
        public static System.Drawing.Bitmap xImage(string ImageName)
        {
            return new System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(StringTable.GetString(25067) + ImageName));
        }



        public static System.Drawing.Color InvertColor(System.Drawing.Color col)
        {
            //Minimum difference between subtotalrow color and header row color
            //this needed for customers that set both header and subtotal the same color default: 28 (or about 10%)
            int iMinColDiff = 28;

            int colors = (col.R + col.G + col.B);
            int colorsinv = (255 - col.R) + (255 - col.G) + (255 - col.B);
            int dist = colors - colorsinv;
            // Compares total brightness with the inverted colour's; e.g. grey 100,100,100 gives
            // 300 minus 465, which is -165, below 28, so White is returned. Only colours brighter
            // than roughly mid grey get a true inverse.
            if (dist < iMinColDiff)
            {
                System.Drawing.Color c;
                c = System.Drawing.Color.White;
                return c;
            }
            else
                return System.Drawing.Color.FromArgb(255 - col.R, 255 - col.G, 255 - col.B);
        }

        #endregion



        #region AYA/QB sync table methods

        //checks if a guid is already in the list of QBI.Maps
        public static Boolean IsLinked(Guid GarroNexID)
        {
            // A map counts as linked when the indexer returns a non-null entry for the ID; QBI
            // must already be loaded.
            if (Util.QBI.Maps[GarroNexID] == null)
                return false;

            return true;
        }

        #endregion

        #region QB+Aya maps data

        public static pfstat PreFlightCheck()
        {
            //See that we can connect to the QB company file
            pfstat EC = QBValidate();
            if (EC == pfstat.Cancel || EC == pfstat.Failed)
            {
                IntegrationLog.Log(QBID, StringTable.GetString(25090));
                return EC;
            }

            IntegrationLog.Log(QBID, StringTable.GetString(25226) + QCountry + StringTable.GetString(25279) + QVersion.ToString() + StringTable.GetString(25304) + QCompanyFile);

            // The QuickBooks and local caches must be filled before the map check below, which
            // looks links up in them.
            PopulateQBListCache();
            PopulateAyaListCache();


            //Check the local integration object and initialize/load
            pfstat ret0 = IntegrationObjectCheck();

            //Validate integration settings
            if (ValidateSettings(false) == pfstat.Cancel)
            {
                IntegrationLog.Log(QBID, StringTable.GetString(25333));
                return pfstat.Cancel;
            }


            //Now check the entire list of sync'd items in this system

            //if there are none just bail
            if (Util.QBI.Maps.Count == 0)
                return pfstat.OK;

            //if there are some missing items in the QB file then there are two ways to handle:
            // 1) delete the keymaps
            // 2) create new objects in QB to match the aya ones
            //
            //since we don't have any create new handler logic (YET!), we'll remove it
            //
            //make a list of the missing aya id/name
            DataTable dtMissingItems = new DataTable();
            DataColumn ider = dtMissingItems.Columns.Add(StringTable.GetString(25442), typeof(Guid));
            DataColumn namer = dtMissingItems.Columns.Add(StringTable.GetString(1186), typeof(string));
            bool bFound = true;

            foreach (IntegrationMap QBii in Util.QBI.Maps)
            {
                // Reset for each map so map types not checked by the switch always count as found.
                bFound = true;

                switch (QBii.RootObjectType)
                {
                    case RootObjectTypes.Client:
                        // Rows.Contains searches by primary key, so the cached table must have its
                        // key set on the QuickBooks ID.
                        bFound = Util.QBClients.Rows.Contains(QBii.ForeignID);
                        break;
                    case RootObjectTypes.Vendor:
                        bFound = Util.QBVendors.Rows.Contains(QBii.ForeignID);
                        break;
                    case RootObjectTypes.Part:
                    // Parts and rates both link to QuickBooks items, so both are looked up in the
                    // same item table.
                    case RootObjectTypes.Rate:
                        bFound = Util.QBItems.Rows.Contains(QBii.ForeignID);
                        break;

                    default:
                        break;
                }

                if (!bFound)
                    dtMissingItems.Rows.Add(QBii.ID, QBii.RootObjectType.ToString() + StringTable.GetString(25453) + QBii.Name);
            }//END CHECK QB VS AYA

            //Found any missing?
            if (dtMissingItems.Rows.Count == 0)
                return pfstat.OK;

            //All of them missing?
            if (dtMissingItems.Rows.Count == Util.QBI.Maps.Count)
            {
                IntegrationLog.Log(QBID, StringTable.GetString(25458));
                DialogResult r = System.Windows.Forms.MessageBox.Show(StringTable.GetString(25561), "", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button3);
                // Anything but Yes, including Cancel, keeps all links and carries on as OK.
                if (r != System.Windows.Forms.DialogResult.Yes)
                    return pfstat.OK;

                //Double confirm because this makes potentially large changes to external data
                r = System.Windows.Forms.MessageBox.Show(StringTable.GetString(25947), "", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button3);
                if (r != System.Windows.Forms.DialogResult.Yes)
                    return pfstat.OK;


                IntegrationLog.Log(QBID, StringTable.GetString(26068));

                //Delete the keymaps
                foreach (System.Data.DataRow dri in dtMissingItems.Rows)
                {
                    Util.QBI.Maps.Remove(dri[StringTable.GetString(25442)].ToString());
                }

                Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
                // After a wholesale removal the run returns Cancel even though the save succeeded,
                // so the caller does not continue with an empty set of links.
                return pfstat.Cancel;
            }



            //WE have QB keymaps to check!
            //

            IntegrationLog.Log(QBID, StringTable.GetString(26189));
            foreach (DataRow ri in dtMissingItems.Rows)
            {
                DialogResult r = System.Windows.Forms.MessageBox.Show(StringTable.GetString(26308) + ri[StringTable.GetString(1186)].ToString() + StringTable.GetString(26339), "", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button3);
                // Cancel aborts before the save below, so removals already answered Yes in this
                // loop are not persisted.
                if (r == System.Windows.Forms.DialogResult.Cancel)
                {
                    return pfstat.Cancel;
                }
                if (r == System.Windows.Forms.DialogResult.Yes)
                {
                    //delete the keymap for this item since they don't exist in QB
                    Util.QBI.Maps.Remove(ri[StringTable.GetString(25442)].ToString());
                }
            }

            //Save what we've done as long as we didn't cancel
            Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();

            return pfstat.OK;
        }//END preflight
        #endregion


        #region Validation

        /// <summary>
        /// Check the aya integration object, set it up if needed
        /// </summary>
        /// <returns></returns>
        public static GarroNex.PlugIn.QBI.Util.pfstat IntegrationObjectCheck()
        {
            // Runs only once per process: after QBI is set, later calls return OK without
            // reloading.
            if (Util.QBI == null)
            {
                if (GARRATO.GarroNex.BLL.Integration.IntegrationExists( Util.QBID))
                {
                    //load it
                    Util.QBI = GARRATO.GarroNex.BLL.Integration.GetItem( Util.QBID);
                    Util.QDat = new QBIDataEx();
                    // A stored record with no data is reset to the default object and saved
                    // straight away, so later reads always find XML.
                    if (Util.QBI.AIObject == null || Util.QBI.AIObject.ToString() == "")
                    {
                        //It is empty for some reason but exists, start over by using the default object
                        Util.QBI.AIObject = Util.QDat.XMLData;
                        Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
                    }
                    else
                    {
                        // Older records hold a QBIData object instead of XML; it is copied into
                        // the new form and saved back, so the conversion happens only once.
                        if (Util.QBI.AIObject is QBIData)
                        {
                            //Convert version <= 6.3.2.1000 to version XML serialized
                            Util.QDat.CopyFrom(Util.QBI.AIObject);
                            Util.QBI.AIObject = Util.QDat.XMLData;
                            Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
                        }
                        else
                        {
                            //normal
                            Util.QDat.XMLData = (string)Util.QBI.AIObject;
                        }
                    }
                }
                else
                {
                    //Setup Integration Object
                    Util.QBI = GARRATO.GarroNex.BLL.Integration.NewItem( Util.QBID);
                    Util.QBI.Active = true;
                    //Hack in the app version here because this is a special feature
                    Util.QBI.AppVersion = StringTable.GetString(26495);
                    Util.QBI.Name = StringTable.GetString(26502);
                    Util.QDat = new QBIDataEx();
                    Util.QBI.AIObject = Util.QDat.XMLData;
                    Util.QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
                    IntegrationLog.Log(QBID, StringTable.GetString(26575));
                }
            }
            return pfstat.OK;
        }



        /// <summary>
        /// Check that AYA and QB are configured such that we can exchange data properly
        /// </summary>
        /// <returns></returns>
        public static GarroNex.PlugIn.QBI.Util.pfstat QBValidate()
        {
            bool bOpen = false;//Flag to indicate the QB file is open
            bool bConn = false;//Flag to indicate there is a connection with QB established

            QBSessionManager QBSM = new Interop.QBFC7.QBSessionManagerClass();

            // Loops until a session begins; the only ways out are success, a user cancel on the
            // retry prompt, or an unrecognised COM error.
            while (!bOpen)
            {
                try
                {
                    QBSM.OpenConnection2("", StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
                    bConn = true;//connection established
                    //Try opening it and then retry if it fails and give them the option to cancel out of there
                    QBSM.BeginSession("", ENOpenMode.omDontCare);
                    bOpen = true;//QB file is open now
                }
                catch (System.Runtime.InteropServices.COMException cex)
                {
                    //if an error get's thrown in the open connection it hangs around so close up the sessio nso we
                    //can reopen it
                    if (bConn)
                        QBSM.CloseConnection();

                    // Both listed COM error codes, or a message containing the configured text,
                    // are treated as recoverable: the user may retry, and the loop reopens the
                    // connection from scratch.
                    if (cex.ErrorCode == -2147220458 || cex.ErrorCode == -2147220472 || (cex.Message.Contains(StringTable.GetString(26646))))
                    {
                        DialogResult d = System.Windows.Forms.MessageBox.Show(StringTable.GetString(26677), StringTable.GetString(26929), System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Asterisk);
                        if (d == System.Windows.Forms.DialogResult.Cancel)
                            return pfstat.Cancel;
                        else
                            continue;
                    }
                    else
                    {
                        IntegrationLog.Log(QBID, StringTable.GetString(26988) + cex.Message + StringTable.GetString(27087) + cex.ErrorCode.ToString());
                        DialogResult d = System.Windows.Forms.MessageBox.Show(cex.Message + StringTable.GetString(27087) + string.Format(StringTable.GetString(27114), cex.ErrorCode));
                        return pfstat.Cancel;
                    }
                }
            }

            //good to go
            try
            {
                // Reset before scanning so a value left over from an earlier call cannot satisfy
                // the version check below.
                QVersion = 0;
                QCountry = StringTable.GetString(27151);
                string[] supported;
                supported = QBSM.QBXMLVersionsForSession;
                double iVersion = 0;

                Regex n = new Regex(StringTable.GetString(27156), RegexOptions.Multiline | RegexOptions.Compiled);
                foreach (string s1 in supported)
                {
                    // Each supported version string can set the country, so the last matching
                    // entry decides QCountry; entries matching neither prefix leave it unchanged.
                    if (s1.StartsWith(StringTable.GetString(27173)) || s1.StartsWith(StringTable.GetString(27178)))
                        QCountry = StringTable.GetString(27173);
                    else if (s1.StartsWith(StringTable.GetString(27183)) || s1.StartsWith(StringTable.GetString(27188)))
                        QCountry = StringTable.GetString(27183);

                    string sVer = n.Match(s1).Value;
                    iVersion = SafeToDouble(sVer);
                    // Keeps the highest version reported, whatever order the list comes in; e.g.
                    // entries parsing to 5.0, 7.0 and 6.0 leave QVersion at 7.0.
                    if (iVersion > QVersion)
                        QVersion = iVersion;
                }
                // Below 6 the run stops with Failed rather than Cancel; the session is still open
                // at this point and this return does not end it.
                if (QVersion < 6)
                {
                    IntegrationLog.Log(QBID, StringTable.GetString(27193));
                    CopyableMessageBox cmBox = new CopyableMessageBox(StringTable.GetString(27455) + QVersion);
                    cmBox.ShowDialog();
                    return pfstat.Failed;
                }


                QCompanyFile = QBSM.GetCurrentCompanyFileName();


                IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(QBSM);
                // Stop on the first error so the single response read below reflects the company
                // query.
                requestMsgSet.Attributes.OnError = ENRqOnError.roeStop;
                ICompanyQuery CompanyQueryRq = requestMsgSet.AppendCompanyQueryRq();

                IMsgSetResponse responseMsgSet = QBSM.DoRequests(requestMsgSet);
                // Only one request was appended, so the response list holds it at index zero.
                IResponse oResponse = responseMsgSet.ResponseList.GetAt(0);

                if (oResponse.StatusCode != 0)
                {
                    IntegrationLog.Log(QBID, StringTable.GetString(27983) +
                                oResponse.StatusMessage + StringTable.GetString(28036) +
                                oResponse.StatusCode.ToString());
                    throw new System.ApplicationException(StringTable.GetString(27983) +
                                oResponse.StatusMessage + StringTable.GetString(28036) +
                                oResponse.StatusCode.ToString());
                }

                ICompanyRet companyRet;
                companyRet = (ICompanyRet)oResponse.Detail;

                //Company Name
                QCompanyName = GetStringValue(companyRet.CompanyName);

                requestMsgSet.ClearRequests();
                QBSM.EndSession();
                // Cleared before closing so that, if CloseConnection throws, the catch block does
                // not call EndSession a second time.
                bOpen = false;
                QBSM.CloseConnection();
                return pfstat.OK;
            }
            catch (System.Exception QvEx)
            {
                IntegrationLog.Log(QBID, StringTable.GetString(28041) + QvEx.Message);

                // EndSession is only valid while a session is open; the exception is rethrown
                // afterwards so the caller still sees the failure.
                if (bOpen)
                {
                    QBSM.EndSession();
                    QBSM.CloseConnection();
                }

                throw;
            }
        }//end QBValidate

        #endregion
    } //end main class
}
