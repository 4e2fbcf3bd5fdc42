/*
 * Static helpers that link the host application's clients, vendors, rates, parts and workorders to
 * an open Peachtree company through the PeachtreeAccounting exporter and importer, trading XML
 * files in the temp directory. PreFlightCheck sets the startup order: PTValidate sets ptApp, the
 * Peachtree and local list caches are filled, IntegrationObjectCheck loads PTI and PDat,
 * ValidateSettings runs the settings dialogs, and maps whose Peachtree record is gone are offered
 * for removal. Importers copy single records either way and add an IntegrationMap for each.
 * ScanLinksOK checks a workorder before Invoice posts one sales invoice for a list of workorders.
 * All state is static, so it must be set before any lookup.
 */
using System;
using System.Data;
using System.IO;
using System.Xml;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Threading;
using System.Text.RegularExpressions;
using System.Globalization;
using System.Collections;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;
using PeachtreeAccounting;

namespace GarroNex.PlugIn.PTI
{
    /// <summary>
    /// Helper routines for the Peachtree integration
    /// </summary>
    public class Util
    {
        /// <summary>
        /// Step result shared by the preflight methods. Cancel stops the run after the user backs
        /// out or a step cannot go on. In this class Failed is returned only by PreFlightCheck,
        /// when its first COM probe of Peachtree throws.
        /// </summary>
        public enum pfstat { OK, Failed, Cancel };

        /// <summary>
        /// Source for AyaImage and AyaIcon. While it is null AyaImage hands back a blank 10 by 10
        /// bitmap, but AyaIcon has no fallback, so it must be set before icons are requested.
        /// </summary>
        public static System.Resources.ResourceManager AyaResource = null;

        //Global properties
        public static GARRATO.GarroNex.BLL.Global GlobalSettings = null;
        //Caching of localized text information
        public static GARRATO.GarroNex.BLL.LocalizedTextTable LocaleText = null;


        /// <summary>
        /// The Integration record for this plug-in, keyed by PTID. Its Maps link local objects to
        /// Peachtree IDs, and its AIObject holds PDat's serialized settings. Save returns the
        /// stored object, so every save in this class reassigns PTI with the result and keeps
        /// working on that copy.
        /// </summary>
        public static GARRATO.GarroNex.BLL.Integration PTI = null;
        /// <summary>
        /// Settings for the run. IntegrationObjectCheck fills it from PTI.AIObject through XMLData,
        /// and ValidateSettings writes XMLData back into PTI when IsDirty is set.
        /// </summary>
        public static PTIDataEx PDat = null;
        public static string QCountry = "";
        public static double QBVersion = 1.1;
        /// <summary>
        /// In this class QCompanyFile is read only by the log entry written when the company
        /// approval dialog is cancelled.
        /// </summary>
        public static string QCompanyFile = "";
        public static string sLastRequestXML = "";
        /// <summary>
        /// PTCompany, PTVersion, PTCompanyGUID and PTPath are copied from the open company by
        /// PTValidate. PreFlightCheck logs the version and name, and ValidateSettings shows the
        /// name and path for the user to approve.
        /// </summary>
        public static string PTCompany = "";
        public static string PTVersion = "";
        public static string PTCompanyGUID = "";
        public static string PTPath = "";

        /// <summary>
        /// Why ScanLinksOK could not pass an entry: an unmapped or missing Peachtree record, a part
        /// price that differs from the Peachtree price, or a workorder with nothing billable on it.
        /// </summary>
        public enum MisMatchReason { NotLinkedToPT, PriceDifferent, NothingToInvoice, };
        /// <summary>
        /// One entry in the MisMatches list. AddToSLMisMatches sets the fields directly and the
        /// read-only properties expose them to callers. As a struct it is copied when cast out of
        /// the ArrayList, so changing a copy leaves the stored entry as it was.
        /// </summary>
        public struct MisMatch
        {
            public Guid mRootObjectID;
            public RootObjectTypes mObjectType;
            public string mName;
            public MisMatchReason mReason;
            /// <summary>
            /// The two prices, WorkorderItemPartID and PTListID carry real values only for
            /// PriceDifferent entries; the other reasons leave zero, Guid.Empty and an empty string
            /// through the short AddToSLMisMatches overload.
            /// </summary>
            public decimal mAyaPrice;
            public decimal mPTPrice;
            public Guid mWorkorderItemPartID;
            public string mPTListID;
            public Guid RootObjectID { get { return mRootObjectID; } }
            public RootObjectTypes ObjectType { get { return mObjectType; } }
            public string Name { get { return mName; } }
            public MisMatchReason Reason { get { return mReason; } }
            public decimal AyaPrice { get { return mAyaPrice; } }
            public decimal PTPrice { get { return mPTPrice; } }
            public Guid WorkorderItemPartID { get { return mWorkorderItemPartID; } }
            public string PTListID { get { return mPTListID; } }
        };

        /// <summary>
        /// Address parts stored as one boxed value in the bill-to and ship-to columns of the
        /// customer and vendor caches. Rows read from Peachtree join the two street lines into
        /// DeliveryAddress with a newline, while rows added after an export hold a new Address
        /// whose fields are all null.
        /// </summary>
        public struct Address
        {
            public string DeliveryAddress;
            public string City;
            public string StateProv;
            public string Country;
            public string Postal;
        };

        /// <summary>
        /// Item classes kept in the items cache. CacheItems maps the Peachtree item class codes
        /// onto these and falls back to OtherCharge for any code it does not list.
        /// </summary>
        public enum ptitemtype { Inventory = 0, NonInventory = 1, Service = 2, OtherCharge = 3, Assembly = 4 };

        /// <summary>
        /// Cleared by the catch blocks of the caches, the importers and the price change, and by an
        /// invoice that was not generated. Nothing in this class sets it back to true, so once
        /// false it stays false here.
        /// </summary>
        public static bool ErrorFree = true;
        /// <summary>
        /// Outcome of the last Invoice call. Its finally block updates the invoiced workorders only
        /// when this is true, and the catch block sets it back to true for one known message.
        /// </summary>
        public static bool invoiceGenerated = true;

        //Connection to Peachtree
        public static Connect ptApp = null;


        /// <summary>
        /// Folder for every XML file traded with Peachtree. Path.GetTempPath ends with a directory
        /// separator, which is why file names are appended directly. Each method uses a constant
        /// file name, so each call overwrites the file left by the previous call of the same kind.
        /// </summary>
        public static string TempFilePath
        {
            get
            {
                return System.IO.Path.GetTempPath();
            }
        }

        /// <summary>
        /// Constant identifier of this integration. It keys the Integration record and tags each
        /// IntegrationLog entry; a new Guid with the same value is built on every read.
        /// </summary>
        public static Guid PTID
        {
            get { return new Guid("DB3DE060-F86A-4f7d-911C-E1E748A4AAC8"); }
        }

        /// <summary>
        /// Loads an image from AyaResource by name. A null manager yields a blank 10 by 10 bitmap;
        /// a name that is not found gives null, and a resource of another type makes the cast throw
        /// InvalidCastException.
        /// </summary>
        public static System.Drawing.Image AyaImage(string sImageResourceName)
        {
            if (AyaResource != null)
                return (Image)AyaResource.GetObject(sImageResourceName);
            else
                return new Bitmap(10, 10);
        }


        public static System.Drawing.Icon AyaIcon(string sImageResourceName)
        {
            return (Icon)AyaResource.GetObject(sImageResourceName);
        }

        public static void OpenWebURL(object oUrl)
        {
            if (oUrl == null) return;
            string sUrl = oUrl.ToString();
            if (sUrl == "") return;

            if (sUrl.ToLower().StartsWith("http://") == true)
                System.Diagnostics.Process.Start(sUrl);
            else
                System.Diagnostics.Process.Start("http://" + sUrl);
        }


        /// <summary>
        /// Takes a color and calculates a contrasting inverted color
        /// </summary>
        public static Color InvertColor(Color col)
        {
            // Picks a readable color to pair with col. Comparing the channel sum with the sum of
            // the inverted channels reduces to sum < 396.5, so any color with R+G+B of 396 or less
            // returns White. Example: (128,128,128) sums to 384 against 381 inverted, a difference
            // of 3, so White; (200,200,200) sums to 600 against 165, so the inverse (55,55,55) is
            // returned. The input's alpha is dropped.
            int itotal = (int)col.R + (int)col.G + (int)col.B;

            int iinvertR = 255 - (int)col.R;
            int iinvertG = 255 - (int)col.G;
            int iinvertB = 255 - (int)col.B;

            int iinverttotal = iinvertR + iinvertG + iinvertB;

            if ((itotal - iinverttotal) < 28)
            {
                return Color.White;
            }
            else
            {
                return Color.FromArgb(iinvertR, iinvertG, iinvertB);
            }
        }


        #region OTHER STUFF

        /// <summary>
        /// Verify that Peachtree is reachable and the company file is the correct one,
        /// cache the lists and validate the integration settings
        /// </summary>
        public static pfstat PreFlightCheck()
        {
            // First probe: building a Connect and reading CompanyIsOpen only shows whether the COM
            // server answers at all. The value is not used; whether a company is open is handled
            // by PTValidate with a retry prompt.
            try
            {
                Connect c = new Connect();
                bool bCompanyOpen = c.app.CompanyIsOpen;
            }
            catch (COMException err)
            {
                MessageBox.Show(err.Message);
                return pfstat.Failed;
            }

            //Pre-flight for Peachtree open company
            if (PTValidate() == pfstat.Cancel)
            {
                // A Cancel from PTValidate means the user gave up waiting for an open company or
                // the COM call failed, so the run ends here.
                IntegrationLog.Log(PTID, "{#21212}");
                return pfstat.Cancel;
            }
            // PTVersion and PTCompany were just set by PTValidate, so this log line must come
            // after it. The cache steps that follow also rely on the ptApp connection PTValidate
            // made.
            IntegrationLog.Log(PTID, "{#21346}" + Util.PTVersion + "{#21405}" + Util.PTCompany);

            //Cache the Peachtree data             
            PopulatePTListCache();

            //Cache the Aya data
            PopulateAyaListCache();

            //Pre-flight for existence of integration object
            pfstat iChecked = IntegrationObjectCheck();

            // ValidateSettings reads PDat, which IntegrationObjectCheck has just set, and PTItems
            // from the Peachtree cache, so this order is needed. IntegrationObjectCheck returns OK
            // on every path, so its result carries no decision. Passing false prompts only for
            // missing or invalid settings.
            pfstat psVS = ValidateSettings(false);

            if (psVS == pfstat.Cancel)
            {
                IntegrationLog.Log(PTID, "{#21426}"); //Cancelled by user
                return pfstat.Cancel;
            }


            // Without maps there is nothing that can point at a deleted Peachtree record.
            if (PTI.Maps.Count == 0)
            {
                //No maps setup, pre-flight ok
                return pfstat.OK;
            }

            //Check for maps whose Peachtree object no longer exists
            DataTable dtMissing = new DataTable();
            // dtMissing holds one row per broken map: the map's ID, used later to remove it, and a
            // display text made of type and name.
            dtMissing.Columns.Add("{#21535}", typeof(System.Guid));
            DataColumn dcliMissingItemName = dtMissing.Columns.Add("{#1228}", typeof(System.String));
            bool matchFound = true;
            foreach (IntegrationMap map in PTI.Maps)
            {
                // Object types other than client, vendor, part and rate keep this reset value and
                // always count as found.
                matchFound = true; //reset flag
                switch (map.RootObjectType)
                {
                    case RootObjectTypes.Client:
                        // Contains searches the cache's primary key, the Peachtree ID, so the
                        // map's ForeignID must match it exactly.
                        matchFound = PTClients.Rows.Contains(map.ForeignID);
                        break;

                    case RootObjectTypes.Vendor:
                        matchFound = PTVendors.Rows.Contains(map.ForeignID);
                        break;

                    // Parts and rates both come from the Peachtree item list, so both are checked
                    // against PTItems.
                    case RootObjectTypes.Part:
                    case RootObjectTypes.Rate:
                        matchFound = PTItems.Rows.Contains(map.ForeignID);
                        break;
                }
                //if no match found then add to missing items
                if (!matchFound)
                {
                    // The display text is the object type's name, a colon, a space and the map
                    // name.
                    dtMissing.Rows.Add(new object[] { map.ID, map.RootObjectType.ToString() + ": " + map.Name });
                }
            }

            if (dtMissing.Rows.Count > 0)
            {
                // When the number of missing rows equals the number of maps, every map failed, and
                // the user gets one prompt for the whole set instead of one per map.
                if (dtMissing.Rows.Count == PTI.Maps.Count)
                {
                    //every single mapping is missing
                    IntegrationLog.Log(PTID, "One or more mappings are missing.");
                    // Button3 makes Cancel the default answer, so pressing Enter does not lead to
                    // any deletion.
                    DialogResult res = MessageBox.Show("One or more of the Peachtree mappings configured for integration with GarroNex could not be located in Peachtree, probably because they have been deleted since the last integration run.\n\n Would you like to delete the missing mappings now?  A selection of No will cause the integration attempt to be aborted.\n\nIf you are not sure select No and contact customer support for assistance.", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);

                    if (res == DialogResult.Yes)
                    {
                        // A second confirmation is asked for because the removals are saved at
                        // once.
                        res = MessageBox.Show("This will permanently delete the missing mappings! Are you sure?", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);
                        if (res == DialogResult.Yes)
                        {
                            IntegrationLog.Log(PTID, "Deleting missing maps.");
                            foreach (DataRow dr in dtMissing.Rows)
                            {
                                // Remove is given the map ID as text from the first dtMissing
                                // column.
                                PTI.Maps.Remove(dr["{#21535}"].ToString());
                            }
                            //Save integration
                            PTI = (Integration)PTI.Save();
                            // Returning Cancel after the removals are saved stops this run even
                            // though the cleanup succeeded.
                            return pfstat.Cancel;
                        }
                    }
                }
                else
                {
                    // Some maps still match, so each missing one is asked about in turn: Yes
                    // removes it, No keeps it, and Cancel returns at once, before the save that
                    // follows the loop.
                    IntegrationLog.Log(PTID, "{#22280}");
                    //Display Missing items one at a time                  
                    foreach (DataRow dr in dtMissing.Rows)
                    {
                        DialogResult res = MessageBox.Show("{#22399}" + dr["{#1228}"].ToString() + "{#22430}", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);

                        if (res == DialogResult.Cancel)
                        {
                            return pfstat.Cancel;
                        }
                        else if (res == DialogResult.Yes)
                        {
                            PTI.Maps.Remove(dr["{#21535}"].ToString());
                        }
                    }
                    //Save integration
                    PTI = (Integration)PTI.Save();
                }
            }

            //All done, pre-flight passed
            return pfstat.OK;
        }



        /// <summary>
        /// Verify integration object and create it if it doesn't exist
        /// </summary>        
        public static pfstat IntegrationObjectCheck()
        {
            // Does work only the first time: once PTI is set, later calls return OK without
            // reloading. Otherwise it loads the existing record or creates one, and makes PDat and
            // PTI.AIObject agree in whichever direction has data. It returns OK on every path;
            // failures from the data layer are thrown, not returned.
            if (PTI == null)
            {

                if (Integration.IntegrationExists(PTID))
                {
                    PTI = Integration.GetItem(PTID);
                    //populate the local version of the helper/connection class                           
                    PDat = new PTIDataEx();
                    // A null AIObject or one whose text is empty means no settings were stored
                    // yet, so the defaults of a fresh PTIDataEx are written into the record and
                    // saved.
                    if (null == PTI.AIObject || PTI.AIObject.ToString() == "")
                    {

                        //Initialize PTI from current PDat
                        PTI.AIObject = PDat.XMLData;

                        //save integration object
                        PTI = (Integration)PTI.Save();
                    }
                    else
                    {
                        //Initialize local PDat with whatever is in the dataset
                        PDat.XMLData = (string)PTI.AIObject;
                    }
                }
                else
                {                    
                    //NEW, setup default integration record
                    PTI = Integration.NewItem(PTID);
                    // A new record starts active with constant version text and name, and is saved
                    // at once with the default settings so that later saves update the same
                    // record.
                    PTI.Active = true;
                    PTI.AppVersion = "{#22584}";
                    PTI.Name = "PeachtreePlugIn";

                    PDat = new PTIDataEx();

                    //Initialize PTI from current PDat
                    PTI.AIObject = PDat.XMLData;

                    //save integration object
                    PTI = (Integration)PTI.Save();
                    
                    // The log entry marks that a new integration record was created.
                    IntegrationLog.Log(PTID, "{#22662}");
                }
            }
            return pfstat.OK;
        }

        /// <summary>
        /// Connects to Peachtree and waits until a company is open, offering Retry or Cancel while
        /// none is. Each pass makes a new Connect and stores it in ptApp, which every exporter and
        /// importer here uses. A COM error is logged, shown and returned as Cancel. Only after
        /// success are the company name, version, GUID and path stored.
        /// </summary>
        public static pfstat PTValidate()
        {
            bool connected = false;
            while (connected == false)
            {
                try
                {
                    ptApp = new Connect();
                    // A connection with no open company is not an error: the user can open one in
                    // Peachtree and choose Retry, which loops and connects again.
                    if (!ptApp.app.CompanyIsOpen)
                    {
                        DialogResult r = MessageBox.Show("{#22733}", "{#23093}", MessageBoxButtons.RetryCancel, MessageBoxIcon.Information);
                        if (r == DialogResult.Cancel)
                            return pfstat.Cancel;
                    }
                    else
                    {
                        connected = true;
                    }
                }
                catch (COMException err)
                {
                    IntegrationLog.Log(PTID, "{#23152}" + err.Message);
                    MessageBox.Show(err.Message);
                    return pfstat.Cancel;
                }
            }

            //Stash the company details
            PTCompany = ptApp.app.CurrentCompanyName;
            PTVersion = ptApp.app.ProductVersion;
            PTCompanyGUID = ptApp.app.CurrentCompanyGUID;
            PTPath = ptApp.app.CompanyPath;

            return pfstat.OK;  //No cancel
        }



        /// <summary> Validate settings and verify that they are valid for the
        /// company that is open if not prompt for settings. 
        /// Call with true to force open a form for settings anyway (to change)
        /// </summary>
        public static pfstat ValidateSettings(bool ForceReset)
        {
            // Forcing, or a PDat with nothing set, makes every dialog below appear. Otherwise each
            // setting is shown only when it is missing or no longer valid. Any Cancel returns at
            // once, before the save at the end, so choices made earlier in this call are not saved
            // by it.
            bool bEntriesNeedSetting = false;
            if (ForceReset)
                bEntriesNeedSetting = true;
            if (PDat.NothingSet)
            {
                //display first time help 
                bEntriesNeedSetting = true;
                MessageBox.Show("{#23251}", "{#23865}", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            //VERIFY THE CORRECT COMPANY FILE IS LOADED
            ApproveCompanyFile fca = new ApproveCompanyFile();
            // The approval dialog is shown on every call, forced or not, and Cancel there ends the
            // run after logging.
            fca.PTCompanyName = Util.PTCompany.Replace("{#23890}", "{#23893}");
            fca.PTCompanyPath = Util.PTPath;
            DialogResult dr2 = fca.ShowDialog();
            if (dr2 == DialogResult.Cancel)
            {
                IntegrationLog.Log(PTID, "{#23898}" + Util.QCompanyFile);
                return pfstat.Cancel;
            }

            //Pre workorder status:
            //=======================
            bool bShowPreStatus = bEntriesNeedSetting;
            // A stored status is checked only when not forcing and not Guid.Empty; if it no longer
            // exists as a WorkorderStatus, the dialog opens to pick another. An empty status never
            // opens it unless forcing.
            if (!bEntriesNeedSetting && PDat.PreWOStatus != Guid.Empty)
            {
                if (WorkorderStatus.Exists(PDat.PreWOStatus) == false)
                    bShowPreStatus = true;
            }
            if (bShowPreStatus)
            {
                SetWOStatus fWOStatus = new SetWOStatus();
                fWOStatus.DialogTitle = "{#24021}";
                fWOStatus.OptionTitle = "{#20516}";
                fWOStatus.OptionDescription = "{#24126}";

                fWOStatus.SelectedStatus = PDat.PreWOStatus;
                fWOStatus.PreStatus = true;
                DialogResult dr = fWOStatus.ShowDialog();
                if (dr == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.PreWOStatus = fWOStatus.SelectedStatus;
            }

            //Post Workorder status
            //=======================
            bool bShowPostStatus = bEntriesNeedSetting;
            // Same rule as the pre status, for the status written to workorders after invoicing;
            // Invoice leaves the status alone when it is Guid.Empty.
            if (!bEntriesNeedSetting && PDat.PostWOStatus != Guid.Empty)
            {
                if (WorkorderStatus.Exists(PDat.PostWOStatus) == false)
                    bShowPostStatus = true;
            }
            if (bShowPostStatus)
            {
                SetWOStatus fWOStatus = new SetWOStatus();
                fWOStatus.DialogTitle = "{#25134}";
                fWOStatus.OptionTitle = "{#25245}";
                fWOStatus.OptionDescription = "{#25304}";

                fWOStatus.SelectedStatus = PDat.PostWOStatus;
                fWOStatus.PreStatus = false;

                DialogResult dr = fWOStatus.ShowDialog();
                if (dr == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.PostWOStatus = fWOStatus.SelectedStatus;
                fWOStatus.Dispose();
                fWOStatus = null;
            }

            //Outside service charge as
            //=========================
            bool bShowOutsideService = true;
            // Unlike the two charge-as settings after it, the outside-service item is checked
            // against PTItems: a stored ID missing from the cache shows a message and then the
            // picker. bShowOutsideService starts true, so only a set, existing item skips the
            // dialog.
            if (!bEntriesNeedSetting && PDat.OutsideServiceChargeAs != null && PDat.OutsideServiceChargeAs != "")
            {
                if (PTItems.Rows.Contains(PDat.OutsideServiceChargeAs))
                    bShowOutsideService = false;
                else
                    MessageBox.Show("{#25526}");
            }
            if (bShowOutsideService)
            {
                SetPTChargeAs fCI = new SetPTChargeAs();
                fCI.DialogTitle = "{#25860}";
                fCI.OptionTitle = "{#25953}";
                fCI.OptionDescription = "{#25984}";
                // The picker gets the whole cached item table to choose from, so PTItems must
                // already be filled.
                fCI.PTItems = PTItems;
                fCI.SelectedPTItem = PDat.OutsideServiceChargeAs;
                DialogResult dr = fCI.ShowDialog();
                if (dr == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.OutsideServiceChargeAs = fCI.SelectedPTItem;
                fCI.Dispose();
                fCI = null;
            }

            //Misc. expense charge as
            //=========================
            if (bEntriesNeedSetting || PDat.MiscExpenseChargeAs == null || PDat.MiscExpenseChargeAs == "")
            {
                // The misc expense and loan settings reopen only when forcing or empty; a stored
                // ID is not checked against PTItems here, but ScanLinksOK flags it when a
                // workorder uses it.
                SetPTChargeAs fCI = new SetPTChargeAs();
                fCI.DialogTitle = "{#26472}";
                fCI.OptionTitle = "{#26561}";
                fCI.OptionDescription = "{#26606}";
                fCI.PTItems = PTItems;
                fCI.SelectedPTItem = PDat.MiscExpenseChargeAs;
                DialogResult dr = fCI.ShowDialog();
                if (dr == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.MiscExpenseChargeAs = fCI.SelectedPTItem;
                fCI.Dispose();
                fCI = null;
            }

            //Workorder item loan charge as
            //=========================
            if (bEntriesNeedSetting || PDat.WorkorderItemLoanChargeAs == null || PDat.WorkorderItemLoanChargeAs == "")
            {
                SetPTChargeAs fCI = new SetPTChargeAs();
                fCI.DialogTitle = "{#26952}";
                fCI.OptionTitle = "{#27033}";
                fCI.OptionDescription = "{#27066}";
                fCI.PTItems = PTItems;
                fCI.SelectedPTItem = PDat.WorkorderItemLoanChargeAs;
                DialogResult dr = fCI.ShowDialog();
                if (dr == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.WorkorderItemLoanChargeAs = fCI.SelectedPTItem;
                fCI.Dispose();
                fCI = null;
            }

            //Peachtree Memo
            //==============
            if (bEntriesNeedSetting)
            {
                // The memo and auto-close choices have no invalid state to detect, so they are
                // shown only when every setting is being set.
                SetMemoField fSMF = new SetMemoField();
                fSMF.DialogTitle = "{#27408}";
                fSMF.OptionTitle = "{#27497}";
                fSMF.OptionDescription = "{#27554}";
                fSMF.FillMemoField = PDat.SetMemoField;
                if (fSMF.ShowDialog() == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.SetMemoField = fSMF.FillMemoField;
                fSMF.Dispose();
                fSMF = null;
            }

            //Auto close workorder
            //=============================================================
            if (bEntriesNeedSetting)
            {
                SetAutoClose fSAC = new SetAutoClose();
                fSAC.DialogTitle = "{#28176}";
                fSAC.OptionTitle = "{#28257}";
                fSAC.OptionDescription = "{#28322}";
                fSAC.AutoClose = PDat.AutoClose;
                if (fSAC.ShowDialog() == DialogResult.Cancel)
                    return pfstat.Cancel;

                PDat.AutoClose = fSAC.AutoClose;
                fSAC.Dispose();
                fSAC = null;
            }


            // Settings go back to PTI only when PDat reports a change, and IsDirty is cleared
            // after the save so the next call does not save again.
            if (PDat.IsDirty)
            {
                PTI.AIObject = PDat.XMLData;
                PTI = (Integration)PTI.Save();
                PDat.IsDirty = false;
            }

            return pfstat.OK;
        }

        #endregion //OTHER STUFF

        #region OBJECT CACHES
        //Caching/Reading Aya objects
        public static void PopulateAyaListCache()
        {
            // Shows a progress form while the four local pick lists load, one step text per list.
            // The lists do not depend on each other, so the order only affects what the form
            // shows.
            Waiting wait = new Waiting();
            wait.Show();
            wait.Ops = "{#28500}";
            wait.Step = "{#12333}";
            PopulateAyaClientList();
            wait.Step = "{#12386}";
            PopulateAyaVendorList();
            wait.Step = "{#28547}";
            PopulateAyaRateList();
            wait.Step = "{#12375}";
            PopulateAyaPartList();
            wait.Close();
        }

        /// <summary>
        /// Local pick-list caches. Each stays null until its Populate method runs and is replaced
        /// whole on every call; ScanLinksOK and Invoice index them by object ID, so they must be
        /// loaded first.
        /// </summary>
        private static ClientPickList aycl = null;
        public static ClientPickList AyaClientList
        {
            get { return aycl; }
        }

        public static void PopulateAyaClientList()
        {
            aycl = ClientPickList.GetList();
        }

        private static VendorPickList avpl = null;
        public static VendorPickList AyaVendorList
        {
            get { return avpl; }
        }
        public static void PopulateAyaVendorList()
        {
            avpl = VendorPickList.GetList();
        }

        private static RatePickList arpl = null;
        public static RatePickList AyaRateList
        {
            get { return arpl; }
        }

        public static void PopulateAyaRateList()
        {
            arpl = RatePickList.GetListAllActiveRates();
        }

        private static PartPickList aypl = null;
        public static PartPickList AyaPartList
        {
            get { return aypl; }
        }

        public static void PopulateAyaPartList()
        {
            aypl = PartPickList.GetAllParts();
        }

        #endregion //AYA OBJECTS

        #region PEACHTREE OBJECT CACHE

        /// <summary>
        /// Refreshes every Peachtree cache through ptApp, which PTValidate must have set. Each
        /// Cache method logs and rethrows on failure, so an error stops the sequence and the caches
        /// after it keep their earlier contents.
        /// </summary>
        public static void PopulatePTListCache()
        {
            Waiting wait = new Waiting();
            wait.Show();
            wait.Ops = "{#28558}";
            wait.Step = "{#12386}";
            CacheVendors();
            wait.Step = "{#28609}";
            CacheCustomers();
            wait.Step = "{#28628}";
            CacheItems();
            wait.Step = "{#28639}";
            CacheAPARAccounts();
            wait.Step = "{#28678}";
            CacheTaxes();
            wait.Step = "{#28709}";
            CacheTaxCodes();
            wait.Step = "{#28728}";
            CacheItemTaxTypes();
            wait.Close();
        }

        //current xml node being read
        private static XmlNode Node = null;

        /// <summary>
        /// Reads the text of the first node matching nodePath relative to the shared Node cursor,
        /// which each cache loop points at its current element and every method clears in finally.
        /// A missing node gives an empty string. Because Node is a static field, two loops cannot
        /// read XML through these helpers at the same time.
        /// </summary>
        private static string GetStringValueFromXmlNode(string nodePath)
        {
            XmlNode xn = Node.SelectSingleNode(nodePath);
            if (xn == null)
                return "";
            return xn.InnerText;
        }
        /// <summary>
        /// True only when the node's text is x in either case; a missing node or any other text,
        /// such as 1 or true, gives false.
        /// </summary>
        private static bool GetBoolValueFromXmlNode(string nodePath)
        {
            XmlNode xn = Node.SelectSingleNode(nodePath);
            if (xn == null)
                return false;
            if (xn.InnerText.ToLowerInvariant() == "x")
                return true;
            return false;
        }
        /// <summary>
        /// A missing node gives 0; otherwise the text goes through ParseInt, so text that does not
        /// parse also gives 0.
        /// </summary>
        private static int GetIntValueFromXmlNode(string nodePath)
        {
            XmlNode xn = Node.SelectSingleNode(nodePath);
            if (xn == null)
                return 0;
            return ParseInt(xn.InnerText);
        }

        /// <summary>
        /// Never throws: null, or text that int.TryParse rejects under the current culture, gives
        /// 0. Example: 12 gives 12, while 12.5 or 1,200 give 0 because the default integer style
        /// allows neither a decimal point nor group separators.
        /// </summary>
        public static int ParseInt(object o)
        {
            if (o == null)
                return 0;
            int r = 0;
            if (!int.TryParse(o.ToString(), out r))
                return 0;
            return r;
        }

        private static decimal GetDecimalValueFromXmlNode(string nodePath)
        {
            XmlNode xn = Node.SelectSingleNode(nodePath);
            if (xn == null)
                return new decimal(0);
            return ParseDecimal(xn.InnerText);
        }

        /// <summary>
        /// Never throws: null or text decimal.TryParse rejects gives 0. It parses with the current
        /// culture and the default number style, so where the period is the decimal mark 1,234.50
        /// gives 1234.50, and abc gives 0.
        /// </summary>
        public static decimal ParseDecimal(object o)
        {
            if (o == null)
                return new decimal(0);
            decimal r = new decimal(0);
            if (!decimal.TryParse(o.ToString(), out r))
                return new decimal(0);
            return r;
        }

        #region Items
        //table containing pt items
        private static DataTable dtItems = null;

        /// <summary>
        /// Cached Peachtree items keyed by Peachtree ID; null until CacheItems first runs.
        /// </summary>
        public static DataTable PTItems
        {
            get { return dtItems; }
        }

        /// <summary>
        /// Find the Aya vendor linked to the default vendor of a Peachtree item
        /// </summary>
        public static Guid AyaVendorForPTItem(string PTItemID)
        {
            // Walks item to vendor to map: the item's vendor column leads to a row in the vendor
            // cache, that row's ID to a vendor map, and the map to the local vendor's ID. Any
            // broken link returns Guid.Empty. Both dtItems and dtVendors must already be filled.
            if (PTItemID == null || PTItemID == "")
                return Guid.Empty;

            DataRow dr = dtItems.Rows.Find(PTItemID);
            if (dr == null)
                return Guid.Empty;

            // A DBNull value also reads as an empty string here, so an item with no vendor stops
            // at this check.
            if (dr["{#28766}"] == null || dr["{#28766}"].ToString() == "")
                return Guid.Empty;

            DataRow drVendor = dtVendors.Rows.Find(dr["{#28766}"].ToString());
            if (drVendor == null)
                return Guid.Empty;

            // The map is looked up by the Peachtree vendor ID together with the Vendor type, so a
            // map of another type with the same foreign ID does not count.
            if (!PTI.Maps.Contains(drVendor["{#8363}"].ToString(), RootObjectTypes.Vendor))
                return Guid.Empty;

            return PTI.Maps[drVendor["{#8363}"].ToString(), RootObjectTypes.Vendor].RootObjectID;
        }

        /// <summary>
        /// Fills the item cache. The schema, key and sort are built on the first call and only the
        /// rows are cleared later. Selected fields are exported to pt_items.xml in the temp folder,
        /// the file is loaded, and each item element becomes at most one row after the skip rules.
        /// Any failure is logged, clears ErrorFree and is rethrown; Node is reset in every case.
        /// </summary>
        private static void CacheItems()
        {
            if (dtItems == null)
            {
                dtItems = new DataTable("{#28783}");

                dtItems.Columns.Add("{#8363}", typeof(System.String));             //Matching Value (ID)
                DataColumn dcliName = dtItems.Columns.Add("{#8368}", typeof(System.String)); //Name
                // The type column holds the ptitemtype value derived below, not the raw Peachtree
                // class code.
                DataColumn dcliType = dtItems.Columns.Add("{#14219}", typeof(ptitemtype));
                DataColumn dcliLatestPriceDate = dtItems.Columns.Add("{#28798}", typeof(System.DateTime));
                DataColumn dcliPrice = dtItems.Columns.Add("{#28815}", typeof(System.Decimal));
                DataColumn dcliCost = dtItems.Columns.Add("{#28826}", typeof(System.Decimal));
                DataColumn dcliDescription = dtItems.Columns.Add("{#14228}", typeof(System.String));
                DataColumn dcliQuantity = dtItems.Columns.Add("{#28835}", typeof(System.Decimal));
                // dcliVendorKey holds the item's vendor reference, which AyaVendorForPTItem looks
                // up in the vendor cache.
                DataColumn dcliVendorKey = dtItems.Columns.Add("{#28766}", typeof(System.String));
                dtItems.Columns.Add("{#28860}", typeof(System.String));
                // dcliItemTaxType holds the item's tax type key as text; IsTaxable and Invoice
                // look it up in the item tax type cache.
                DataColumn dcliItemTaxType = dtItems.Columns.Add("{#28889}", typeof(System.String));

                DataTable dt = dtItems;
                // The first column is the primary key, so Rows.Find and Rows.Contains work by
                // Peachtree ID; two exported items with the same ID make Rows.Add throw a
                // ConstraintException, which aborts the whole fill.
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };

                //sort by name
                dtItems.DefaultView.Sort = "{#28914}";
            }
            else
            {
                // Clear drops only the rows, so the columns, key and sort order from the first
                // call remain.
                dtItems.Clear();
            }

            try
            {
                // ClearExportFieldList drops any indices left from an earlier use before the
                // numbered fields are added in this order. The file type is set to XML and the
                // output goes to a constant file name that is replaced on every call.
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjInventoryItemsList);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(4);
                ptex.AddToExportFieldList(2);
                ptex.AddToExportFieldList(470);
                ptex.AddToExportFieldList(7);
                ptex.AddToExportFieldList(23);
                ptex.AddToExportFieldList(29);
                ptex.AddToExportFieldList(27);
                ptex.AddToExportFieldList(3);
                ptex.AddToExportFieldList(19);
                ptex.AddToExportFieldList(24);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_items.xml");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                // With a null XmlResolver, loading does not fetch external entities or DTDs that
                // the exported file might refer to.
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_items.xml");

                // Only elements with this tag are read; each one becomes at most one row.
                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("{#28962}");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];
                    // Elements whose value at this path equals the constant marker are skipped;
                    // the customer and vendor caches apply the same rule.
                    if (GetStringValueFromXmlNode("{#28979}") == "{#29000}")
                        continue;

                    // Three item class codes, one of them the text Tax Code 2, are never cached,
                    // so those items never appear in PTItems.
                    if (!(GetStringValueFromXmlNode("{#29009}") == "Tax Code 2"))
                    {
                        if (!(GetStringValueFromXmlNode("{#29009}") == "{#29023}"))
                        {
                            if (!(GetStringValueFromXmlNode("{#29009}") == "{#29026}"))
                            {
                                DataRow drRow = dtItems.NewRow();

                                drRow["{#8363}"] = GetStringValueFromXmlNode("{#8363}");
                                drRow["{#8368}"] = GetStringValueFromXmlNode("{#5319}");
                                // The item class code decides the ptitemtype. Code 0 and any
                                // unlisted code become OtherCharge and 1 becomes Inventory; the
                                // other listed codes map to Assembly, Service, OtherCharge or
                                // Inventory as the cases show.
                                ptitemtype itemType = ptitemtype.OtherCharge;
                                string gifc = GetStringValueFromXmlNode("{#29009}");
                                switch (gifc)
                                {
                                    case "0":
                                        itemType = ptitemtype.OtherCharge;
                                        break;
                                    case "1":
                                        itemType = ptitemtype.Inventory;
                                        break;
                                    case "{#29035}":
                                        itemType = ptitemtype.Assembly;
                                        break;
                                    case "{#29038}":
                                        itemType = ptitemtype.Service;
                                        break;
                                    case "{#29041}":
                                        itemType = ptitemtype.Service;
                                        break;
                                    case "{#29044}":
                                        itemType = ptitemtype.OtherCharge;
                                        break;
                                    case "{#29047}":
                                        itemType = ptitemtype.Inventory;
                                        break;
                                    case "{#29050}":
                                        itemType = ptitemtype.Inventory;
                                        break;
                                    case "{#29055}":
                                        itemType = ptitemtype.Inventory;
                                        break;
                                    default:
                                        itemType = ptitemtype.OtherCharge;
                                        break;
                                }

                                drRow["{#14219}"] = itemType;
                                // The date column gets the time of the cache fill, not a value
                                // from Peachtree.
                                drRow["{#28798}"] = DateTime.Now;
                                // Prices and costs that do not parse become 0 through ParseDecimal
                                // instead of failing the fill, and ScanLinksOK then compares part
                                // prices against that 0.
                                drRow["{#28815}"] = ParseDecimal(GetStringValueFromXmlNode("{#29060}"));
                                drRow["{#28826}"] = ParseDecimal(GetStringValueFromXmlNode("{#29139}"));
                                //if the description is blank then default to the item name
                                if (String.IsNullOrEmpty(GetStringValueFromXmlNode("{#29168}")))
                                {
                                    // An item with a blank description takes its name instead, so
                                    // the description column is empty only when both are blank.
                                    // ImportPTPart and InvoiceAddLine read this column.
                                    drRow["{#14228}"] = GetStringValueFromXmlNode("{#5319}");
                                }
                                else
                                {
                                    drRow["{#14228}"] = GetStringValueFromXmlNode("{#29168}");
                                }
                                // Quantity also goes through ParseDecimal and defaults to 0.
                                drRow["{#28835}"] = ParseDecimal(GetStringValueFromXmlNode("{#29211}"));
                                drRow["{#28766}"] = GetStringValueFromXmlNode("{#29238}");
                                drRow["{#28860}"] = GetStringValueFromXmlNode("{#29257}");
                                // The tax type field is parsed strictly and stored one higher as
                                // text, so 0 is stored as 1. int.Parse throws on an empty or
                                // non-numeric value, which ends the whole fill through the catch
                                // block.
                                drRow["{#28889}"] = (int.Parse(GetStringValueFromXmlNode("{#29290}")) + 1).ToString();
                                dtItems.Rows.Add(drRow);
                            }
                        }
                    }
                }

            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#29307}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                // throw; keeps the original stack trace for the caller after the log entry.
                throw;
            }
            finally
            {
                // Node is cleared on success and failure alike, so no stale element is left for
                // the helpers.
                Node = null;
            }
        }

        #endregion

        #region Customers

        //dataset with cust info
        private static DataTable dtCustomers = null;

        public static DataTable PTClients
        {
            get { return dtCustomers; }
        }

        /// <summary>
        /// Fills the customer cache the same way as CacheItems: schema once, rows cleared later,
        /// export of the listed fields to pt_customer.xml, then one row per customer element not
        /// skipped by the marker check. Besides names and contact details it stores bill-to and
        /// ship-to Address values, the tax code and the payment terms that Invoice reads. Failures
        /// are logged, clear ErrorFree and are rethrown.
        /// </summary>
        private static void CacheCustomers()
        {
            if (dtCustomers == null)
            {
                dtCustomers = new DataTable("{#29394}");

                dtCustomers.Columns.Add("{#8363}", typeof(System.String));             //Matching Value (ID)
                DataColumn dcliName = dtCustomers.Columns.Add("{#8368}", typeof(System.String)); //Name
                // dcliBillTo and dcliShipTo hold one boxed Address per row; ImportPTCustomer
                // unboxes them.
                DataColumn dcliBillTo = dtCustomers.Columns.Add("{#29413}", typeof(Address));
                DataColumn dcliShipTo = dtCustomers.Columns.Add("{#29436}", typeof(Address));
                DataColumn dcliPhone = dtCustomers.Columns.Add("{#29463}", typeof(System.String));
                DataColumn dcliFax = dtCustomers.Columns.Add("{#29474}", typeof(System.String));
                dtCustomers.Columns.Add("{#29481}", typeof(System.String));
                DataColumn dcliEMail = dtCustomers.Columns.Add("{#29498}", typeof(System.String));
                DataColumn dcliContact = dtCustomers.Columns.Add("{#29509}", typeof(System.String));
                DataColumn dcliLastUpdate = dtCustomers.Columns.Add("{#29524}", typeof(System.DateTime));
                DataColumn dcliCreationDate = dtCustomers.Columns.Add("{#28798}", typeof(System.DateTime));
                dtCustomers.Columns.Add("{#29539}", typeof(System.String));
                DataColumn dcliWeb = dtCustomers.Columns.Add("{#29554}", typeof(System.String));
                // dcliTaxCode is what Invoice uses to find the customer's sales tax code when any
                // line is taxable.
                DataColumn dcliTaxCode = dtCustomers.Columns.Add("{#29575}", typeof(System.String));
                // The terms columns, due days, discount percent, discount days and the two flags,
                // feed Invoice's due date, discount date and discount amount.
                DataColumn dcliDueDays = dtCustomers.Columns.Add("{#29604}", typeof(System.Int32));
                DataColumn dcliDiscountPercent = dtCustomers.Columns.Add("{#29621}", typeof(System.Decimal));
                DataColumn dcliDiscountDays = dtCustomers.Columns.Add("{#29654}", typeof(System.Int32));
                DataColumn dcliDueDayOfNextMonth = dtCustomers.Columns.Add("{#29681}", typeof(System.Boolean));
                DataColumn dcliDueMonthEnd = dtCustomers.Columns.Add("{#29702}", typeof(System.Boolean));

                DataTable dt = dtCustomers;
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };

                //sort by name
                dtCustomers.DefaultView.Sort = "{#28914}";
            }
            else
            {
                dtCustomers.Clear();
            }

            try
            {
                // Customer export: the field list is rebuilt from an empty list, then written as
                // XML to a constant temp file.
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjCustomerList);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(13);
                ptex.AddToExportFieldList(14);
                ptex.AddToExportFieldList(15);
                ptex.AddToExportFieldList(16);
                ptex.AddToExportFieldList(18);
                ptex.AddToExportFieldList(17);
                ptex.AddToExportFieldList(5);
                ptex.AddToExportFieldList(6);
                ptex.AddToExportFieldList(7);
                ptex.AddToExportFieldList(8);
                ptex.AddToExportFieldList(10);
                ptex.AddToExportFieldList(9);
                ptex.AddToExportFieldList(85);
                ptex.AddToExportFieldList(87);
                ptex.AddToExportFieldList(86);
                ptex.AddToExportFieldList(88);
                ptex.AddToExportFieldList(4);
                ptex.AddToExportFieldList(314);
                ptex.AddToExportFieldList(3);
                ptex.AddToExportFieldList(213);
                ptex.AddToExportFieldList(11);
                ptex.AddToExportFieldList(99);
                ptex.AddToExportFieldList(101);
                ptex.AddToExportFieldList(100);
                ptex.AddToExportFieldList(98);
                ptex.AddToExportFieldList(104);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_customer.xml");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_customer.xml");

                // Only customer elements with this tag are read; each becomes at most one row.
                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("CUSTOMER_payee__DN");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];
                    if (GetStringValueFromXmlNode("{#28979}") == "{#29000}")
                        continue;

                    DataRow drRow = dtCustomers.NewRow();

                    drRow["{#8363}"] = GetStringValueFromXmlNode("{#8363}");  //ID key
                    drRow["{#8368}"] = GetStringValueFromXmlNode("{#1228}"); //name
                    drRow["{#29509}"] = GetStringValueFromXmlNode("{#29805}");

                    Address ba = new Address();
                    // The second street line, when present, is joined to the first with a newline
                    // to form one DeliveryAddress.
                    ba.DeliveryAddress = GetStringValueFromXmlNode("./CUSTOMER_payee/address1");

                    if (!String.IsNullOrEmpty(GetStringValueFromXmlNode("./CUSTOMER_payee/address2")))
                    {
                        ba.DeliveryAddress = ba.DeliveryAddress + "\n" + GetStringValueFromXmlNode("./CUSTOMER_payee/address2");
                    }
                    ba.City = GetStringValueFromXmlNode("./CUSTOMER_payee/city");
                    ba.StateProv = GetStringValueFromXmlNode("./CUSTOMER_payee/state");
                    ba.Postal = GetStringValueFromXmlNode("./CUSTOMER_payee/zip");
                    ba.Country = GetStringValueFromXmlNode("./CUSTOMER_payee/country");

                    drRow["{#29575}"] = GetStringValueFromXmlNode("{#30060}");

                    Address sa = new Address();
                    // An empty first ship-to line means no ship-to address, so every bill-to field
                    // is copied across; otherwise the ship-to fields are read the same way as the
                    // bill-to ones.
                    if (String.IsNullOrEmpty(GetStringValueFromXmlNode("{#30117}")))
                    {
                        sa.City = ba.City;
                        sa.Country = ba.Country;
                        sa.DeliveryAddress = ba.DeliveryAddress;
                        sa.Postal = ba.Postal;
                        sa.StateProv = ba.StateProv;
                    }
                    else
                    {
                        sa.DeliveryAddress = GetStringValueFromXmlNode("{#30117}");
                        if (!String.IsNullOrEmpty(GetStringValueFromXmlNode("{#30128}")))
                        {
                            sa.DeliveryAddress = sa.DeliveryAddress + "\n" + GetStringValueFromXmlNode("{#30128}");
                        }
                        sa.City = GetStringValueFromXmlNode("{#30139}");
                        sa.StateProv = GetStringValueFromXmlNode("{#30148}");
                        sa.Country = GetStringValueFromXmlNode("{#30159}");
                        sa.Postal = GetStringValueFromXmlNode("{#30174}");
                    }
                    // Address is a struct, so each row receives its own boxed copy of ba and sa.
                    drRow["{#29413}"] = ba;
                    drRow["{#29436}"] = sa;
                    drRow["{#29463}"] = GetStringValueFromXmlNode("{#30181}");
                    drRow["{#29481}"] = GetStringValueFromXmlNode("{#30250}");
                    drRow["{#29474}"] = GetStringValueFromXmlNode("{#30319}");
                    drRow["{#29498}"] = GetStringValueFromXmlNode("{#30338}");
                    drRow["{#29539}"] = GetStringValueFromXmlNode("./CUSTOMER_payee/acctno");
                    // Both date columns get the time of the fill, not Peachtree values.
                    drRow["{#29524}"] = DateTime.Now;
                    drRow["{#28798}"] = DateTime.Now;
                    drRow["{#29554}"] = GetStringValueFromXmlNode("{#30394}");
                    // Missing terms fields default through the typed helpers to 0 days, 0 percent
                    // and false for both flags, which Invoice turns into plain terms due today
                    // with no discount.
                    drRow["{#29604}"] = GetIntValueFromXmlNode("{#29604}");
                    drRow["{#29621}"] = GetDecimalValueFromXmlNode("{#29621}");
                    drRow["{#29654}"] = GetIntValueFromXmlNode("{#29654}");
                    drRow["{#29681}"] = GetBoolValueFromXmlNode("{#29681}");
                    drRow["{#29702}"] = GetBoolValueFromXmlNode("{#29702}");
                    dtCustomers.Rows.Add(drRow);
                }
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#30417}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }


        #endregion

        #region VendorsContainer

        //table containing Vendor Data
        private static DataTable dtVendors = null;

        public static DataTable PTVendors
        {
            get { return dtVendors; }
        }

        /// <summary>
        /// Fills the vendor cache with the same pattern as CacheCustomers, exporting to
        /// pt_vendor.xml, but with no tax code or terms columns.
        /// </summary>
        private static void CacheVendors()
        {
            if (dtVendors == null)
            {
                dtVendors = new DataTable("{#30508}");

                dtVendors.Columns.Add("{#8363}", typeof(System.String));             //Matching Value (ID)
                dtVendors.Columns.Add("{#8368}", typeof(System.String)); //Name
                DataColumn dcliBillTo = dtVendors.Columns.Add("{#29413}", typeof(Address));
                DataColumn dcliShipTo = dtVendors.Columns.Add("{#29436}", typeof(Address));
                DataColumn dcliPhone = dtVendors.Columns.Add("{#29463}", typeof(System.String));
                DataColumn dcliFax = dtVendors.Columns.Add("{#29474}", typeof(System.String));
                DataColumn dcliMobilePhone = dtVendors.Columns.Add("{#29481}", typeof(System.String));
                DataColumn dcliEMail = dtVendors.Columns.Add("{#29498}", typeof(System.String));
                dtVendors.Columns.Add("{#29509}", typeof(System.String));
                DataColumn dcliLastUpdate = dtVendors.Columns.Add("{#29524}", typeof(System.DateTime));
                DataColumn dcliCreationDate = dtVendors.Columns.Add("{#28798}", typeof(System.DateTime));
                dtVendors.Columns.Add("{#29539}", typeof(System.String));
                dtVendors.Columns.Add("{#29554}", typeof(System.String));

                DataTable dt = dtVendors;
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };

                //sort by name
                dtVendors.DefaultView.Sort = "{#28914}";
            }
            else
            {
                dtVendors.Clear();
            }

            try
            {
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjVendorList);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(4);
                ptex.AddToExportFieldList(5);
                ptex.AddToExportFieldList(6);
                ptex.AddToExportFieldList(7);
                ptex.AddToExportFieldList(9);
                ptex.AddToExportFieldList(8);
                ptex.AddToExportFieldList(134);
                ptex.AddToExportFieldList(135);
                ptex.AddToExportFieldList(136);
                ptex.AddToExportFieldList(137);
                ptex.AddToExportFieldList(139);
                ptex.AddToExportFieldList(138);
                ptex.AddToExportFieldList(12);
                ptex.AddToExportFieldList(14);
                ptex.AddToExportFieldList(13);
                ptex.AddToExportFieldList(123);
                ptex.AddToExportFieldList(3);
                ptex.AddToExportFieldList(17);
                ptex.AddToExportFieldList(2);
                ptex.AddToExportFieldList(124);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_vendor.xml");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_vendor.xml");

                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("VENDOR_payee__DN");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];
                    if (GetStringValueFromXmlNode("{#28979}") == "{#29000}")
                        continue;

                    DataRow drRow = dtVendors.NewRow();

                    drRow["{#8363}"] = GetStringValueFromXmlNode("{#8363}");
                    drRow["{#8368}"] = GetStringValueFromXmlNode("{#1228}");
                    drRow["{#29509}"] = GetStringValueFromXmlNode("{#29805}");

                    Address ba = new Address();
                    // Vendor rows build bill-to and ship-to exactly as customer rows do, with
                    // ship-to copied from bill-to when its first line is empty.
                    ba.DeliveryAddress = GetStringValueFromXmlNode("./VENDOR_payee/address1");

                    if (!String.IsNullOrEmpty(GetStringValueFromXmlNode("./VENDOR_payee/address2")))
                    {
                        ba.DeliveryAddress = ba.DeliveryAddress + "\n" + GetStringValueFromXmlNode("./VENDOR_payee/address2");
                    }
                    ba.City = GetStringValueFromXmlNode("./VENDOR_payee/city");
                    ba.StateProv = GetStringValueFromXmlNode("./VENDOR_payee/state");
                    ba.Postal = GetStringValueFromXmlNode("./VENDOR_payee/zip");
                    ba.Country = GetStringValueFromXmlNode("./VENDOR_payee/country");

                    Address sa = new Address();
                    if (String.IsNullOrEmpty(GetStringValueFromXmlNode("{#30117}")))
                    {
                        sa.City = ba.City;
                        sa.Country = ba.Country;
                        sa.DeliveryAddress = ba.DeliveryAddress;
                        sa.Postal = ba.Postal;
                        sa.StateProv = ba.StateProv;
                    }
                    else
                    {
                        sa.DeliveryAddress = GetStringValueFromXmlNode("{#30117}");

                        if (!String.IsNullOrEmpty(GetStringValueFromXmlNode("{#30128}")))
                        {
                            sa.DeliveryAddress = sa.DeliveryAddress + "\n" + GetStringValueFromXmlNode("{#30128}");
                        }
                        sa.City = GetStringValueFromXmlNode("{#30139}");
                        sa.StateProv = GetStringValueFromXmlNode("{#30148}");
                        sa.Country = GetStringValueFromXmlNode("{#30159}");
                        sa.Postal = GetStringValueFromXmlNode("{#30174}");
                    }
                    drRow["{#29413}"] = ba;
                    drRow["{#29436}"] = sa;
                    drRow["{#29463}"] = GetStringValueFromXmlNode("{#30181}");
                    drRow["{#29481}"] = GetStringValueFromXmlNode("{#30250}");
                    drRow["{#29474}"] = GetStringValueFromXmlNode("{#30319}");
                    drRow["{#29498}"] = GetStringValueFromXmlNode("{#30338}");
                    drRow["{#29539}"] = GetStringValueFromXmlNode("./VENDOR_payee/acctno");
                    drRow["{#29524}"] = DateTime.Now;
                    drRow["{#28798}"] = DateTime.Now;
                    drRow["{#29554}"] = GetStringValueFromXmlNode("{#30394}");
                    dtVendors.Rows.Add(drRow);
                }
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#30846}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        #endregion

        #region GLAccount container (AR and Sales)

        /// <summary>
        /// Filled by CacheAPARAccounts. Invoice writes DefaultARAccount as the invoice's debit
        /// account and DefaultSalesAccount as the account of text-only lines.
        /// </summary>
        public static string DefaultARAccount = "";

        public static string DefaultSalesAccount = "";

        /// <summary>
        /// Reads the two default accounts from the chart-of-accounts export. Only the first element
        /// with the tag is used; when there is none, nList[0] is null, the helper call throws, and
        /// the error is logged and rethrown like the other caches.
        /// </summary>
        private static void CacheAPARAccounts()
        {
            try
            {
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjChartOfAccounts);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(0);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "{#30929}");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "{#30929}");

                XmlNodeList nList = xdDoc.GetElementsByTagName("{#30964}");
                Node = nList[0];
                DefaultARAccount = GetStringValueFromXmlNode("{#31001}");
                DefaultSalesAccount = GetStringValueFromXmlNode("{#31006}");
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#31017}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        #endregion

        #region TaxCodes container

        //Table containing tax authorities
        private static DataTable dtTaxAuthorities = null;
        //table containing Tax Codes
        private static DataTable dtTaxCodes = null;

        public static DataTable PTTaxAuthorities
        {
            get { return dtTaxAuthorities; }
        }

        /// <summary>
        /// Fills the tax authority cache from pt_salestax.xml. Unlike the other caches there is no
        /// skip rule, and the four decimal columns use decimal.Parse, so an empty or non-numeric
        /// value throws and ends the whole fill.
        /// </summary>
        private static void CacheTaxes()
        {
            if (dtTaxAuthorities == null)
            {
                dtTaxAuthorities = new DataTable("{#31126}");
                DataColumn dcliID = dtTaxAuthorities.Columns.Add("{#8363}", typeof(System.String));             //Matching Value (ID)
                DataColumn dcliName = dtTaxAuthorities.Columns.Add("{#8368}", typeof(System.String)); //Name
                // dcliRate is read by Invoice as a percentage and divided by 100; dcliTaxAccount
                // becomes the account written on that authority's tax line.
                DataColumn dcliRate = dtTaxAuthorities.Columns.Add("{#31159}", typeof(System.Decimal));
                DataColumn dcliTaxAccount = dtTaxAuthorities.Columns.Add("{#31168}", typeof(System.String));
                dtTaxAuthorities.Columns.Add("{#28766}", typeof(System.String));
                dtTaxAuthorities.Columns.Add("{#31187}", typeof(System.Decimal));
                // dcliTaxOnTax is checked by Invoice, which refuses to post when an authority it
                // uses carries the marker value here.
                DataColumn dcliTaxOnTax = dtTaxAuthorities.Columns.Add("{#31198}", typeof(System.String));
                dtTaxAuthorities.Columns.Add("{#31221}", typeof(System.Decimal));
                dtTaxAuthorities.Columns.Add("{#31238}", typeof(System.Decimal));

                DataTable dt = dtTaxAuthorities;
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };
                //sort by name
                dtTaxAuthorities.DefaultView.Sort = "{#28914}";
            }
            else
            {
                dtTaxAuthorities.Clear();
            }

            try
            {
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjSalesTaxAuthorities);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(2);
                ptex.AddToExportFieldList(3);
                ptex.AddToExportFieldList(5);
                ptex.AddToExportFieldList(7);
                ptex.AddToExportFieldList(8);
                ptex.AddToExportFieldList(9);
                ptex.AddToExportFieldList(10);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_salestax.xml");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_salestax.xml");

                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("SALESTAXAUTHORITY_AUTHORITY__DN");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];
                    // Every authority element becomes a row; there is no marker check for these.
                    DataRow drRow = dtTaxAuthorities.NewRow();

                    drRow["{#8363}"] = GetStringValueFromXmlNode("{#8363}");
                    drRow["{#8368}"] = GetStringValueFromXmlNode("{#1228}");
                    drRow["{#31159}"] = decimal.Parse(GetStringValueFromXmlNode("{#31159}"));
                    drRow["{#31168}"] = GetStringValueFromXmlNode("{#31168}");
                    drRow["{#28766}"] = GetStringValueFromXmlNode("{#28766}");
                    drRow["{#31187}"] = decimal.Parse(GetStringValueFromXmlNode("{#31187}"));
                    drRow["{#31198}"] = GetStringValueFromXmlNode("{#31198}");
                    drRow["{#31221}"] = decimal.Parse(GetStringValueFromXmlNode("{#31221}"));
                    drRow["{#31238}"] = decimal.Parse(GetStringValueFromXmlNode("{#31238}"));

                    dtTaxAuthorities.Rows.Add(drRow);
                }
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#31329}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }


        public static DataTable PTTaxCodes
        {
            get { return dtTaxCodes; }
        }

        /// <summary>
        /// Fills the tax code cache from pt_salestaxitem.xml. Each code keeps its name, its rate
        /// text and the IDs of its tax authorities as one comma-separated string, which Invoice
        /// splits again.
        /// </summary>
        private static void CacheTaxCodes()
        {
            if (dtTaxCodes == null)
            {
                dtTaxCodes = new DataTable("{#31426}");
                dtTaxCodes.Columns.Add("{#8363}", typeof(System.String));             //Matching Value (ID)
                DataColumn dcliName = dtTaxCodes.Columns.Add("{#8368}", typeof(System.String)); //Name
                DataColumn dcliTaxRate = dtTaxCodes.Columns.Add("{#31447}", typeof(System.String));
                DataColumn dcliTaxAuthorityNames = dtTaxCodes.Columns.Add("{#31462}", typeof(System.String));

                DataTable dt = dtTaxCodes;
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };

                //sort by name
                dtTaxCodes.DefaultView.Sort = "{#28914}";
            }
            else
            {
                dtTaxCodes.Clear();
            }

            try
            {
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjSalesTaxCodes);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);
                ptex.AddToExportFieldList(1);
                ptex.AddToExportFieldList(9);
                ptex.AddToExportFieldList(2);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_salestaxitem.xml");
                ptex.Export();

                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_salestaxitem.xml");

                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("TAXITEM_INDEX__DN");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];
                    DataRow drRow = dtTaxCodes.NewRow();

                    drRow["{#8363}"] = GetStringValueFromXmlNode("{#8363}");
                    drRow["{#8368}"] = GetStringValueFromXmlNode("{#5319}");
                    drRow["{#31447}"] = GetStringValueFromXmlNode("{#31447}");

                    //comma separated list of the authorities in this tax code
                    XmlNode nAuths = Node.SelectSingleNode("{#31462}");
                    // A tax code element without the authority list makes nAuths null, and reading
                    // ChildNodes then throws, which ends the fill.
                    XmlNodeList nAuthList = nAuths.ChildNodes;
                    string sAuths = "";
                    foreach (XmlNode xn in nAuthList)
                    {
                        // Each child adds its ID and a comma; TrimEnd removes the last comma, so
                        // children A and B give A,B, and no children give an empty string.
                        sAuths = sAuths + xn.SelectSingleNode("{#8363}").InnerText + ",";
                    }
                    drRow["{#31462}"] = sAuths.TrimEnd(',');

                    dtTaxCodes.Rows.Add(drRow);
                }
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#31554}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        #endregion TaxCodes

        #region ITEM_TAX_TYPE

        //table with item tax type 
        private static DataTable dtItemTaxTypes = null;
        public static DataTable PTItemTaxTypes
        {
            get { return dtItemTaxTypes; }
        }

        /// <summary>
        /// Set by CacheItemTaxTypes to the first tax type whose flag matches the constant marker,
        /// and only while it is still empty, so later refreshes keep the first value found.
        /// </summary>
        public static string firstNonTaxableTaxCode = "";

        /// <summary>
        /// Tax type written on text-only invoice lines. When no tax type set the field, the getter
        /// stores and returns the constant text Tax Code 2.
        /// </summary>
        public static string FirstNonTaxableTaxCode
        {
            get
            {
                if (firstNonTaxableTaxCode == "")
                {
                    firstNonTaxableTaxCode = "Tax Code 2";  //Default
                }
                return firstNonTaxableTaxCode;
            }
        }



        /// <summary>
        /// Answers from the caches: the item's stored tax type is looked up in the item tax type
        /// table, and the item counts as taxable when that row's flag equals the marker. A tax type
        /// not in the table gives false. The item must be in PTItems, since a missing row makes the
        /// indexer throw.
        /// </summary>
        public static bool IsTaxable(string Item)
        {
            DataRow dr = PTItems.Rows.Find(Item);

            DataRow dri = PTItemTaxTypes.Rows.Find(dr["{#28889}"]);
            if (dri == null)
                return false;  //if it's blank have it default to non-taxable

            return (dri["{#31639}"].ToString() == "{#29000}");
        }


        /// <summary>
        /// Fills the item tax type cache from pt_itemtax.xml and, on the way, records the first
        /// qualifying ID in firstNonTaxableTaxCode. This table has a primary key but no sort order.
        /// </summary>
        private static void CacheItemTaxTypes()
        {
            if (dtItemTaxTypes == null)
            {
                dtItemTaxTypes = new DataTable("{#31658}");

                DataColumn dcliID = dtItemTaxTypes.Columns.Add("{#31687}", typeof(System.String));             //Matching Value (ID)
                DataColumn dcliTaxable = dtItemTaxTypes.Columns.Add("{#31639}", typeof(System.String));

                DataTable dt = dtItemTaxTypes;
                dt.PrimaryKey = new DataColumn[] { dt.Columns[0] };
            }
            else
            {
                dtItemTaxTypes.Clear();
            }

            try
            {
                PeachtreeAccounting.IExport ptex = (PeachtreeAccounting.IExport)ptApp.app.CreateExporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjItemTaxTypeList);
                ptex.ClearExportFieldList();
                ptex.AddToExportFieldList(0);  //ID key
                ptex.AddToExportFieldList(2);
                ptex.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptex.SetFilename(TempFilePath + "pt_itemtax.xml");
                ptex.Export();
                XmlDocument xdDoc = new XmlDocument();
                xdDoc.XmlResolver = null;
                xdDoc.Load(TempFilePath + "pt_itemtax.xml");

                XmlNodeList nItemsList = xdDoc.GetElementsByTagName("{#31737}");
                for (int xdloop = 0; xdloop <= nItemsList.Count - 1; xdloop++)
                {
                    Node = nItemsList[xdloop];

                    DataRow drRow = dtItemTaxTypes.NewRow();

                    drRow["{#31687}"] = GetStringValueFromXmlNode("{#31687}");
                    drRow["{#31639}"] = GetStringValueFromXmlNode("{#31639}");
                    // Only the first qualifying ID is kept, because the check requires the field
                    // to still be empty.
                    if (firstNonTaxableTaxCode == "")
                    {
                        if (drRow["{#31639}"].ToString() == "{#29000}")
                        {
                            firstNonTaxableTaxCode = drRow["{#31687}"].ToString();
                        }
                    }

                    dtItemTaxTypes.Rows.Add(drRow);
                }

            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#31772}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }
        #endregion

        #endregion //PEACHTREE OBJECT CACHE

        #region LOW LEVEL IMPORTING

        /// <summary>
        /// Imports the PT customer.
        /// </summary>
        /// <param name="PeachtreeID">The peachtree id.</param>
        public static void ImportPTCustomer(string PeachtreeID, ArrayList alErrors)
        {
            //Import single client into Aya
            DataRow dr = dtCustomers.Rows.Find(PeachtreeID);

            // Copies one cached Peachtree customer into a new local Client and maps it. Problems
            // go into alErrors rather than being thrown: a missing row, a name already in use,
            // broken business rules, or any exception, which is reported with its innermost
            // message and stack.
            if (dr == null)
            {
                alErrors.Add("{#31967}" + PeachtreeID);
                return;
            }

            //enforce name length
            string sFinalName = dr["{#8368}"].ToString();
            // Names longer than 255 characters are cut to the first 255 and the cut is reported,
            // but the record is still imported. The existence check below uses the uncut name.
            if (sFinalName.Length > 255)
            {
                alErrors.Add("{#32030}" + dr["{#8368}"].ToString() + "{#32210}" + sFinalName);
                sFinalName = sFinalName.Substring(0, 255);
            }

            try
            {
                // A client with the same name stops the import with an error entry, and no map is
                // made.
                if (Client.Exists(Guid.Empty, dr["{#8368}"].ToString()))
                {
                    alErrors.Add("{#32249}" + dr["{#8368}"].ToString() + "{#32286}");
                    return;
                }

                Client ac = Client.NewItem();
                ac.Name = sFinalName;

                // Rows in the customer cache hold Address values in both columns; unboxing a
                // DBNull would throw InvalidCastException and be reported by the catch block.
                Address dr1 = (Address)dr["{#29413}"];
                ac.MailToAddress.DeliveryAddress = dr1.DeliveryAddress;
                ac.MailToAddress.City = dr1.City;
                ac.MailToAddress.StateProv = dr1.StateProv;
                ac.MailToAddress.Country = dr1.Country;
                ac.MailToAddress.Postal = dr1.Postal;

                dr1 = (Address)dr["{#29436}"];
                ac.GoToAddress.DeliveryAddress = dr1.DeliveryAddress;
                ac.GoToAddress.City = dr1.City;
                ac.GoToAddress.StateProv = dr1.StateProv;
                ac.GoToAddress.Country = dr1.Country;
                ac.GoToAddress.Postal = dr1.Postal;
                ac.PopulateBothAddresses();

                ac.Contact = dr["{#29509}"].ToString();
                // Contact is always copied; phone, fax, email and account number only overwrite
                // the new client's values when the cached text is not empty. The fax column is
                // stored as Phone2.
                if (dr["{#29463}"].ToString() != "")
                    ac.Phone1 = dr["{#29463}"].ToString();
                if (dr["{#29474}"].ToString() != "")
                    ac.Phone2 = dr["{#29474}"].ToString();
                if (dr["{#29481}"].ToString() != "")
                    ac.Phone3 = dr["{#29481}"].ToString();
                if (dr["{#29498}"].ToString() != "")
                    ac.Email = dr["{#29498}"].ToString();
                if (dr["{#29539}"].ToString() != "")
                    ac.AccountNumber = dr["{#29539}"].ToString();

                // A client that fails its rules is reported with the broken-rule text, and nothing
                // is saved or mapped.
                if (ac.IsSavable == false)
                {
                    alErrors.Add("{#32339}" + ac.Name + "{#32436}" + ac.GetBrokenRulesString());
                    return;
                }

                ac.WebAddress = dr["{#29554}"].ToString();


                //Save client and then save the integration objects
                ac = (Client)ac.Save();

                // The map is added only after the client is saved, using the saved object's ID and
                // the Peachtree ID as ForeignID. PTI is saved on each import, so a batch of
                // imports saves the integration once per record.
                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sFinalName;
                im.RootObjectID = ac.ID;
                im.RootObjectType = RootObjectTypes.Client;
                im.LastSync = DateTime.Now;
                im.ForeignID = PeachtreeID;
                PTI = (Integration)PTI.Save();

            }
            catch (Exception err)
            {
                // CrackException supplies the innermost message plus its stack trace.
                alErrors.Add("{#32513}" + sFinalName + "{#32624}" + CrackException(err));
                ErrorFree = false; //Set to false so rows are not deleted in cache area
            }
        }

        public static void ImportPTVendor(string PeachtreeID, VendorTypes AsVendorType, ArrayList alErrors)
        {
            //Import single Vendor into Aya            
            DataRow dr = dtVendors.Rows.Find(PeachtreeID);

            // Same flow as ImportPTCustomer for a vendor, with the vendor type chosen by the
            // caller. The catch block reports the message of only the first inner exception
            // instead of using CrackException.
            if (dr == null)
            {
                alErrors.Add("{#32687}" + PeachtreeID);
                return;
            }

            //enforce name length
            string sFinalName = dr["{#8368}"].ToString();
            if (sFinalName.Length > 255)
            {
                alErrors.Add("{#32746}" + dr["{#8368}"].ToString() + "{#32210}" + sFinalName);
                sFinalName = sFinalName.Substring(0, 255);
            }


            try
            {
                if (Vendor.Exists(Guid.Empty, dr["{#8368}"].ToString()))
                {
                    alErrors.Add("{#32918}" + dr["{#8368}"].ToString() + "{#32286}");
                    return;
                }

                Vendor ac = Vendor.NewItem();

                ac.VendorType = AsVendorType;
                ac.Name = sFinalName;

                Address dr1 = (Address)dr["{#29413}"];
                ac.MailToAddress.DeliveryAddress = dr1.DeliveryAddress;
                ac.MailToAddress.City = dr1.City;
                ac.MailToAddress.StateProv = dr1.StateProv;
                ac.MailToAddress.Country = dr1.Country;
                ac.MailToAddress.Postal = dr1.Postal;

                dr1 = (Address)dr["{#29436}"];
                ac.GoToAddress.DeliveryAddress = dr1.DeliveryAddress;
                ac.GoToAddress.City = dr1.City;
                ac.GoToAddress.StateProv = dr1.StateProv;
                ac.GoToAddress.Country = dr1.Country;
                ac.GoToAddress.Postal = dr1.Postal;

                ac.Contact = dr["{#29509}"].ToString();
                if (dr["{#29463}"].ToString() != "")
                    ac.Phone1 = dr["{#29463}"].ToString();
                if (dr["{#29474}"].ToString() != "")
                    ac.Phone2 = dr["{#29474}"].ToString();
                if (dr["{#29481}"].ToString() != "")
                    ac.Phone3 = dr["{#29481}"].ToString();
                if (dr["{#29498}"].ToString() != "")
                    ac.Email = dr["{#29498}"].ToString();
                if (dr["{#29539}"].ToString() != "")
                    ac.AccountNumber = dr["{#29539}"].ToString();
                ac.WebAddress = dr["{#29554}"].ToString();


                if (ac.IsSavable == false)
                {
                    alErrors.Add("{#32951}" + ac.Name + "{#32436}" + ac.GetBrokenRulesString());
                    return;
                }

                //Save vendor and then save the integration objects
                ac = (Vendor)ac.Save();

                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sFinalName;
                im.RootObjectID = ac.ID;
                im.RootObjectType = RootObjectTypes.Vendor;
                im.LastSync = DateTime.Now;
                im.ForeignID = PeachtreeID;
                PTI = (Integration)PTI.Save();

            }
            catch (Exception err)
            {
                // Only one InnerException level is unwrapped; a deeper cause shows just the first
                // inner message.
                Exception ex = err;
                if (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                }
                alErrors.Add("{#33044}" + sFinalName + "{#32624}" + ex.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
            }
        }

        public static void ImportPTRate(string PeachtreeID, RateTypes AsRateType, System.Guid MostLikelyRateUnitChargeDescriptionID, ArrayList alErrors)
        {
            //Import single service rate into Aya
            DataRow dr = dtItems.Rows.Find(PeachtreeID);
            // Creates a local Rate from a cached Peachtree item: name, price as Charge, cost,
            // description cut to 255 by Left, not a contract rate, and the unit description ID
            // passed in. The rate is saved through its Rates collection and then mapped to the
            // item as a Rate.
            if (dr == null)
            {
                alErrors.Add("{#33151}" + PeachtreeID);
                return;
            }

            //enforce name length
            string sFinalName = dr["{#8368}"].ToString();
            if (sFinalName.Length > 255)
            {
                alErrors.Add("{#33206}" + dr["{#8368}"].ToString() + "{#32210}" + sFinalName);
                sFinalName = sFinalName.Substring(0, 255);
            }

            try
            {
                if (Rate.Exists(Guid.Empty, dr["{#8368}"].ToString()))
                {
                    alErrors.Add("{#33370}" + dr["{#8368}"].ToString() + "{#32286}");
                    return;
                }

                // The new rate is added to a loaded Rates collection rather than created on its
                // own.
                Rates ars = Rates.GetItems(false);
                Rate ar = ars.Add();
                ar.RateType = AsRateType;
                ar.Name = sFinalName;
                // The price and cost columns always hold decimals in rows built by CacheItems, so
                // these unboxing casts succeed for them.
                ar.Charge = (decimal)dr["{#28815}"];
                ar.ContractRate = false;
                ar.Cost = (decimal)dr["{#28826}"];
                ar.Description = Left(255, dr["{#14228}"].ToString());
                ar.RateUnitChargeDescriptionID = MostLikelyRateUnitChargeDescriptionID;

                if (ar.IsSavable == false)
                {
                    alErrors.Add("{#33399}" + ar.Name + "{#32436}" + ar.GetBrokenRulesString());
                    return;
                }

                // The collection is saved, not the single rate; ar.ID is read afterwards for the
                // map.
                ars = (Rates)ars.Save();

                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sFinalName;
                im.RootObjectID = ar.ID;
                im.RootObjectType = RootObjectTypes.Rate;
                im.LastSync = DateTime.Now;
                im.ForeignID = PeachtreeID;

                PTI = (Integration)PTI.Save();

            }
            catch (Exception err)
            {
                Exception ex = err;
                if (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                }
                alErrors.Add("{#33488}" + sFinalName + "{#32624}" + ex.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
            }

        }

        /// <summary>
        /// Imports the Peachtree Part.
        /// </summary>
        /// <param name="PeachtreeID">The peachtree id.</param>
        public static void ImportPTPart(string PeachtreeID, ArrayList alErrors)
        {
            //Import single part into Aya
            DataRow dr = dtItems.Rows.Find(PeachtreeID);
            // Creates a local Part from a cached Peachtree item. The part's name comes from the
            // item description, which CacheItems fills from the name when blank, while the
            // duplicate check and PartNumber use the Peachtree ID. The wholesaler comes from
            // AyaVendorForPTItem and is Guid.Empty when the item's vendor is not mapped.
            if (dr == null)
            {
                alErrors.Add("{#33591}" + PeachtreeID);
                return;
            }

            //enforce name length
            string sFinalName = dr["{#14228}"].ToString();
            // Here the cut to 255 happens before the error entry, so the message shows the full
            // description and the part that was kept.
            if (sFinalName.Length > 255)
            {
                sFinalName = sFinalName.Substring(0, 255);
                alErrors.Add("{#33646}" + dr["{#14228}"].ToString() + "{#32210}" + sFinalName);
            }

            try
            {
                // Existence is checked on the Peachtree item ID, which becomes the part number,
                // not on the name.
                if (Part.Exists(Guid.Empty, dr["{#8363}"].ToString()))
                {
                    alErrors.Add("{#33830}" + dr["{#8363}"].ToString() + "{#32286}");
                    return;
                }

                Part ap = Part.NewItem();

                //needed because setting the name field reverts the number to the name content
                ap.PartNumber = dr["{#8363}"].ToString();  //ID Key

                ap.Name = sFinalName;

                // AyaVendorForPTItem needs the vendor cache as well as the item cache to be
                // filled.
                ap.WholesalerID = AyaVendorForPTItem(PeachtreeID);

                ap.Retail = (decimal)dr["{#28815}"];

                ap.Cost = (decimal)dr["{#28826}"];

                if (ap.IsSavable == false)
                {
                    alErrors.Add("{#33883}" + ap.Name + "{#32436}" + ap.GetBrokenRulesString());
                    return;
                }


                //Save part and then save the integration objects
                ap = (Part)ap.Save();

                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sFinalName;
                im.RootObjectID = ap.ID;
                im.RootObjectType = RootObjectTypes.Part;
                im.LastSync = DateTime.Now;
                im.ForeignID = PeachtreeID;
                PTI = (Integration)PTI.Save();
            }
            catch (Exception err)
            {
                Exception ex = err;
                if (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                }

                alErrors.Add("{#33972}" + sFinalName + "{#32624}" + ex.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
            }
        }

        /// <summary>
        /// Build an id for a new Peachtree record from a name that isn't already used in the table
        /// </summary>
        private static string MakeUniquePTID(string sName, DataTable dtExisting)
        {
            // Builds a new Peachtree ID from the regex matches of the upper-cased name. Matches
            // are appended one at a time and the loop stops once the text so far is not a key in
            // dtExisting, so the shortest free prefix wins. Past 20 characters the text is cut to
            // 20 and, if taken, the last two characters are replaced by 1 to 99. If every match is
            // used and the text is still taken, 1 to 99 is appended. When no candidate is free an
            // ApplicationException is thrown.
            string sID = "";
            Regex rxParts = new Regex("{#34075}", RegexOptions.IgnoreCase | RegexOptions.Multiline | RegexOptions.Compiled | RegexOptions.IgnorePatternWhitespace);
            bool bUnique = false;
            // With no matches at all sID stays empty and bUnique false, so the fallback below
            // tries 1, 2 and so on.
            MatchCollection mc = rxParts.Matches(sName.ToUpper());
            foreach (Match m in mc)
            {
                if (bUnique)
                    break;

                sID += m.Value;
                if (sID.Length > 20)
                {
                    // Example: a 20-character candidate that is taken becomes its first 18
                    // characters plus 1, then plus 2 and so on; suffixes 1 to 9 give 19 characters
                    // and 10 to 99 give 20.
                    sID = sID.Substring(0, 20);
                    bUnique = !dtExisting.Rows.Contains(sID);
                    if (bUnique)
                        break;

                    for (int x = 1; x < 100; x++)
                    {
                        sID = sID.Substring(0, 18) + x.ToString();
                        bUnique = !dtExisting.Rows.Contains(sID);
                        if (bUnique)
                            break;
                    }
                    if (!bUnique)
                        throw new ApplicationException("{#34082}" + sName + "{#34187}");
                }
                // Uniqueness is rechecked after each match, and the check at the top of the loop
                // then ends it.
                bUnique = !dtExisting.Rows.Contains(sID);
            }

            // Example: if the full text ABC is taken, ABC1 is tried, then ABC2, up to ABC99, and
            // the first free one is kept.
            if (!bUnique)
            {
                for (int x = 1; x < 100; x++)
                {
                    bUnique = !dtExisting.Rows.Contains(sID + x.ToString());
                    if (bUnique)
                    {
                        sID += x.ToString();
                        break;
                    }
                }
                if (!bUnique)
                    throw new ApplicationException("{#34082}" + sName + "{#34187}");
            }
            return sID;
        }

        /// <summary>
        /// Export an Aya client to Peachtree as a new customer
        /// </summary>
        public static void ImportAyaClient(Guid ClientID, ArrayList alErrors)
        {
            // Sends one local client to Peachtree as a new customer: it writes a customer XML
            // file, imports it with a field list matching the elements written, adds a minimal row
            // to the customer cache and maps the client to the new ID. A missing client is
            // reported in alErrors; failures after that are logged, clear ErrorFree and are
            // rethrown.
            if (!Client.Exists(ClientID, ""))
            {
                alErrors.Add("{#34216}" + ClientID.ToString() + "{#34350}");
                return;
            }

            Client c = Client.GetItem(ClientID);
            c.PopulateBothAddresses();

            //enforce name length
            string sName = c.Name;
            // The name is cut to 39 characters and the cut is reported; the cut name is used for
            // the new ID, the export and the map.
            if (sName.Length > 39)
            {
                sName = sName.Substring(0, 39);
                alErrors.Add("{#34353}" + c.Name + "{#34525}" + sName);
            }

            // MakeUniquePTID runs before the try block, so its exception reaches the caller
            // without the log entry below. PTClients must be filled for the uniqueness check.
            string sNewID = MakeUniquePTID(sName, PTClients);

            try
            {
                // The file is built element by element, and each value is cut by Left to a set
                // length (32, 255, 20, 64, 30, 2, 12 or 15) before it is written.
                XmlTextWriter oWriter = new XmlTextWriter(TempFilePath + "{#34572}", System.Text.Encoding.UTF8);
                oWriter.WriteStartElement("{#34609}");
                // The root carries constant comment, version and namespace attributes, the same
                // header the invoice and price files use.
                oWriter.WriteAttributeString("comment", "");
                oWriter.WriteAttributeString("FileVersion", "2.1");
                oWriter.WriteAttributeString("xmlns", "");

                oWriter.WriteStartElement("CUSTOMER_payee__DN");
                oWriter.WriteAttributeString("{#34960}", "{#34977}");

                oWriter.WriteStartElement("{#8363}");
                oWriter.WriteAttributeString("{#34960}", "{#35002}");
                oWriter.WriteString(sNewID);
                oWriter.WriteEndElement();

                oWriter.WriteElementString("{#1228}", sName);
                oWriter.WriteElementString("./CUSTOMER_payee/acctno", Left(32, c.AccountNumber));
                oWriter.WriteElementString("{#30394}", Left(255, c.WebAddress));
                oWriter.WriteElementString("{#29805}", Left(20, c.Contact));

                // Phone1 and Phone3 go into one group element as two entries told apart by their
                // key attribute; Phone2 is written separately to the element that CacheCustomers
                // reads into the fax column.
                oWriter.WriteStartElement("{#35015}");
                oWriter.WriteStartElement("{#35040}");
                oWriter.WriteAttributeString("key", "1");
                oWriter.WriteString(Left(20, c.Phone1));
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("{#35040}");
                oWriter.WriteAttributeString("key", "Tax Code 2");
                oWriter.WriteString(Left(20, c.Phone3));
                oWriter.WriteEndElement();
                oWriter.WriteEndElement();

                oWriter.WriteElementString("{#30319}", Left(20, c.Phone2));
                oWriter.WriteElementString("{#30338}", Left(64, c.Email));

                //Billing address
                bool bMailTo = false;
                // The bill-to block is written only when the mail-to street text is not empty, and
                // bMailTo then adds the matching field indices to the import list so the two stay
                // in step.
                if (c.MailToAddress.DeliveryAddress != "")
                {
                    oWriter.WriteStartElement("{#35070}");
                    bMailTo = true;
                    // The street text is split on newlines; only the first two lines are written,
                    // each trimmed at the end and cut to 30 characters.
                    string[] sLines = c.MailToAddress.DeliveryAddress.Replace("\n", "{#35097}").Split('\n');
                    if (sLines.Length > 0)
                        oWriter.WriteElementString("{#30117}", Left(30, sLines[0].TrimEnd()));
                    if (sLines.Length > 1)
                        oWriter.WriteElementString("{#30128}", Left(30, sLines[1].TrimEnd()));
                    oWriter.WriteElementString("{#30139}", Left(20, c.MailToAddress.City));
                    oWriter.WriteElementString("{#30148}", Left(2, c.MailToAddress.StateProv));
                    oWriter.WriteElementString("{#30174}", Left(12, c.MailToAddress.Postal));
                    oWriter.WriteElementString("{#30159}", Left(15, c.MailToAddress.Country));
                    oWriter.WriteEndElement();
                }

                //Shipping address
                bool bGoTo = false;
                // The ship-to fields are written only when that street text is present, and bGoTo
                // then adds their field indices to the import list.
                if (!String.IsNullOrEmpty(c.GoToAddress.DeliveryAddress))
                {
                    bGoTo = true;
                    string[] sLines = c.GoToAddress.DeliveryAddress.Replace("\n", "{#35097}").Split('\n');
                    if (sLines.Length > 0)
                        oWriter.WriteElementString("{#30117}", Left(30, sLines[0].TrimEnd()));
                    if (sLines.Length > 1)
                        oWriter.WriteElementString("{#30128}", Left(30, sLines[1].TrimEnd()));
                    oWriter.WriteElementString("{#30139}", Left(20, c.GoToAddress.City));
                    oWriter.WriteElementString("{#30148}", Left(2, c.GoToAddress.StateProv));
                    oWriter.WriteElementString("{#30174}", Left(12, c.GoToAddress.Postal));
                    oWriter.WriteElementString("{#30159}", Left(15, c.GoToAddress.Country));
                }
                // Close ends any elements still open and flushes the file before the importer
                // reads it.
                oWriter.Close();

                // ClearImportFieldList drops any earlier list; the unconditional indices cover the
                // fields always written, and the two flags add the address indices.
                PeachtreeAccounting.IImport2 ptim = (PeachtreeAccounting.IImport2)ptApp.app.CreateImporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjCustomerList);
                ptim.ClearImportFieldList();
                ptim.AddToImportFieldList(1);
                ptim.AddToImportFieldList(314);
                ptim.AddToImportFieldList(213);
                ptim.AddToImportFieldList(4);
                ptim.AddToImportFieldList(85);
                ptim.AddToImportFieldList(86);
                ptim.AddToImportFieldList(87);
                ptim.AddToImportFieldList(88);
                if (bMailTo)
                {
                    ptim.AddToImportFieldList(5);
                    ptim.AddToImportFieldList(6);
                    ptim.AddToImportFieldList(7);
                    ptim.AddToImportFieldList(8);
                    ptim.AddToImportFieldList(9);
                    ptim.AddToImportFieldList(10);
                }
                if (bGoTo)
                {
                    ptim.AddToImportFieldList(13);
                    ptim.AddToImportFieldList(14);
                    ptim.AddToImportFieldList(15);
                    ptim.AddToImportFieldList(16);
                    ptim.AddToImportFieldList(17);
                    ptim.AddToImportFieldList(18);
                }
                ptim.SetFilename(TempFilePath + "{#34572}");
                ptim.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptim.Import();

                //Add to the cache so it can be found without a refresh
                DataRow drRow = PTClients.NewRow();
                // The new customer goes into the cache with its ID and name and blank or minimum
                // values elsewhere, so later lookups by ID in this run find it without another
                // export, and MakeUniquePTID will not hand out the same ID again.
                drRow["{#8363}"] = sNewID;
                drRow["{#8368}"] = sName;
                drRow["{#29413}"] = new Address();
                drRow["{#29436}"] = new Address();
                drRow["{#29463}"] = "";
                drRow["{#29474}"] = "";
                drRow["{#29481}"] = "";
                drRow["{#29498}"] = "";
                drRow["{#29509}"] = "";
                drRow["{#29524}"] = DateTime.MinValue;
                drRow["{#28798}"] = DateTime.MinValue;
                drRow["{#29539}"] = "";
                PTClients.Rows.Add(drRow);

                // The map links the client to the new Peachtree ID, and PTI is saved at once.
                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sName;
                im.RootObjectID = c.ID;
                im.RootObjectType = RootObjectTypes.Client;
                im.LastSync = DateTime.Now;
                im.ForeignID = sNewID;
                PTI = (Integration)PTI.Save();
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#35100}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        /// <summary>
        /// Export an Aya vendor to Peachtree as a new vendor
        /// </summary>
        public static void ImportAyaVendor(Guid VendorID, ArrayList alErrors)
        {
            // Same flow as ImportAyaClient for a vendor: the remit-to block comes from
            // MailToAddress and the physical address from GoToAddress, with the vendor list's own
            // field indices.
            if (!Vendor.Exists(VendorID, ""))
            {
                alErrors.Add("{#35179}" + VendorID.ToString() + "{#34350}");
                return;
            }

            Vendor v = Vendor.GetItem(VendorID);

            //enforce name length
            string sName = v.Name;
            if (sName.Length > 39)
            {
                sName = sName.Substring(0, 39);
                alErrors.Add("{#35313}" + v.Name + "{#34525}" + sName);
            }

            // Uniqueness is checked only against PTVendors, which must be filled.
            string sNewID = MakeUniquePTID(sName, PTVendors);

            try
            {
                XmlTextWriter oWriter = new XmlTextWriter(TempFilePath + "{#35485}", System.Text.Encoding.UTF8);
                oWriter.WriteStartElement("{#35518}");
                oWriter.WriteAttributeString("comment", "");
                oWriter.WriteAttributeString("FileVersion", "2.1");
                oWriter.WriteAttributeString("xmlns", "");

                oWriter.WriteStartElement("VENDOR_payee__DN");
                oWriter.WriteAttributeString("{#34960}", "{#35541}");

                oWriter.WriteStartElement("{#8363}");
                oWriter.WriteAttributeString("{#34960}", "{#35002}");
                oWriter.WriteString(sNewID);
                oWriter.WriteEndElement();

                oWriter.WriteElementString("{#1228}", sName);
                oWriter.WriteElementString("{#30394}", Left(255, v.WebAddress));
                oWriter.WriteElementString("./VENDOR_payee/acctno", Left(32, v.AccountNumber));
                oWriter.WriteElementString("{#29805}", Left(20, v.Contact));

                oWriter.WriteStartElement("{#35015}");
                oWriter.WriteStartElement("{#35040}");
                oWriter.WriteAttributeString("key", "1");
                oWriter.WriteString(Left(20, v.Phone1));
                oWriter.WriteEndElement();
                oWriter.WriteStartElement("{#35040}");
                oWriter.WriteAttributeString("key", "Tax Code 2");
                oWriter.WriteString(Left(20, v.Phone3));
                oWriter.WriteEndElement();
                oWriter.WriteEndElement();

                oWriter.WriteElementString("{#30319}", Left(20, v.Phone2));
                oWriter.WriteElementString("{#30338}", Left(64, v.Email));

                //Remit to address
                bool bMailTo = false;
                if (v.MailToAddress.DeliveryAddress != "")
                {
                    oWriter.WriteStartElement("{#35562}");
                    bMailTo = true;
                    string[] sLines = v.MailToAddress.DeliveryAddress.Replace("\n", "{#35097}").Split('\n');
                    if (sLines.Length > 0)
                        oWriter.WriteElementString("{#30117}", Left(30, sLines[0].TrimEnd()));
                    if (sLines.Length > 1)
                        oWriter.WriteElementString("{#30128}", Left(30, sLines[1].TrimEnd()));
                    oWriter.WriteElementString("{#30139}", Left(20, v.MailToAddress.City));
                    oWriter.WriteElementString("{#30148}", Left(2, v.MailToAddress.StateProv));
                    oWriter.WriteElementString("{#30174}", Left(12, v.MailToAddress.Postal));
                    oWriter.WriteElementString("{#30159}", Left(15, v.MailToAddress.Country));
                    oWriter.WriteEndElement();
                }

                //Physical address
                bool bGoTo = false;
                if (!String.IsNullOrEmpty(v.GoToAddress.DeliveryAddress))
                {
                    bGoTo = true;
                    string[] sLines = v.GoToAddress.DeliveryAddress.Replace("\n", "{#35097}").Split('\n');
                    if (sLines.Length > 0)
                        oWriter.WriteElementString("{#30117}", Left(30, sLines[0].TrimEnd()));
                    if (sLines.Length > 1)
                        oWriter.WriteElementString("{#30128}", Left(30, sLines[1].TrimEnd()));
                    oWriter.WriteElementString("{#30139}", Left(20, v.GoToAddress.City));
                    oWriter.WriteElementString("{#30148}", Left(2, v.GoToAddress.StateProv));
                    oWriter.WriteElementString("{#30174}", Left(12, v.GoToAddress.Postal));
                    oWriter.WriteElementString("{#30159}", Left(15, v.GoToAddress.Country));
                }
                oWriter.Close();

                // The vendor field indices differ from the customer ones; each optional group is
                // added only when its block was written.
                PeachtreeAccounting.IImport2 ptim = (PeachtreeAccounting.IImport2)ptApp.app.CreateImporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjVendorList);
                ptim.ClearImportFieldList();
                ptim.AddToImportFieldList(1);
                ptim.AddToImportFieldList(124);
                ptim.AddToImportFieldList(17);
                ptim.AddToImportFieldList(3);
                ptim.AddToImportFieldList(12);
                ptim.AddToImportFieldList(13);
                ptim.AddToImportFieldList(14);
                ptim.AddToImportFieldList(123);
                if (bMailTo)
                {
                    ptim.AddToImportFieldList(134);
                    ptim.AddToImportFieldList(135);
                    ptim.AddToImportFieldList(136);
                    ptim.AddToImportFieldList(137);
                    ptim.AddToImportFieldList(138);
                    ptim.AddToImportFieldList(139);
                }
                if (bGoTo)
                {
                    ptim.AddToImportFieldList(4);
                    ptim.AddToImportFieldList(5);
                    ptim.AddToImportFieldList(6);
                    ptim.AddToImportFieldList(7);
                    ptim.AddToImportFieldList(8);
                    ptim.AddToImportFieldList(9);
                }
                ptim.SetFilename(TempFilePath + "{#35485}");
                ptim.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptim.Import();

                //Add to the cache so it can be found without a refresh
                DataRow drRow = PTVendors.NewRow();
                // Minimal cache row, as for customers, so the vendor can be found by ID without a
                // new export.
                drRow["{#8363}"] = sNewID;
                drRow["{#8368}"] = sName;
                drRow["{#29413}"] = new Address();
                drRow["{#29436}"] = new Address();
                drRow["{#29463}"] = "";
                drRow["{#29474}"] = "";
                drRow["{#29481}"] = "";
                drRow["{#29498}"] = "";
                drRow["{#29509}"] = "";
                drRow["{#29524}"] = DateTime.MinValue;
                drRow["{#28798}"] = DateTime.MinValue;
                drRow["{#29539}"] = "";
                PTVendors.Rows.Add(drRow);

                IntegrationMap im = PTI.Maps.Add(PTI);
                im.Name = sName;
                im.RootObjectID = v.ID;
                im.RootObjectType = RootObjectTypes.Vendor;
                im.LastSync = DateTime.Now;
                im.ForeignID = sNewID;
                PTI = (Integration)PTI.Save();
            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#35591}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        /// <summary>
        /// Returns at most A leading characters of B; null or empty B gives an empty string, and B
        /// no longer than A is returned unchanged. Example: Left(2, ABCD) gives AB.
        /// </summary>
        private static string Left(int A, string B)
        {
            if ((B == null) || B == "")
                return "";
            int iBLength = B.Length;
            if (iBLength <= A)
                return B;
            else
                return B.Substring(0, (int)A);
        }
        #endregion //LOW LEVEL IMPORTING

        #region MID LEVEL EXPORTING


        #region Scanlinks

        /// <summary>
        /// Checks whether a workorder can be invoiced: the client, every labor and travel rate and
        /// every part must be mapped, part prices must equal the Peachtree price unless their line
        /// ID is in PriceOverrides, and any billed outside service, loan or expense needs its
        /// charge-as item in PTItems. Each problem is added to MisMatches and the result is false;
        /// an empty rate ID throws instead. PTI, PDat, PTItems and the local pick lists must be
        /// filled.
        /// </summary>
        public static bool ScanLinksOK(Guid WorkorderID, ArrayList MisMatches, ArrayList PriceOverrides)
        {
            bool bScanLinksOk = true;
            bool AnythingToExport = false;


            Workorder aw = Workorder.GetItem(WorkorderID);

            //Check the Client FIRST
            if (!PTI.Maps.Contains(aw.ClientID))
            {
                bScanLinksOk = false;
                // The client's display name comes from AyaClientList, so the local client list
                // must be loaded.
                AddToSLMisMatches(AyaClientList[aw.ClientID].Name, aw.ClientID, RootObjectTypes.Client, MisMatchReason.NotLinkedToPT, MisMatches);
            }

            foreach (WorkorderItem wi in aw.WorkorderItems)
            {
                //Check for un-imported service rate
                foreach (WorkorderItemLabor wil in wi.Labors)
                {
                    // Any labor line, even one with zero quantity, counts as something to export.
                    AnythingToExport = true;

                    if (wil.ServiceRateID == Guid.Empty)
                    {
                        // A labor line without a rate cannot be mapped at all, so it aborts the
                        // check with an exception naming the service number.
                        throw new ApplicationException("{#35670}" + aw.WorkorderService.ServiceNumber.ToString() + "{#35705}");
                    }
                    if (!PTI.Maps.Contains(wil.ServiceRateID))
                    {
                        bScanLinksOk = false;
                        RatePickList.RatePickListInfo rtItem = AyaRateList[wil.ServiceRateID];
                        AddToSLMisMatches(rtItem.Name, wil.ServiceRateID, RootObjectTypes.Rate, MisMatchReason.NotLinkedToPT, MisMatches);
                    }
                }

                //Check for un-imported travel rate
                foreach (WorkorderItemTravel wit in wi.Travels)
                {
                    AnythingToExport = true;

                    if (wit.TravelRateID == Guid.Empty)
                    {
                        throw new ApplicationException("{#35670}" + aw.WorkorderService.ServiceNumber.ToString() + "{#35959}");
                    }
                    if (!PTI.Maps.Contains(wit.TravelRateID))
                    {
                        bScanLinksOk = false;
                        AddToSLMisMatches(AyaRateList[wit.TravelRateID].Name, wit.TravelRateID, RootObjectTypes.Rate, MisMatchReason.NotLinkedToPT, MisMatches);
                    }
                }

                foreach (WorkorderItemPart wip in wi.Parts)
                {
                    AnythingToExport = true;

                    // A part fails when it has no map or when its mapped Peachtree ID is not in
                    // PTItems; || skips the map indexer when there is no map.
                    if (!PTI.Maps.Contains(wip.PartID) || PTItems.Rows.Find(PTI.Maps[wip.PartID].ForeignID) == null)
                    {
                        bScanLinksOk = false;
                        PartPickList.PartPickListInfo ppl = AyaPartList[wip.PartID];
                        AddToSLMisMatches(ppl.DisplayName(GlobalSettings.DefaultPartDisplayFormat), wip.PartID, RootObjectTypes.Part, MisMatchReason.NotLinkedToPT, MisMatches);
                        // Without a Peachtree item there is no price to compare, so the price
                        // check is skipped for this line.
                        continue; //price can't be checked
                    }

                    //flag any prices that are different from Peachtree's
                    if (PriceOverrides.Contains(wip.ID))
                        continue; //dont do this if the price has been overriden, that's the point!
                    // Lines listed in PriceOverrides were passed over just above, so only the
                    // others reach this lookup of the cached Peachtree price.
                    decimal PTPrice = (decimal)PTItems.Rows.Find(PTI.Maps[wip.PartID].ForeignID)["{#28815}"];
                    string sDiscount = "";

                    // The local price is the unit price rounded to cents, less the discount
                    // rounded to cents, the same formula Invoice uses. Example: price 19.999 and
                    // discount 0.1 give 20.00 minus 2.00, so 18.00, which must equal the cached
                    // Peachtree price exactly.
                    decimal AyaPrice = decimal.Round(wip.Price, 2, MidpointRounding.AwayFromZero);
                    AyaPrice = decimal.Subtract(AyaPrice, decimal.Round(AyaPrice * wip.Discount, 2, MidpointRounding.AwayFromZero));

                    if (wip.Discount != 0)
                    {
                        // The discount text is added to the display name only when a discount
                        // applies.
                        sDiscount = "{#36215}" + wip.Price.ToString("c") + "{#36232}" + wip.Discount.ToString("p") + "{#36286}";
                    }


                    if (AyaPrice != PTPrice)
                    {
                        bScanLinksOk = false;
                        // A price entry carries both prices, the workorder part line ID and the
                        // Peachtree item ID, so a caller can either change the Peachtree price
                        // with ChangePTItemPrice or add the line to PriceOverrides.
                        AddToSLMisMatches("{#11964}" + aw.WorkorderService.ServiceNumber.ToString() + sDiscount + "{#36295}" + AyaPartList[wip.PartID].DisplayName(GlobalSettings.DefaultPartDisplayFormat), wip.PartID, RootObjectTypes.Part, MisMatchReason.PriceDifferent, MisMatches, PTPrice, AyaPrice, wip.ID, PTI.Maps[wip.PartID].ForeignID);
                    }
                }

                //Outside service
                if (wi.HasOutsideService)
                {
                    // Outside service counts only when the repair or shipping price is not zero,
                    // the same test Invoice uses before billing it.
                    if (((wi.OutsideService.RepairPrice != 0) || (wi.OutsideService.ShippingPrice != 0)))
                    {
                        AnythingToExport = true;

                        if ((PDat.OutsideServiceChargeAs == null || PDat.OutsideServiceChargeAs == "") || PTItems.Rows.Contains(PDat.OutsideServiceChargeAs) == false)
                        {
                            bScanLinksOk = false;
                            AddToSLMisMatches("{#25953}", Guid.Empty, RootObjectTypes.WorkorderItemOutsideService, MisMatchReason.NotLinkedToPT, MisMatches);
                        }
                    }
                }


                if (wi.HasLoans)
                {
                    foreach (WorkorderItemLoan wil in wi.Loans)
                    {
                        if (wil.Charges != 0)
                        {
                            AnythingToExport = true;
                            if (PDat.WorkorderItemLoanChargeAs == null || PDat.WorkorderItemLoanChargeAs == "" || PTItems.Rows.Contains(PDat.WorkorderItemLoanChargeAs) == false)
                            {
                                bScanLinksOk = false;
                                AddToSLMisMatches("{#36310}", Guid.Empty, RootObjectTypes.WorkorderItemLoan, MisMatchReason.NotLinkedToPT, MisMatches);
                                // One entry per item is enough; AddToSLMisMatches would also drop
                                // repeats, since these entries all share Guid.Empty and the same
                                // type.
                                break;
                            }
                        }
                    }
                }

                if (wi.HasExpenses)
                {
                    foreach (WorkorderItemMiscExpense wim in wi.Expenses)
                    {
                        // Only expenses charged to the client count, matching what Invoice bills.
                        if (wim.ChargeToClient == true)
                        {
                            AnythingToExport = true;
                            if (PDat.MiscExpenseChargeAs == null || PDat.MiscExpenseChargeAs == "" || PTItems.Rows.Contains(PDat.MiscExpenseChargeAs) == false)
                            {
                                bScanLinksOk = false;
                                AddToSLMisMatches("{#36349}", Guid.Empty, RootObjectTypes.WorkorderItemMiscExpense, MisMatchReason.NotLinkedToPT, MisMatches);
                                break;
                            }
                        }
                    }
                }

            }

            // A workorder with no problems but no billable lines fails with a single
            // NothingToInvoice entry.
            if (bScanLinksOk && !AnythingToExport)
            {
                bScanLinksOk = false;
                AddToSLMisMatches("{#11964}" + aw.WorkorderService.ServiceNumber.ToString() + "{#36394}", Guid.Empty, RootObjectTypes.Nothing, MisMatchReason.NothingToInvoice, MisMatches);
            }

            return bScanLinksOk;
        }

        /// <summary>
        /// Shortcut for entries without prices: zero prices, an empty line ID and an empty
        /// Peachtree ID.
        /// </summary>
        private static void AddToSLMisMatches(string sName
            , Guid RootObjectID
            , RootObjectTypes ObjectType
            , MisMatchReason Reason
            , ArrayList MisMatches
            )
        {
            AddToSLMisMatches(sName, RootObjectID, ObjectType, Reason, MisMatches, 0, 0, Guid.Empty, "");
        }

        /// <summary>
        /// Adds one MisMatch unless it is a NotLinkedToPT entry already listed for the same object
        /// ID and type. Example: one unmapped part used on three lines gives one entry, while three
        /// lines with price differences give three entries.
        /// </summary>
        private static void AddToSLMisMatches(string sName
            , Guid RootObjectID
            , RootObjectTypes ObjectType
            , MisMatchReason Reason
            , ArrayList MisMatches
            , decimal PTPrice
            , decimal AyaPrice
            , Guid WorkorderItemPartID
            , string PTListID
            )
        {
            //See if matching entry already in SLMisMatches
            bool bfound = false;

            if (Reason == MisMatchReason.NotLinkedToPT)
            {
                foreach (object s in MisMatches)
                {
                    MisMatch s1 = (MisMatch)s;
                    if (s1.RootObjectID == RootObjectID)
                    {
                        if (s1.ObjectType == ObjectType)
                        {
                            bfound = true;
                            break;
                        }
                    }
                }
            }

            if (!bfound)
            {
                MisMatch mm = new MisMatch();
                mm.mName = sName;
                mm.mRootObjectID = RootObjectID;
                mm.mObjectType = ObjectType;
                mm.mReason = Reason;
                mm.mAyaPrice = AyaPrice;
                mm.mPTPrice = PTPrice;
                mm.mWorkorderItemPartID = WorkorderItemPartID;
                mm.mPTListID = PTListID;
                MisMatches.Add(mm);
            }
        }

        #endregion

        /// <summary>
        /// Exports the workorders to Peachtree Accounting as a single sales invoice
        /// </summary>
        /// <param name="alWorkorders">The workorders.</param>
        /// <param name="alErrors">The errors.</param>
        public static void Invoice(ArrayList alWorkorders, ArrayList alErrors)
        {
            // An empty list returns before anything is written, leaving invoiceGenerated as it was
            // and no workorder changed.
            if (alWorkorders.Count == 0)
            {
                return;
            }

            // Builds one sales invoice for every workorder in the list. The header comes from the
            // first workorder; each workorder adds a heading line, part, labor, travel, expense,
            // loan and outside-service lines and template notes; then terms and tax are worked out
            // and everything is written to _InvoiceData.xml and imported into the sales journal.
            // Every line looks its item up in the maps and PTItems, which ScanLinksOK checks.
            // Problems go into alErrors.
            StringBuilder sbMemoField = new StringBuilder();

            if (PDat.SetMemoField)
            {
                // The memo opens with constant text and the name of the current thread's
                // principal, then text chosen by whether there are one or several workorders; each
                // workorder number is appended in the loop below.
                sbMemoField.Append("{#36493}" + System.Threading.Thread.CurrentPrincipal.Identity.Name);
                if (alWorkorders.Count > 1)
                    sbMemoField.Append("{#36520}");
                else
                    sbMemoField.Append("{#36547}");
            }

            //template notes gathered from the workorders
            StringBuilder sbNotes = new StringBuilder();

            //invoice lines
            DataTable dtInvoiceList = new DataTable("{#36572}");
            // Invoice lines held before writing: item ID (empty for text lines), description,
            // quantity, unit price, amount and serial.
            DataColumn dcItem = dtInvoiceList.Columns.Add("{#8363}", typeof(String));
            dtInvoiceList.Columns.Add("{#5319}", typeof(String));
            DataColumn dcQuantity = dtInvoiceList.Columns.Add("{#5015}", typeof(decimal));
            DataColumn dcPrice = dtInvoiceList.Columns.Add("{#28815}", typeof(decimal));
            DataColumn dcAmount = dtInvoiceList.Columns.Add("{#36597}", typeof(decimal));
            DataColumn dcSerial = dtInvoiceList.Columns.Add("{#36610}", typeof(String));

            string sTempMRQ = "";
            Workorder aw = null;
            XmlTextWriter oWriter = null;
            try
            {
                // The writer is declared outside the try block so the finally block can close it
                // after an error or the early return.
                oWriter = new XmlTextWriter(TempFilePath + "_InvoiceData.xml", System.Text.Encoding.UTF8);

                oWriter.WriteStartElement("PqRqDataFile");
                oWriter.WriteAttributeString("comment", "");
                oWriter.WriteAttributeString("FileVersion", "2.1");
                oWriter.WriteAttributeString("xmlns", "");

                oWriter.WriteStartElement("Receivables");
                // The receivables element is typed as a sales invoice through its attribute.
                oWriter.WriteAttributeString("{#34960}", "SalesInvoice");

                //Get information from first workorder for invoice header
                aw = Workorder.GetItem((Guid)alWorkorders[0]);

                //customer
                oWriter.WriteStartElement("CustomerID");
                oWriter.WriteAttributeString("{#34960}", "No");
                // The customer is the client of the first workorder, and all workorders in the
                // list go on this one customer's invoice.
                oWriter.WriteString(PTI.Maps[aw.ClientID].ForeignID);
                oWriter.WriteEndElement();

                //write WORKORDER number in the exported invoice
                sTempMRQ = "WO-" + aw.WorkorderService.ServiceNumber;
                // The invoice number is WO- plus the first workorder's service number, for example
                // WO-1042; the finally block stores this value on every invoiced workorder.
                oWriter.WriteElementString("sostinvoicenums", sTempMRQ);

                //Date Invoiced
                oWriter.WriteStartElement("InvoiceDate");
                oWriter.WriteAttributeString("{#34960}", "No");
                // Today's date in yyyyMMdd form.
                oWriter.WriteString(DateTime.Now.ToString("yyyyMMdd"));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("GLAcctToDebitID");
                oWriter.WriteAttributeString("{#34960}", "No");
                oWriter.WriteString(DefaultARAccount);
                oWriter.WriteEndElement();


                string sRefNum = "";
                // Each workorder is reloaded; after the loop aw holds the last one, and the terms
                // and tax lookups below use its client.
                foreach (object o in alWorkorders)
                {
                    aw = Workorder.GetItem((Guid)o);
                    // Non-empty customer references are collected with commas; the trailing comma
                    // is trimmed and the text cut to 20 characters before it is written.
                    if (!String.IsNullOrEmpty(aw.CustomerReferenceNumber))
                    {
                        sRefNum = sRefNum + aw.CustomerReferenceNumber + ",";
                    }

                    string wkort = aw.WorkorderService.ServiceNumber.ToString();

                    // A text-only line with the service number heads this workorder's lines.
                    InvoiceAddTextLine(dtInvoiceList, "{#36907}" + wkort);

                    if (PDat.SetMemoField)
                    {
                        sbMemoField.Append(wkort + ",");
                    }


                    // Each token is replaced only when present; project, client and status names
                    // are fetched only then, and an empty ID replaces its token with nothing.
                    if (PDat.HasInvoiceHeaderTemplate)
                    {
                        string newTemplate = PDat.InvoiceHeaderTemplate;

                        if (newTemplate.IndexOf("{#2599}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2599}", aw.WorkorderService.ServiceNumber.ToString());
                        }
                        if (newTemplate.IndexOf("{#2516}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2516}", aw.CustomerContactName);
                        }
                        if (newTemplate.IndexOf("{#2535}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2535}", aw.CustomerReferenceNumber);
                        }
                        if (newTemplate.IndexOf("{#2550}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2550}", aw.InternalReferenceNumber);
                        }
                        if (newTemplate.IndexOf("{#2569}") != -1)
                        {
                            if (aw.ProjectID == Guid.Empty)
                            {
                                newTemplate = newTemplate.Replace("{#2569}", "");
                            }
                            else
                            {
                                newTemplate = newTemplate.Replace("{#2569}", NameFetcher.GetItem("{#36918}", "{#11770}", aw.ProjectID).RecordName);
                            }
                        }
                        if (newTemplate.IndexOf("{#2582}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2582}", NameFetcher.GetItem("{#36935}", "{#11770}", aw.ClientID).RecordName);
                        }
                        if (newTemplate.IndexOf("{#2610}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2610}", aw.WorkorderService.ServiceDate.ToString());
                        }
                        if (newTemplate.IndexOf("{#2631}") != -1)
                        {
                            if (aw.WorkorderService.WorkorderStatusID == Guid.Empty)
                            {
                                newTemplate = newTemplate.Replace("{#2631}", "");
                            }
                            else
                            {
                                newTemplate = newTemplate.Replace("{#2631}", NameFetcher.GetItem("{#11737}", "{#11770}", aw.WorkorderService.WorkorderStatusID).RecordName);
                            }
                        }
                        if (newTemplate.IndexOf("{#2644}") != -1)
                        {
                            newTemplate = newTemplate.Replace("{#2644}", aw.Summary);
                        }

                        // The finished header goes into the notes; InvoiceAddMemo skips it when
                        // empty.
                        InvoiceAddMemo(sbNotes, newTemplate);
                    }


                    //Parts
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        foreach (WorkorderItemPart wip in wi.Parts)
                        {
                            //Unit price less the discount
                            decimal dWIPBaseLinePriceWithDecimal = decimal.Round((decimal)(1) * wip.Price, 2, MidpointRounding.AwayFromZero);
                            // Same rounding as ScanLinksOK, so the billed price is the one that
                            // was checked against Peachtree.
                            dWIPBaseLinePriceWithDecimal = decimal.Subtract(dWIPBaseLinePriceWithDecimal, decimal.Round(dWIPBaseLinePriceWithDecimal * wip.Discount, 2, MidpointRounding.AwayFromZero));
                            string PartSerialNumber = "";

                            // A part serial takes priority; otherwise a description shorter than
                            // 31 characters is used as the serial, so 30 characters still qualify
                            // and 31 do not.
                            if (wip.PartSerialID != Guid.Empty)
                            {
                                PartSerialNumber = PartSerial.GetSerialNumberFromPartSerialID(wip.PartSerialID);
                            }
                            else
                            {
                                if (!string.IsNullOrEmpty(wip.Description))
                                {
                                    if (wip.Description.Length < 31)
                                    {
                                        PartSerialNumber = wip.Description;
                                    }
                                }
                            }
                            // The line uses the part's mapped Peachtree ID, and InvoiceAddLine
                            // then needs that ID in PTItems for the description.
                            InvoiceAddLine(dtInvoiceList, PTI.Maps[wip.PartID].ForeignID, wip.Quantity, dWIPBaseLinePriceWithDecimal, PartSerialNumber);
                            if (PartSerialNumber != "")
                            {
                                InvoiceAddTextLine(dtInvoiceList, "{#36950}" + PartSerialNumber);
                            }

                            // The description gets its own text line unless it was already used as
                            // the serial.
                            if (wip.Description != "")
                            {
                                if (PartSerialNumber != wip.Description)
                                {
                                    InvoiceAddTextLine(dtInvoiceList, wip.Description);
                                }
                            }
                        }

                    }

                    //Labor
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        foreach (WorkorderItemLabor wil in wi.Labors)
                        {
                            // Labor drawn from a service bank is listed at price 0 with its real
                            // quantity, so it shows on the invoice without being charged.
                            if (wil.ServiceBankID != Guid.Empty)
                            {
                                //banked time is not charged again
                                InvoiceAddLine(dtInvoiceList, PTI.Maps[wil.ServiceRateID].ForeignID, wil.ServiceRateQuantity, 0);
                            }
                            else
                            {
                                // Labor and travel are priced at the local rate's Charge from
                                // AyaRateList, not at the Peachtree item price.
                                InvoiceAddLine(dtInvoiceList, PTI.Maps[wil.ServiceRateID].ForeignID, wil.ServiceRateQuantity, AyaRateList[wil.ServiceRateID].Charge);
                            }
                        }
                    }

                    //Travel
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        foreach (WorkorderItemTravel wit in wi.Travels)
                        {
                            InvoiceAddLine(dtInvoiceList, PTI.Maps[wit.TravelRateID].ForeignID, wit.TravelRateQuantity, AyaRateList[wit.TravelRateID].Charge);
                        }
                    }

                    //Misc Expenses
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        foreach (WorkorderItemMiscExpense wim in wi.Expenses)
                        {
                            //Exclude expenses not to be charged to the client
                            if (wim.ChargeToClient == true)
                            {
                                // Each charged expense becomes one line of quantity 1 on the misc
                                // expense charge-as item, priced at ChargeAmount.
                                InvoiceAddLine(dtInvoiceList, PDat.MiscExpenseChargeAs, 1, wim.ChargeAmount);
                            }
                        }
                    }

                    //Loan Items
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        // Only loans with nonzero charges are billed, matching ScanLinksOK, which
                        // only flags the loan charge-as setting when some charge is nonzero.
                        foreach (WorkorderItemLoan wil in wi.Loans)
                        {
                            if (wil.Charges != 0)
                                InvoiceAddLine(dtInvoiceList, PDat.WorkorderItemLoanChargeAs, 1, wil.Charges);
                        }
                    }

                    //Outside Services
                    foreach (WorkorderItem wi in aw.WorkorderItems)
                    {
                        if (wi.HasOutsideService == true)
                        {
                            if ((wi.OutsideService.ShippingPrice != 0) || (wi.OutsideService.RepairPrice != 0))
                            {
                                // Shipping and repair are billed together as one line on the
                                // outside-service charge-as item.
                                InvoiceAddLine(dtInvoiceList, PDat.OutsideServiceChargeAs, 1, wi.OutsideService.ShippingPrice + wi.OutsideService.RepairPrice);
                            }
                        }
                    }

                    // All the item templates below are expanded only when
                    // PDat.HasAnyInvoiceFooterTemplateFields is true, and then once per workorder
                    // item.
                    if (PDat.HasAnyInvoiceFooterTemplateFields)
                    {
                        foreach (WorkorderItem wi in aw.WorkorderItems)
                        {
                            // The footer template gets the item's summary, tech notes, type name,
                            // request date and status name wherever their tokens appear.
                            if (PDat.InvoiceFooterTemplate != "")
                            {
                                string sfooter = PDat.InvoiceFooterTemplate;

                                if (sfooter.IndexOf("{#2657}") != -1)
                                {
                                    sfooter = sfooter.Replace("{#2657}", wi.Summary);
                                }
                                if (sfooter.IndexOf("{#2686}") != -1)
                                {
                                    sfooter = sfooter.Replace("{#2686}", wi.TechNotes);
                                }
                                if (sfooter.IndexOf("{#2727}") != -1)
                                {
                                    if (wi.TypeID == Guid.Empty)
                                    {
                                        sfooter = sfooter.Replace("{#2727}", "");
                                    }
                                    else
                                    {
                                        sfooter = sfooter.Replace("{#2727}", NameFetcher.GetItem("{#36959}", "{#11770}", wi.TypeID).RecordName);
                                    }
                                }
                                if (sfooter.IndexOf("{#2750}") != -1)
                                {
                                    sfooter = sfooter.Replace("{#2750}", wi.RequestDate.ToString());
                                }
                                if (sfooter.IndexOf("{#2789}") != -1)
                                {
                                    if (wi.WorkorderStatusID == Guid.Empty)
                                    {
                                        sfooter = sfooter.Replace("{#2789}", "");
                                    }
                                    else
                                    {
                                        sfooter = sfooter.Replace("{#2789}", NameFetcher.GetItem("{#11737}", "{#11770}", wi.WorkorderStatusID).RecordName);
                                    }
                                }

                                InvoiceAddMemo(sbNotes, sfooter);
                            }
                            // The unit template is used only for items with a unit; its values
                            // come from the first entry of a one-unit pick list, and the meter
                            // token becomes empty for an unmetered unit.
                            if (PDat.InvoiceUnitTemplate != "")
                            {
                                if (wi.UnitID != Guid.Empty)
                                {
                                    string sExpandUnitInfo = PDat.InvoiceUnitTemplate;
                                    UnitPickList uup = UnitPickList.GetListOfOneSpecificUnit(wi.UnitID);

                                    if (sExpandUnitInfo.IndexOf("{#2816}") != -1)
                                    {
                                        sExpandUnitInfo = sExpandUnitInfo.Replace("{#2816}", uup[0].UnitName());
                                    }
                                    if (sExpandUnitInfo.IndexOf("{#2839}") != -1)
                                    {
                                        sExpandUnitInfo = sExpandUnitInfo.Replace("{#2839}", uup[0].Serial);
                                    }
                                    if (sExpandUnitInfo.IndexOf("{#2858}") != -1)
                                    {
                                        if (!uup[0].Metered)
                                        {
                                            sExpandUnitInfo = sExpandUnitInfo.Replace("{#2858}", "");
                                        }
                                        else
                                        {
                                            sExpandUnitInfo = sExpandUnitInfo.Replace("{#2858}", Unit.LastMeterReading(uup[0].ID).ToString());
                                        }
                                    }
                                    if (sExpandUnitInfo.IndexOf("{#2883}") != -1)
                                    {
                                        sExpandUnitInfo = sExpandUnitInfo.Replace("{#2883}", uup[0].VendorName);
                                    }
                                    if (sExpandUnitInfo.IndexOf("{#2906}") != -1)
                                    {
                                        sExpandUnitInfo = sExpandUnitInfo.Replace("{#2906}", uup[0].ModelName);
                                    }
                                    if (sExpandUnitInfo.IndexOf("{#2941}") != -1)
                                    {
                                        sExpandUnitInfo = sExpandUnitInfo.Replace("{#2941}", uup[0].ModelNumber);
                                    }

                                    InvoiceAddMemo(sbNotes, sExpandUnitInfo);
                                }
                            }
                            // The labor template is expanded once per labor line on the item.
                            if (PDat.InvoiceServiceTemplate != "")
                            {
                                if (wi.HasLabor == true)
                                {
                                    foreach (WorkorderItemLabor wil in wi.Labors)
                                    {
                                        string sLaborTemplate = PDat.InvoiceServiceTemplate;

                                        if (sLaborTemplate.IndexOf("{#2980}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#2980}", wil.ServiceStartDate.ToString());
                                        }
                                        if (sLaborTemplate.IndexOf("{#3011}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3011}", wil.ServiceStopDate.ToString());
                                        }
                                        if (sLaborTemplate.IndexOf("{#3040}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3040}", wil.ServiceRateQuantity.ToString());
                                        }
                                        if (sLaborTemplate.IndexOf("{#3148}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3148}", wil.NoChargeQuantity.ToString());
                                        }
                                        if (sLaborTemplate.IndexOf("{#3077}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3077}", AyaRateList[wil.ServiceRateID].Name);
                                        }
                                        if (sLaborTemplate.IndexOf("{#3100}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3100}", UserPickList.GetNameOfOneSpecificUser(wil.UserID));
                                        }
                                        if (sLaborTemplate.IndexOf("{#3129}") != -1)
                                        {
                                            sLaborTemplate = sLaborTemplate.Replace("{#3129}", wil.ServiceDetails);
                                        }

                                        InvoiceAddMemo(sbNotes, sLaborTemplate);
                                    }
                                }
                            }
                            // The travel template is expanded once per travel line, including its
                            // distance.
                            if (PDat.InvoiceTravelTemplate != "")
                            {
                                if (wi.HasTravel == true)
                                {
                                    foreach (WorkorderItemTravel wit in wi.Travels)
                                    {
                                        string sTravelTemplate = PDat.InvoiceTravelTemplate;

                                        if (sTravelTemplate.IndexOf("{#3189}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3189}", wit.TravelStartDate.ToString());
                                        }
                                        if (sTravelTemplate.IndexOf("{#3218}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3218}", wit.TravelStopDate.ToString());
                                        }
                                        if (sTravelTemplate.IndexOf("{#3245}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3245}", wit.TravelRateQuantity.ToString());
                                        }
                                        if (sTravelTemplate.IndexOf("{#3412}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3412}", wit.NoChargeQuantity.ToString());
                                        }
                                        if (sTravelTemplate.IndexOf("{#3280}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3280}", AyaRateList[wit.TravelRateID].Name);
                                        }
                                        if (sTravelTemplate.IndexOf("{#3317}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3317}", UserPickList.GetNameOfOneSpecificUser(wit.UserID));
                                        }
                                        if (sTravelTemplate.IndexOf("{#3344}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3344}", wit.TravelDetails);
                                        }
                                        if (sTravelTemplate.IndexOf("{#3377}") != -1)
                                        {
                                            sTravelTemplate = sTravelTemplate.Replace("{#3377}", wit.Distance.ToString());
                                        }

                                        InvoiceAddMemo(sbNotes, sTravelTemplate);
                                    }
                                }
                            }
                            if (PDat.OutsideServiceChargeAs != "")
                            {
                                if (wi.HasOutsideService == true)
                                {
                                    string sOutsideServiceTemplate = PDat.InvoiceOutsideServiceTemplate;

                                    if (sOutsideServiceTemplate.IndexOf("{#3467}") != -1)
                                    {
                                        sOutsideServiceTemplate = sOutsideServiceTemplate.Replace("{#3467}", wi.OutsideService.RepairPrice.ToString("c"));
                                    }
                                    if (sOutsideServiceTemplate.IndexOf("{#3496}") != -1)
                                    {
                                        sOutsideServiceTemplate = sOutsideServiceTemplate.Replace("{#3496}", wi.OutsideService.ShippingPrice.ToString("c"));
                                    }
                                    if (sOutsideServiceTemplate.IndexOf("{#3523}") != -1)
                                    {
                                        sOutsideServiceTemplate = sOutsideServiceTemplate.Replace("{#3523}", wi.OutsideService.DateSent.ToString());
                                    }
                                    if (sOutsideServiceTemplate.IndexOf("{#3536}") != -1)
                                    {
                                        sOutsideServiceTemplate = sOutsideServiceTemplate.Replace("{#3536}", wi.OutsideService.DateReturned.ToString());
                                    }
                                    if (sOutsideServiceTemplate.IndexOf("{#3557}") != -1)
                                    {
                                        sOutsideServiceTemplate = sOutsideServiceTemplate.Replace("{#3557}", wi.OutsideService.Notes);
                                    }

                                    InvoiceAddMemo(sbNotes, sOutsideServiceTemplate);
                                }
                            }
                            // The expense template is expanded for every expense on the item,
                            // whether charged to the client or not.
                            if (PDat.InvoiceMiscExpenseTemplate != "")
                            {
                                if (wi.HasExpenses == true)
                                {
                                    foreach (WorkorderItemMiscExpense wim in wi.Expenses)
                                    {
                                        string sMiscExpenseTemplate = PDat.InvoiceMiscExpenseTemplate;

                                        if (sMiscExpenseTemplate.IndexOf("{#3572}") != -1)
                                        {
                                            sMiscExpenseTemplate = sMiscExpenseTemplate.Replace("{#3572}", wim.ChargeAmount.ToString("c"));
                                        }
                                        if (sMiscExpenseTemplate.IndexOf("{#3591}") != -1)
                                        {
                                            sMiscExpenseTemplate = sMiscExpenseTemplate.Replace("{#3591}", wim.Name);
                                        }
                                        if (sMiscExpenseTemplate.IndexOf("{#36996}") != -1)
                                        {
                                            sMiscExpenseTemplate = sMiscExpenseTemplate.Replace("{#36996}", wim.Description);
                                        }
                                        if (sMiscExpenseTemplate.IndexOf("{#3637}") != -1)
                                        {
                                            sMiscExpenseTemplate = sMiscExpenseTemplate.Replace("{#3637}", UserPickList.GetNameOfOneSpecificUser(wim.UserID));
                                        }

                                        InvoiceAddMemo(sbNotes, sMiscExpenseTemplate);
                                    }
                                }
                            }
                            // The loan template is expanded for every loan on the item, including
                            // loans with no charge.
                            if (PDat.InvoiceLoanItemTemplate != "")
                            {
                                if (wi.HasLoans == true)
                                {
                                    foreach (WorkorderItemLoan wle in wi.Loans)
                                    {
                                        string sLoanItemTemplate = PDat.InvoiceLoanItemTemplate;

                                        if (sLoanItemTemplate.IndexOf("{#3663}") != -1)
                                        {
                                            sLoanItemTemplate = sLoanItemTemplate.Replace("{#3663}", wle.Charges.ToString("c"));
                                        }
                                        if (sLoanItemTemplate.IndexOf("{#3650}") != -1)
                                        {
                                            sLoanItemTemplate = sLoanItemTemplate.Replace("{#3650}", NameFetcher.GetItem("LoanItemName", "{#11770}", wle.LoanItemID).RecordName);
                                        }
                                        if (sLoanItemTemplate.IndexOf("{#3680}") != -1)
                                        {
                                            sLoanItemTemplate = sLoanItemTemplate.Replace("{#3680}", wle.OutDate.ToString());
                                        }
                                        if (sLoanItemTemplate.IndexOf("{#3697}") != -1)
                                        {
                                            sLoanItemTemplate = sLoanItemTemplate.Replace("{#3697}", wle.ReturnDate.ToString());
                                        }
                                        if (sLoanItemTemplate.IndexOf("{#3728}") != -1)
                                        {
                                            sLoanItemTemplate = sLoanItemTemplate.Replace("{#3728}", wle.Notes);
                                        }

                                        InvoiceAddMemo(sbNotes, sLoanItemTemplate);
                                    }
                                }
                            }
                        } //for each workorder item
                    }
                }//for each workorder


                if (!String.IsNullOrEmpty(sRefNum))
                {
                    oWriter.WriteElementString("sInvoiceRefNum", Left(20, sRefNum.TrimEnd(',')));
                }

                // Notes are cut to 2000 characters and written together with a second element set
                // to the constant marker value.
                if (sbNotes.Length > 0)
                {
                    oWriter.WriteElementString("{#37065}", Left(2000, sbNotes.ToString()));
                    oWriter.WriteElementString("{#37074}", "{#29000}");
                }

                if (PDat.SetMemoField)
                {
                    // The cut to 2000 comes first, then the trailing comma left by the last
                    // workorder number is removed.
                    oWriter.WriteElementString("sMemo", Left(2000, sbMemoField.ToString()).TrimEnd(','));
                }

                //Totals
                decimal decITITotalForThisDoc = 0;
                // Totals count only rows with an item ID, so text lines never add anything.
                // Amounts are negative because InvoiceAddLine negates sales: lines of -50 and -30
                // with only the first taxable give a total of -80 and a taxable total of -50.
                decimal decITITotalForThisDocThatsTaxable = 0;
                bool bDoTax = false;

                foreach (System.Data.DataRow dr in dtInvoiceList.Rows)
                {
                    if (dr["{#8363}"].ToString() != "")
                    {
                        decITITotalForThisDoc += System.Convert.ToDecimal(dr["{#36597}"].ToString());
                        if (IsTaxable(dr["{#8363}"].ToString()))
                        {
                            decITITotalForThisDocThatsTaxable += System.Convert.ToDecimal(dr["{#36597}"].ToString());
                        }
                    }
                }

                // Tax is applied only when the taxable total is not zero.
                if (decITITotalForThisDocThatsTaxable != 0)
                {
                    bDoTax = true;
                }

                // The customer row is looked up in the cache by the mapped Peachtree ID of the
                // last workorder's client.
                DataRow dClient = dtCustomers.Rows.Find(PTI.Maps[aw.ClientID].ForeignID);
                if (dClient == null)
                {
                    alErrors.Add("{#37158}" + PTI.Maps[aw.ClientID].Name);
                    invoiceGenerated = false;
                    // Returning here abandons the file without importing it.
                    // Because invoiceGenerated is false, the finally block updates no workorders.
                    return;
                }

                //Terms
                string sTerms = "";
                // Three term rules, checked in order: month-end terms make the due date the last
                // day of this month, next-month terms use the due days as a day of next month, and
                // otherwise the due date is today plus the due days, with the day count written
                // into the terms text.
                int iDueDays = (int)dClient["{#29604}"];
                DateTime dtDue;
                if ((bool)dClient["{#29702}"])
                {
                    dtDue = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.DaysInMonth(DateTime.Today.Year, DateTime.Today.Month));
                    sTerms = "{#37269}" + dtDue.ToString("yyyyMMdd");
                }
                else if ((bool)dClient["{#29681}"])
                {
                    dtDue = DateTime.Today.AddMonths(1);
                    // iDueDays is used as a day-of-month here, kept within the days of next
                    // month, so 31 in a 30-day month becomes the 30th and 0 becomes the 1st.
                    dtDue = new DateTime(dtDue.Year, dtDue.Month, Math.Min(Math.Max(iDueDays, 1), DateTime.DaysInMonth(dtDue.Year, dtDue.Month)));
                    sTerms = "{#37269}" + dtDue.ToString("yyyyMMdd");
                }
                else
                {
                    dtDue = DateTime.Today.AddDays((double)iDueDays);
                    sTerms = "{#37269}" + iDueDays.ToString() + "{#37278}";
                }

                // The discount date is today plus the customer's discount days and is written even
                // when no discount applies.
                DateTime dtDiscount = DateTime.Today.AddDays((double)(int)dClient["{#29654}"]);
                decimal decDiscountAmount = 0;
                if ((decimal)dClient["{#29621}"] != 0)
                {
                    // The percent is divided by 100 and applied to the absolute total, then
                    // rounded to cents away from zero: 2 percent of a total of -80 gives 1.60. The
                    // percent and discount days are then put in front of the terms text.
                    decimal decDiscountRate = (decimal)dClient["{#29621}"] / 100;
                    decDiscountAmount = decDiscountRate * Math.Abs(decITITotalForThisDoc);
                    decDiscountAmount = decimal.Round(decDiscountAmount, 2, MidpointRounding.AwayFromZero);
                    sTerms = ((decimal)dClient["{#29621}"]).ToString("{#37289}") + "{#37296}" + dClient["{#29654}"].ToString() + "{#37301}" + sTerms;
                }

                oWriter.WriteStartElement("{#37306}");
                oWriter.WriteAttributeString("{#34960}", "No");
                oWriter.WriteString(dtDue.ToString("yyyyMMdd"));
                oWriter.WriteEndElement();
                oWriter.WriteElementString("{#37323}", decDiscountAmount.ToString());
                oWriter.WriteStartElement("{#37354}");
                oWriter.WriteAttributeString("{#34960}", "No");
                oWriter.WriteString(dtDiscount.ToString("yyyyMMdd"));
                oWriter.WriteEndElement();
                oWriter.WriteElementString("{#37381}", sTerms);

                //Tax
                int iLineCount = dtInvoiceList.Rows.Count;
                // One extra line is counted for each tax authority when tax applies, since those
                // lines are written ahead of the invoice lines.
                DataRow dTaxCodeUsed = null;
                string[] sTheTaxAuthList = null;
                if (bDoTax)
                {
                    // The tax code comes from the customer's cached tax code; a code missing from
                    // PTTaxCodes throws, and the catch block reports the invoice as not generated.
                    dTaxCodeUsed = PTTaxCodes.Rows.Find(PTClients.Rows.Find(PTI.Maps[aw.ClientID].ForeignID)["{#29575}"]);
                    if (dTaxCodeUsed == null)
                    {
                        throw new ApplicationException("{#37412}" + PTI.Maps[aw.ClientID].Name + "{#37479}");
                    }

                    sTheTaxAuthList = dTaxCodeUsed["{#31462}"].ToString().Split(new char[] { ',' });
                    foreach (string sAuth in sTheTaxAuthList)
                    {
                        // Every authority in the code must be cached and must not carry the
                        // tax-on-tax marker; either failure throws before any line is written.
                        DataRow dTaxAuthorityUsed = PTTaxAuthorities.Rows.Find(sAuth);
                        if (dTaxAuthorityUsed == null)
                            throw new ApplicationException("{#37596}" + sAuth + "{#37657}" + dTaxCodeUsed["{#8368}"].ToString() + "{#37694}");

                        if (dTaxAuthorityUsed["{#31198}"].ToString() == "{#29000}")
                        {
                            throw new ApplicationException("{#37412}" + PTI.Maps[aw.ClientID].Name + "{#37733}" + sAuth + "{#37834}");
                        }
                    }
                    // GetLength(0) is the number of authorities in the split list.
                    iLineCount += sTheTaxAuthList.GetLength(0);
                }

                if (bDoTax)
                {
                    oWriter.WriteStartElement("{#29575}");
                    oWriter.WriteAttributeString("{#34960}", "No");
                    oWriter.WriteString(dTaxCodeUsed["{#8363}"].ToString());
                    oWriter.WriteEndElement();
                }

                oWriter.WriteElementString("{#38128}", "{#38157}");
                // The line count written here already includes the tax lines added above.
                oWriter.WriteElementString("{#38168}", iLineCount.ToString());
                oWriter.WriteStartElement("{#38215}");

                //tax authority lines
                if (bDoTax)
                {
                    // Tax lines come first, with counter 0, the authority's account and an amount
                    // of the taxable total times its rate over 100, not rounded here. Example: a
                    // taxable total of -50 and a rate of 8 give -4.00.
                    foreach (string sAuth in sTheTaxAuthList)
                    {
                        DataRow dTaxAuthorityUsed = PTTaxAuthorities.Rows.Find(sAuth);
                        oWriter.WriteStartElement("{#38236}");
                        oWriter.WriteElementString("InvoiceNum", "0");
                        oWriter.WriteElementString("iCounter", "0");
                        oWriter.WriteElementString("{#5015}", "{#38355}");
                        oWriter.WriteStartElement("sLinkToAccount");
                        oWriter.WriteAttributeString("{#34960}", "{#35002}");
                        oWriter.WriteString(dTaxAuthorityUsed["{#31168}"].ToString());
                        oWriter.WriteEndElement();
                        oWriter.WriteElementString("dUnitPrice", "{#38355}");
                        oWriter.WriteElementString("{#29290}", "0");
                        decimal DTR = decimal.Parse(dTaxAuthorityUsed["{#31159}"].ToString()) / 100;
                        oWriter.WriteElementString("{#36597}", (decITITotalForThisDocThatsTaxable * DTR).ToString());
                        oWriter.WriteElementString("{#38412}", dTaxAuthorityUsed["{#8363}"].ToString());
                        oWriter.WriteEndElement();
                    }
                }

                //invoice lines
                int iCounter = 0;
                // Invoice lines follow, numbered from 1. Text lines, with no item ID, take
                // DefaultSalesAccount and FirstNonTaxableTaxCode; item lines take the account and
                // tax type stored on their PTItems row.
                foreach (System.Data.DataRow dr in dtInvoiceList.Rows)
                {
                    iCounter += 1;
                    oWriter.WriteStartElement("{#38236}");
                    oWriter.WriteElementString("InvoiceNum", "0");
                    oWriter.WriteElementString("iCounter", iCounter.ToString());
                    oWriter.WriteElementString("{#5015}", dr["{#5015}"].ToString());

                    oWriter.WriteStartElement("sItemNum");
                    oWriter.WriteAttributeString("{#34960}", "{#35002}");
                    oWriter.WriteString(dr["{#8363}"].ToString());
                    oWriter.WriteEndElement();

                    oWriter.WriteElementString("{#5319}", dr["{#5319}"].ToString());

                    //GL account
                    if (dr["{#8363}"].ToString() != "")
                    {
                        oWriter.WriteStartElement("sLinkToAccount");
                        oWriter.WriteAttributeString("{#34960}", "{#35002}");
                        oWriter.WriteString(PTItems.Rows.Find(dr["{#8363}"].ToString())["{#28860}"].ToString());
                        oWriter.WriteEndElement();
                    }
                    else
                    {
                        oWriter.WriteStartElement("sLinkToAccount");
                        oWriter.WriteAttributeString("{#34960}", "{#35002}");
                        oWriter.WriteString(DefaultSalesAccount);
                        oWriter.WriteEndElement();
                    }

                    oWriter.WriteElementString("dUnitPrice", dr["{#28815}"].ToString());

                    //Tax type
                    if (dr["{#8363}"].ToString() != "")
                    {
                        oWriter.WriteElementString("{#29290}", PTItems.Rows.Find(dr["{#8363}"].ToString())["{#28889}"].ToString());
                    }
                    else
                    {
                        oWriter.WriteElementString("{#29290}", FirstNonTaxableTaxCode);
                    }

                    oWriter.WriteElementString("{#36597}", dr["{#36597}"].ToString());
                    // Serial text is written only for lines that have one; text lines leave it
                    // DBNull, which reads as empty.
                    if (!string.IsNullOrEmpty(dr["{#36610}"].ToString()))
                    {
                        oWriter.WriteElementString("{#36610}", dr["{#36610}"].ToString());
                    }

                    oWriter.WriteEndElement();
                }

                oWriter.WriteEndElement(); // Closes the lines element
                oWriter.WriteEndElement(); // Closes the receivables element
                oWriter.WriteEndElement(); // Closes the root element
                oWriter.Close();

                // Sales journal import. The optional indices are added under the same conditions
                // that wrote their elements: tax when bDoTax is set, notes when there are notes,
                // and memo when SetMemoField is on.
                PeachtreeAccounting.IImport2 ptim = (PeachtreeAccounting.IImport2)ptApp.app.CreateImporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjSalesJournal);
                ptim.ClearImportFieldList();
                ptim.AddToImportFieldList(0);
                ptim.AddToImportFieldList(2);
                ptim.AddToImportFieldList(3);
                ptim.AddToImportFieldList(23);
                ptim.AddToImportFieldList(15);
                if (bDoTax)
                    ptim.AddToImportFieldList(25);
                ptim.AddToImportFieldList(60);
                if (sbNotes.Length > 0)
                {
                    ptim.AddToImportFieldList(26);
                    ptim.AddToImportFieldList(27);
                }
                if (PDat.SetMemoField)
                    ptim.AddToImportFieldList(51);
                ptim.AddToImportFieldList(32);
                ptim.AddToImportFieldList(35);
                ptim.AddToImportFieldList(58);
                ptim.AddToImportFieldList(36);
                ptim.AddToImportFieldList(37);
                ptim.AddToImportFieldList(38);
                ptim.AddToImportFieldList(39);
                ptim.AddToImportFieldList(40);
                ptim.AddToImportFieldList(41);
                ptim.AddToImportFieldList(42);
                ptim.AddToImportFieldList(76);
                if (bDoTax)
                    ptim.AddToImportFieldList(47);
                ptim.AddToImportFieldList(18);
                ptim.AddToImportFieldList(19);
                ptim.AddToImportFieldList(20);
                ptim.AddToImportFieldList(21);

                ptim.SetFilename(TempFilePath + "_InvoiceData.xml");
                ptim.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptim.Import();

                // Reached only when the import returns without an exception.
                invoiceGenerated = true;
            }
            catch (Exception err)
            {
                // Only the first inner exception is examined.
                Exception ex = err;
                if (ex.InnerException != null)
                {
                    ex = ex.InnerException;
                }

                invoiceGenerated = false;
                // One known message is treated as success, so it is reported as a note and the
                // workorders are still updated.
                if (ex.Message.Contains("{#38466}"))
                {
                    //the invoice is saved anyway in this case
                    invoiceGenerated = true;
                }

                if (invoiceGenerated == true)
                {
                    alErrors.Add("{#38545}" + ex.Message.Replace("{#38634}", ""));
                }
                else
                {
                    // Any other failure is reported, clears ErrorFree and leaves the workorders
                    // untouched.
                    alErrors.Add("{#38683}" + ex.Message);
                    ErrorFree = false; //Set to false so rows are not deleted in cache area
                }
            }
            finally
            {
                Node = null;
                // The writer is still open after an exception or the early return; closing it here
                // releases the file.
                if (oWriter != null && oWriter.WriteState != WriteState.Closed)
                    oWriter.Close();

                //Update the workorders that were invoiced
                if (invoiceGenerated)
                {
                    // Each invoiced workorder is reloaded and saved separately with the post
                    // status when one is set, the invoice number, and Closed set when AutoClose is
                    // on.
                    foreach (object o in alWorkorders)
                    {
                        aw = Workorder.GetItem((Guid)o);
                        if (PDat.PostWOStatus != Guid.Empty)
                        {
                            aw.WorkorderService.WorkorderStatusID = PDat.PostWOStatus;
                        }
                        aw.WorkorderService.InvoiceNumber = sTempMRQ;
                        if (PDat.AutoClose)
                        {
                            aw.Closed = true;
                        }
                        aw.Save();
                    }
                }
            }

        }

        /// <summary>
        /// Appends a note followed by a newline; null or empty text adds nothing.
        /// </summary>
        private static void InvoiceAddMemo(StringBuilder sb, string A)
        {
            if ((A == null) || A == "")
                return;

            sb.Append(A);
            sb.Append(Environment.NewLine);
        }

        /// <summary>
        /// Adds a text only line to the invoice
        /// </summary>
        private static void InvoiceAddTextLine(DataTable dtInvoiceList, string sText)
        {
            // An empty item ID marks a text-only line, which the totals skip and the writer gives
            // the default sales account; quantity, price and amount are zero.
            DataRow dr = dtInvoiceList.NewRow();
            dr["{#8363}"] = "";
            dr["{#5319}"] = sText;
            dr["{#5015}"] = 0;
            dr["{#28815}"] = 0;
            dr["{#36597}"] = 0;
            dtInvoiceList.Rows.Add(dr);
        }

        private static void InvoiceAddLine(DataTable dtInvoiceList, string sItemPtNum, decimal Qty, decimal Price)
        {
            // Same as the full overload with no serial.
            InvoiceAddLine(dtInvoiceList, sItemPtNum, Qty, Price, "");
        }

        private static void InvoiceAddLine(DataTable dtInvoiceList, string sItemPtNum, decimal Qty, decimal Price, string sSerial)
        {
            // Item lines take their description from the cached Peachtree item, so sItemPtNum must
            // be in PTItems or Find returns null and the indexer throws. Price and amount are
            // stored negated: quantity 2 at 45.50 gives a price of -45.50 and an amount of -91.00.
            DataRow dr = dtInvoiceList.NewRow();
            dr["{#8363}"] = sItemPtNum;
            dr["{#5319}"] = PTItems.Rows.Find(sItemPtNum)["{#14228}"].ToString();
            dr["{#5015}"] = Qty.ToString();
            //sales are entered as negative amounts
            dr["{#28815}"] = (Price * -1).ToString();
            dr["{#36597}"] = (Price * Qty * -1).ToString();
            dr["{#36610}"] = sSerial;
            dtInvoiceList.Rows.Add(dr);
        }

        #endregion

        /// <summary>
        /// Converts with the invariant culture, where the period is the decimal mark. Null or empty
        /// text gives 0, and a FormatException is rethrown as an ApplicationException with guidance
        /// for the user; other exceptions pass through unchanged.
        /// </summary>
        public static double SafeToDouble(string s)
        {
            if (string.IsNullOrEmpty(s))
                return 0;
            try
            {
                return Convert.ToDouble(s, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (FormatException)
            {
                throw new ApplicationException("Number value: " + s + " could not be converted into a decimal (no pun) representation.  This program uses the period as a decimal separator, it is possible this value was entered with a comma in which case please change those to periods and try again");
            }

        }

        /// <summary>
        /// Changes the price of a Peachtree item 
        /// </summary>
        /// <param name="PTListID">The PT list ID.</param>
        /// <param name="NewPrice">The new price.</param>
        public static void ChangePTItemPrice(string PTListID, decimal NewPrice)
        {
            // Sets the first price entry of one Peachtree item: it writes a small item file
            // holding the ID and a price entry keyed 1, imports it with two field indices, then
            // stores the new price in the cached row so later checks see it without a new export.
            // Failures are logged, clear ErrorFree and are rethrown.
            try
            {
                XmlTextWriter oWriter = new XmlTextWriter(TempFilePath + "{#38794}", System.Text.Encoding.UTF8);

                oWriter.WriteStartElement("PqDataFile");
                oWriter.WriteAttributeString("comment", "");
                oWriter.WriteAttributeString("FileVersion", "2.1");
                oWriter.WriteAttributeString("xmlns", "");

                oWriter.WriteStartElement("{#28962}");
                oWriter.WriteAttributeString("{#34960}", "{#38840}");

                //item identifier
                oWriter.WriteStartElement("{#8363}");
                oWriter.WriteAttributeString("{#34960}", "{#35002}");
                oWriter.WriteString(PTListID);
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("PEACHWITEM_CLASS");
                oWriter.WriteStartElement("Peachtree_PriceSchedLink");
                oWriter.WriteAttributeString("key", "1");

                //Update the price
                oWriter.WriteElementString("Price", NewPrice.ToString());

                oWriter.WriteEndElement();
                oWriter.WriteEndElement();
                oWriter.Close();

                PeachtreeAccounting.IImport2 ptim = (PeachtreeAccounting.IImport2)ptApp.app.CreateImporter(PeachtreeAccounting.PeachwIEObj.peachwIEObjInventoryItemsList);
                ptim.ClearImportFieldList();
                ptim.AddToImportFieldList(0);   //ID Key                                     
                ptim.AddToImportFieldList(7);
                ptim.SetFilename(TempFilePath + "{#38794}");
                ptim.SetFileType(PeachtreeAccounting.PeachwIEFileType.peachwIEFileTypeXML);
                ptim.Import();

                //update the cache with the change
                PTItems.Rows.Find(PTListID)["{#28815}"] = NewPrice;

            }
            catch (Exception err)
            {
                IntegrationLog.Log(Util.PTID, "{#38938}" + err.Message);
                ErrorFree = false; //Set to false so rows are not deleted in cache area
                throw;
            }
            finally
            {
                Node = null;
            }
        }

        /// <summary>
        /// Walks to the innermost exception and returns its message, then a new line, a STACK:
        /// label and its stack trace; ex must not be null.
        /// </summary>
        public static string CrackException(Exception ex)
        {
            while (ex.InnerException != null) { ex = ex.InnerException; }
            return ex.Message + "\r\nSTACK:" + ex.StackTrace;
        }
    }
}
