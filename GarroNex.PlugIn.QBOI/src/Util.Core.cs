// The core of the plug-in's Util (settings, connection and caches), written from its callers in the
// other Util parts and forms, after the same logic of the desktop QuickBooks plug-in (GarroNex.PlugIn.QBI) carried over
// to the QuickBooks Online SDK.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Intuit.Ipp.Core;
using Intuit.Ipp.Data;
using Intuit.Ipp.OAuth2PlatformClient;
using Intuit.Ipp.QueryFilter;
using Intuit.Ipp.Security;

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {
        #region Fields

        /// <summary>
        /// ID of the plug-in's integration record. It is a hidden string; its placeholder is turned
        /// into a Guid so that the record stays the same from one run to the next.
        /// </summary>
        public static Guid QBID { get { return HiddenGuid(global::A.QB.A(18560)); } }

        /// <summary>
        /// Both stay null until assigned; SetWOStatus calls LocaleText.GetLocalizedText when it
        /// loads, so LocaleText must be set before any status dialog is shown.
        /// </summary>
        public static GARRATO.GarroNex.BLL.Global GlobalSettings = null;
        public static GARRATO.GarroNex.BLL.LocalizedTextTable LocaleText = null;

        //Resource is where all of our images live
        public static System.Resources.ResourceManager AyaResource = null;

        //the current integration object
        public static Integration QBOIntegration = null;

        //object to hold QB data
        public static QBIDataEx QDat = null;

        //Company
        public static string QCountry = "";
        /// <summary>
        /// Set by QBValidate. The export dialogs for parts and rates add a taxable check box when
        /// this is true and a sales tax code picker otherwise.
        /// </summary>
        public static bool QUSA = false;
        public static string QCompanyName = "";
        public static string QOfferingSku = "";

        public static Boolean bMainWindowOpen = false;

        /// <summary>The id of the US sales tax code "not taxable".</summary>
        public static string TAX_CODE_ID_NO_TAX = "NON";
        public static string TRANSACTION_CLASS_NO_CLASS_SELECTED = "<GZNOCLASS>";

        //Choices made in the import dialogs, for the current session only
        public static Guid _ImportPartToGarroNexDefaultVendorId = Guid.Empty;
        /// <summary>
        /// FillPicker treats "" as no preset and selects the first tax code, so the first export
        /// dialog of a session starts on the first row.
        /// </summary>
        public static string _ImportPartToQBDefaultTaxCodeId = "";
        public static string _ImportRateToQBDefaultTaxCodeId = "";

        //Hidden strings of the translated messages
        public static Translator strlTranslate = new Translator();

        //service context of the connected company
        private static ServiceContext serviceContext = null;

        //QuickBooks online connection: company (realm) and tokens
        private static string QRealmId = "";
        private static string QRefreshToken = "";
        private static string QAccessToken = "";
        /// <summary>
        /// Because it starts at DateTime.MinValue and serviceContext starts null, the first
        /// RefreshTokens call always asks for a new access token.
        /// </summary>
        private static DateTime QAccessTokenExpires = DateTime.MinValue;

        //Caches: customers, vendors, accounts, terms, tax codes, preferences, items
        private static DataTable customerTable = null;
        private static DataTable vendorTable = null;
        private static DataTable accountTable = null;
        private static DataTable termsTable = null;
        private static DataTable taxCodeTable = null;
        private static Preferences preferences = null;
        /// <summary>
        /// Each cache is null until its loader runs. LoadQBItems builds itemTable on the first call
        /// and afterwards clears and refills the same table, which keeps any columns added to it
        /// later.
        /// </summary>
        private static DataTable itemTable = null;

        /// <summary>
        /// These stay null until PopulateAyaListCache runs, and each Populate call replaces its
        /// list with a new one.
        /// </summary>
        private static ClientPickList ayaClientList;
        private static VendorPickList ayaVendorList;
        private static RatePickList ayaRateList;
        private static PartPickList ayaPartList;

        //Columns of the vendor cache (vendorTable)
        private const string QDCN_ListID = "ID";
        private const string QDCN_Name = "Name";
        private const string QDCN_BillAddressA = "BillingAddress";
        private const string QDCN_ShipAddressA = "ShippingAddress";
        private const string QDCN_Phone = "Phone1";
        private const string QDCN_Phone2 = "Phone2";
        private const string QDCN_Fax = "Fax";
        private const string QDCN_EMail = "Email";
        //The vendor cache has no web site or note; those two blanks go to its contact and account number
        private const string QDCN_URL = "Contact";
        private const string QDCN_Note = "AccountNumber";
        private const string QDCN_DE = "Date1";
        private const string QDCN_DL = "Date2";

        //Columns of the item cache (itemTable, QBItems)
        private const string QDPCN_ListID = "ID";
        private const string QDPCN_Name = "Name";
        private const string QDPCN_Type = "ItemType";
        private const string QDPCN_DL = "Modified";
        private const string QDPCN_SalesPrice = "Retail";
        private const string QDPCN_PurchaseCost = "Cost";
        private const string QDPCN_Description = "Description";
        private const string QDPCN_Taxable = "Taxable";
        private const string QDPCN_TaxCode = "TaxCode";
        /// <summary>
        /// Holds the QuickBooks ID of the item's preferred vendor, or "" when it has none;
        /// AyaVendorForQBItem follows it into the vendor cache.
        /// </summary>
        private const string QDPCN_WholesalerID = "WholesalerID";

        /// <summary>Hidden messages of the plug-in (strlTranslate.Translate(n)); nothing is decoded.</summary>
        public class Translator
        {
            /// <summary>
            /// Passes n straight through and returns whatever global::A.QB.A gives for it.
            /// </summary>
            public string Translate(int n)
            {
                return global::A.QB.A(n);
            }
        }

        /// <summary>
        /// An MD5 hash is 16 bytes, which is exactly what the Guid byte constructor needs. The same
        /// string therefore always gives the same Guid.
        /// </summary>
        private static Guid HiddenGuid(string s)
        {
            using (MD5 md5 = MD5.Create())
                return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(s)));
        }

        #endregion

        #region various shared, utility methods

        /// <summary>
        /// Returns true only for Yes; closing the box counts as No.
        /// </summary>
        public static Boolean AreYouSure(string msg, string title)
        {
            return MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        public static Image AyaImage(string sImageResourceName)
        {
            //if for some reason we don't have the resource catch it and be graceful
            if (Util.AyaResource == null)
                return new Bitmap(10, 10);
            // The "as" cast also turns a resource that is not an Image into null, so a missing
            // resource and a wrong kind both end up as the blank 10×10 bitmap.
            Image i = Util.AyaResource.GetObject(sImageResourceName) as Image;
            return i ?? new Bitmap(10, 10);
        }

        /// <summary>An image whose resource name is a hidden string.</summary>
        public static Image AyaImage(int n)
        {
            return AyaImage(global::A.QB.A(n));
        }

        public static void SetControlBackQBOIColor(Control c)
        {
            c.BackColor = Color.FromArgb(236, 245, 230);
        }

        public static void OpenWebURL(object oUrl)
        {
            if (oUrl == null)
                return;
            string sUrl = oUrl.ToString();
            if (sUrl == "")
                return;
            if (!sUrl.ToLower().StartsWith("http"))
                sUrl = "http://" + sUrl;
            try
            {
                // Failures to open are shown in a message box rather than thrown to the caller.
                System.Diagnostics.Process.Start(sUrl);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public static Color InvertColor(Color col)
        {
            //Minimum difference between the color and its inverse before the inverse is used
            int iMinColDiff = 28;
            // Worked example: (200,200,200) gives colors 600 and colorsinv 165, a difference of
            // 435, so the result is (55,55,55). For (20,20,20) the difference is 60 − 705 = −645,
            // so the result is White. In general, any color whose R+G+B is 396 or less returns
            // White.
            int colors = (col.R + col.G + col.B);
            int colorsinv = (255 - col.R) + (255 - col.G) + (255 - col.B);
            if (colors - colorsinv < iMinColDiff)
                return Color.White;
            return Color.FromArgb(255 - col.R, 255 - col.G, 255 - col.B);
        }

        /// <summary>The innermost exception's message, with its stack trace.</summary>
        public static string CrackException(Exception ex)
        {
            // ex must not be null. The loop walks to the deepest InnerException, so the outer
            // exceptions' messages and stack traces are dropped.
            while (ex.InnerException != null)
                ex = ex.InnerException;
            return ex.Message + "\r\nSTACK:" + ex.StackTrace;
        }

        #endregion

        #region AYA/QB sync table methods

        //checks if a guid is already in the list of QBOIntegration.Maps
        public static Boolean IsLinked(Guid GarroNexID)
        {
            // Linked means the Maps indexer gives a non-null map for the GarroNex ID.
            // QBOIntegration must already be loaded by IntegrationObjectCheck, or this throws
            // NullReferenceException.
            return Util.QBOIntegration.Maps[GarroNexID] != null;
        }

        #endregion

        #region Pre flight check

        /// <summary>
        /// Runs in order: connect, fill the QuickBooks and GarroNex caches, load the integration
        /// object, validate the settings, then check every link against the caches. Returns OK to
        /// go on, Cancel when the user stops, or QBValidate's code when the connection fails.
        /// </summary>
        public static pfstat PreFlightCheck()
        {
            //See that we can connect to the QuickBooks Online company
            pfstat EC = QBValidate();
            if (EC != pfstat.OK)
            {
                IntegrationLog.Log(QBID, "PFC: QuickBooks Online connection not validated, integration cancelled");
                return EC;
            }

            // QCompanyName, QCountry and QOfferingSku are filled by the QBValidate call above, so
            // this line must come after it.
            IntegrationLog.Log(QBID, "PFC: QB Company=" + QCompanyName + ", Country=" + QCountry + ", Sku=" + QOfferingSku);

            //Fill the caches the map check looks links up in
            PopulateQBListCache();
            PopulateAyaListCache();

            //Check the local integration object and initialize/load
            IntegrationObjectCheck();

            //Validate integration settings
            if (ValidateSettings(false) == pfstat.Cancel)
            {
                IntegrationLog.Log(QBID, "PFC: User cancelled settings validation, integration cancelled");
                return pfstat.Cancel;
            }

            //if there are no links just bail
            if (QBOIntegration.Maps.Count == 0)
                return pfstat.OK;

            //make a list of the links whose QuickBooks object is gone
            DataTable dtMissingItems = new DataTable();
            dtMissingItems.Columns.Add("MAPID", typeof(Guid));
            dtMissingItems.Columns.Add("Name", typeof(string));

            foreach (IntegrationMap m in QBOIntegration.Maps)
            {
                bool bFound = true;
                // Map types other than Client, Vendor, Part and Rate keep bFound true and so are
                // never reported as missing.
                switch (m.RootObjectType)
                {
                    case RootObjectTypes.Client:
                        bFound = QBClients.Rows.Contains(m.ForeignID);
                        break;
                    case RootObjectTypes.Vendor:
                        bFound = QBVendors.Rows.Contains(m.ForeignID);
                        break;
                    case RootObjectTypes.Part:
                    case RootObjectTypes.Rate:
                        // Parts and rates both look in the item cache, which holds only active
                        // items of the five types LoadQBItems keeps. A link to an inactive item or
                        // to any other item type is therefore reported as missing.
                        bFound = QBItems.Rows.Contains(m.ForeignID);
                        break;
                }
                if (!bFound)
                    dtMissingItems.Rows.Add(m.ID, m.RootObjectType.ToString() + ": " + m.Name);
            }

            if (dtMissingItems.Rows.Count == 0)
                return pfstat.OK;

            //All of them missing?
            if (dtMissingItems.Rows.Count == QBOIntegration.Maps.Count)
            {
                IntegrationLog.Log(QBID, "PFC: No linked QuickBooks objects were found in this company");
                DialogResult r = MessageBox.Show("None of the QuickBooks objects linked to GarroNex objects exist in the connected QuickBooks company.\r\n\r\nDo you want to remove all links?", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);
                if (r != DialogResult.Yes)
                    return pfstat.OK;
                //Double confirm because this makes potentially large changes
                r = MessageBox.Show("Are you sure? All links between GarroNex and QuickBooks will be removed.", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);
                if (r != DialogResult.Yes)
                    return pfstat.OK;
                IntegrationLog.Log(QBID, "PFC: User removed all links");
                foreach (DataRow dri in dtMissingItems.Rows)
                    QBOIntegration.Maps.Remove(dri["MAPID"].ToString());
                // Save returns the saved object, which replaces the field; every later use of
                // QBOIntegration must go through the field.
                QBOIntegration = (Integration)QBOIntegration.Save();
                // Cancel here stops the integration run right after the links are removed.
                return pfstat.Cancel;
            }

            IntegrationLog.Log(QBID, "PFC: Some linked QuickBooks objects are missing");
            // Asked per missing link: Yes removes it, No keeps it, and Cancel returns at once,
            // before the Save below.
            foreach (DataRow ri in dtMissingItems.Rows)
            {
                DialogResult r = MessageBox.Show("The QuickBooks object linked to " + ri["Name"].ToString() + " no longer exists in QuickBooks.\r\n\r\nRemove the link?", "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button3);
                if (r == DialogResult.Cancel)
                    return pfstat.Cancel;
                if (r == DialogResult.Yes)
                    QBOIntegration.Maps.Remove(ri["MAPID"].ToString());
            }
            QBOIntegration = (Integration)QBOIntegration.Save();
            return pfstat.OK;
        }

        /// <summary>
        /// Loads the integration object, setting it up the first time.
        /// </summary>
        public static pfstat IntegrationObjectCheck()
        {
            // Loads only once per session; later calls return OK without touching QBOIntegration
            // or QDat. The method always returns OK.
            if (QBOIntegration == null)
            {
                if (Integration.IntegrationExists(QBID))
                {
                    QBOIntegration = Integration.GetItem(QBID);
                    QDat = new QBIDataEx();
                    // A record that exists but holds no settings gets a fresh default QBIDataEx,
                    // which is saved at once so the next load finds data.
                    if (QBOIntegration.AIObject == null || QBOIntegration.AIObject.ToString() == "")
                    {
                        //It is empty for some reason but exists, start over by using the default object
                        QBOIntegration.AIObject = QDat.XMLData;
                        QBOIntegration = (Integration)QBOIntegration.Save();
                    }
                    else
                        QDat.XMLData = (string)QBOIntegration.AIObject;
                }
                else
                {
                    // First run: creates the record under the fixed QBID with default settings and
                    // saves it, so later runs take the branch above.
                    QBOIntegration = Integration.NewItem(QBID);
                    QBOIntegration.Active = true;
                    QBOIntegration.AppVersion = "7.6";
                    QBOIntegration.Name = "QBOI - QuickBooks Online integration";
                    QDat = new QBIDataEx();
                    QBOIntegration.AIObject = QDat.XMLData;
                    QBOIntegration = (Integration)QBOIntegration.Save();
                    IntegrationLog.Log(QBID, "PFC: QBOI Integration object not found, new one created");
                }
            }
            return pfstat.OK;
        }

        /// <summary>
        /// Connects to the QuickBooks Online company and reads its name, country and edition.
        /// </summary>
        public static pfstat QBValidate()
        {
            LoadTokens();
            // Without a company id or refresh token there is nothing to connect with, so the user
            // is told where the token file is expected and the run is cancelled.
            if (string.IsNullOrEmpty(QRealmId) || string.IsNullOrEmpty(QRefreshToken))
            {
                IntegrationLog.Log(QBID, "QBValidate: not connected to a QuickBooks Online company");
                MessageBox.Show("GarroNex is not connected to a QuickBooks Online company.\r\nConnect it first (" + TokenFile + ").");
                return pfstat.Cancel;
            }
            try
            {
                // Clearing the context makes RefreshTokens skip its early return and fetch a new
                // access token, even if the old one has not expired.
                serviceContext = null;
                RefreshTokens();
                var service = new QueryService<CompanyInfo>(serviceContext);
                // Only the first CompanyInfo row is used; an empty answer is turned into an
                // exception and reported through the catch below.
                IList<CompanyInfo> ci = service.ExecuteIdsQuery("SELECT * FROM CompanyInfo").ToList();
                if (ci.Count == 0)
                    throw new ApplicationException("No company information returned by QuickBooks Online");
                CompanyInfo c = ci[0];
                QCompanyName = c.CompanyName ?? "";
                // Both "US" and "USA" become "USA", so QUSA holds for either spelling; a null
                // country becomes "".
                QCountry = (c.Country == "US" || c.Country == "USA") ? "USA" : (c.Country ?? "");
                QUSA = QCountry == "USA";
                QOfferingSku = "";
                // OfferingSku is read from the company's name/value list; if the name appears more
                // than once, the last value wins, and "" is kept when it is absent.
                if (c.NameValue != null)
                {
                    foreach (NameValue nv in c.NameValue)
                        if (nv.Name == "OfferingSku")
                            QOfferingSku = nv.Value;
                }
                return pfstat.OK;
            }
            catch (Exception ex)
            {
                // Failed, not Cancel, marks a connection error; PreFlightCheck passes either one
                // back unchanged.
                IntegrationLog.Log(QBID, "QBValidate: " + CrackException(ex));
                CopyableMessageBox cm = new CopyableMessageBox("Could not connect to QuickBooks Online:\r\n" + CrackException(ex));
                cm.ShowDialog();
                cm.Dispose();
                return pfstat.Failed;
            }
        }

        #endregion

        #region Tokens

        /// <summary>File beside the plug-in holding the company (realm) id and the refresh token.</summary>
        private static string TokenFile
        {
            // Sits beside the plug-in's assembly: line one holds the company (realm) id and line
            // two the refresh token.
            get { return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "QBOI.tokens"); }
        }

        /// <summary>
        /// A missing file leaves the current values in place, and so does a file with fewer lines.
        /// Values are trimmed of surrounding spaces.
        /// </summary>
        private static void LoadTokens()
        {
            if (!File.Exists(TokenFile))
                return;
            string[] lines = File.ReadAllLines(TokenFile);
            if (lines.Length > 0)
                QRealmId = lines[0].Trim();
            if (lines.Length > 1)
                QRefreshToken = lines[1].Trim();
        }

        private static void SaveTokens()
        {
            // Rewrites the whole file with the current realm id and refresh token, in the same
            // two-line order LoadTokens reads.
            File.WriteAllLines(TokenFile, new string[] { QRealmId, QRefreshToken });
        }

        /// <summary>
        /// Gets a new access token with the refresh token when the current one has expired (or there
        /// is none) and rebuilds the service context with it.
        /// </summary>
        public static void RefreshTokens()
        {
            // Returns early only when a context exists and the access token has not yet expired.
            if (serviceContext != null && DateTime.Now < QAccessTokenExpires)
                return;
            if (string.IsNullOrEmpty(QRefreshToken))
                LoadTokens();
            //The app's keys are not part of the shipped sources
            OAuth2Client client = new OAuth2Client("", "", "", "production");
            // .Result blocks the calling thread until the token service answers.
            TokenResponse tr = client.RefreshTokenAsync(QRefreshToken).Result;
            if (tr.IsError)
            {
                IntegrationLog.Log(QBID, "RefreshTokens: " + tr.Error);
                // QBValidate catches this and reports it; LoadQBItems and GetCustomerSyncToken let
                // it reach their callers.
                throw new ApplicationException("QuickBooks Online refused the refresh token: " + tr.Error);
            }
            QAccessToken = tr.AccessToken;
            // A minute is kept in hand so a token does not expire during a call.
            QAccessTokenExpires = DateTime.Now.AddSeconds(tr.AccessTokenExpiresIn - 60);
            // When the service hands back a new refresh token, it is written to the token file so
            // the next run uses it; an unchanged or empty one is not saved.
            if (!string.IsNullOrEmpty(tr.RefreshToken) && tr.RefreshToken != QRefreshToken)
            {
                QRefreshToken = tr.RefreshToken;
                SaveTokens();
            }
            // The context is rebuilt with each new access token, because the QueryService calls in
            // this class all use it.
            serviceContext = new ServiceContext(QRealmId, IntuitServicesType.QBO, new OAuth2RequestValidator(QAccessToken));
        }

        #endregion

        #region Settings

        /// <summary>
        /// Checks that the settings the invoicing needs are set and still valid; asks for the ones
        /// that are not (all of them when ForceReset).
        /// </summary>
        public static pfstat ValidateSettings(bool ForceReset)
        {
            bool isNew = ForceReset;
            // With nothing set, this run asks every question, exactly as ForceReset would.
            if (QDat.NothingSet)
            {
                isNew = true;
                MessageBox.Show("Before you may continue, please establish the QuickBooks settings.", "QuickBooks Online Integration", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            //Pre-invoice work order status
            if (isNew || (QDat.PreWOStatus != Guid.Empty && !WorkorderStatus.Exists(QDat.PreWOStatus)))
            {
                // Asked when settings are new or when the stored status has since been deleted. A
                // stored Guid.Empty, meaning no change, is never re-asked.
                SetWOStatus F = new SetWOStatus();
                F.DialogTitle = "Select a Workorder Status";
                F.OptionTitle = "Select a Workorder Status for \"Pre-Invoice Stage\"";
                F.OptionDescription = "Work orders in the status you select are the ones that are ready to be invoiced in QuickBooks.";
                F.SelectedStatus = QDat.PreWOStatus;
                F.PreStatus = true;
                // Cancel at any dialog returns before SaveQBIData. Answers already given in this
                // run stay in QDat in memory but are not saved.
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    F.Dispose();
                    return pfstat.Cancel;
                }
                // SelectedStatus reads the combo box, so it must be read before Dispose.
                QDat.PreWOStatus = F.SelectedStatus;
                F.Dispose();
            }

            //Post-invoice work order status
            if (isNew || (QDat.PostWOStatus != Guid.Empty && !WorkorderStatus.Exists(QDat.PostWOStatus)))
            {
                SetWOStatus F = new SetWOStatus();
                F.DialogTitle = "Select a Workorder Status for \"Post-Invoice Stage\"";
                F.OptionTitle = "Select a Workorder Status for \"Post-Invoice Stage\"";
                F.OptionDescription = "Work orders invoiced in QuickBooks are set to the status you select.";
                F.SelectedStatus = QDat.PostWOStatus;
                F.PreStatus = false;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    F.Dispose();
                    return pfstat.Cancel;
                }
                QDat.PostWOStatus = F.SelectedStatus;
                F.Dispose();
            }

            //Terms (optional: asked only when the company has terms to choose from)
            bool askTerms = isNew && QBTerms.Rows.Count > 0;
            // Worked example: stored terms that no longer exist in the QuickBooks cache force the
            // terms dialog even when the settings are not new. A company with no terms is not
            // asked for them on setup.
            if (!askTerms && !string.IsNullOrEmpty(QDat.TermsDefault) && !QBTerms.Rows.Contains(QDat.TermsDefault))
            {
                MessageBox.Show("The terms that you selected are not present in the QuickBooks company you are connected to. Please select new terms or refresh your cache.");
                askTerms = true;
            }
            if (askTerms)
            {
                SetQBTerms F = new SetQBTerms();
                F.DialogTitle = "Select QuickBooks Terms";
                F.OptionTitle = "Select QuickBooks Terms";
                F.OptionDescription = "The terms (i.e. C.O.D., Net 30 days, etc.) given to the customers and invoices that GarroNex sends to QuickBooks.";
                F.QBTerms = QBTerms;
                F.SelectedQBTerm = QDat.TermsDefault;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    F.Dispose();
                    return pfstat.Cancel;
                }
                QDat.TermsDefault = F.SelectedQBTerm;
                F.Dispose();
            }

            //To be printed
            if (isNew)
            {
                SetToBePrinted F = new SetToBePrinted();
                F.DialogTitle = "Configure \"To Be Printed\" option";
                F.OptionTitle = "Configure \"To Be Printed\" option";
                F.OptionDescription = "Indicate whether the invoices GarroNex creates in QuickBooks are marked to be printed.";
                F.ToBePrinted = QDat.ToBePrinted;
                if (F.ShowDialog() == DialogResult.Cancel)
                {
                    F.Dispose();
                    return pfstat.Cancel;
                }
                QDat.ToBePrinted = F.ToBePrinted;
                F.Dispose();
            }

            // Saves only after every dialog has returned OK.
            SaveQBIData();
            return pfstat.OK;
        }

        #endregion

        #region GarroNex caches

        /// <summary>
        /// Loads the clients, vendors, rates and parts from GarroNex while a progress window shows
        /// each step.
        /// </summary>
        public static void PopulateAyaListCache()
        {
            Waiting W = new Waiting();
            W.Show();
            W.Ops = "Populating GarroNex Cache";
            W.Step = "Populating GarroNex client cache";
            PopulateAyaClientList();
            W.Step = "Populating GarroNex vendor cache";
            PopulateAyaVendorList();
            W.Step = "Populating GarroNex rate cache";
            PopulateAyaRateList();
            W.Step = "Populating GarroNex part cache";
            PopulateAyaPartList();
            W.Close();
        }

        public static ClientPickList AyaClientList { get { return ayaClientList; } }
        public static void PopulateAyaClientList() { ayaClientList = ClientPickList.GetList(); }

        public static VendorPickList AyaVendorList { get { return ayaVendorList; } }
        public static void PopulateAyaVendorList() { ayaVendorList = VendorPickList.GetList(); }

        public static RatePickList AyaRateList { get { return ayaRateList; } }
        /// <summary>
        /// Only active rates are listed, whereas all parts are listed.
        /// </summary>
        public static void PopulateAyaRateList() { ayaRateList = RatePickList.GetListAllActiveRates(); }

        public static PartPickList AyaPartList { get { return ayaPartList; } }
        public static void PopulateAyaPartList() { ayaPartList = PartPickList.GetAllParts(); }

        #endregion

        #region QuickBooks caches

        public static void PopulateQBListCache()
        {
            Waiting W = new Waiting();
            W.Show();
            W.Ops = "Populating QuickBooks Cache";
            // The finally closes the progress window even when a loader throws; the exception
            // still reaches the caller.
            try
            {
                W.Step = "Populating QuickBooks Preferences";
                LoadPreferences();
                W.Step = "Populating QuickBooks Vendor List";
                LoadVendorDataTable();
                W.Step = "Populating QuickBooks Customer List";
                LoadCustomerDataTable();
                W.Step = "Populating QuickBooks Item List";
                LoadQBItems();
                W.Step = "Populating QuickBooks Account List";
                LoadAccountsDataTable();
                W.Step = "Populating QuickBooks Terms List";
                LoadTermsDataTable();
                W.Step = "Populating QuickBooks Tax Code List";
                LoadTaxCodesDataTable();
                // Runs after the loaders so the columns are added to the filled tables.
                AddValueTextColumns(customerTable);
                AddValueTextColumns(vendorTable);
                AddValueTextColumns(itemTable);
            }
            finally
            {
                W.Close();
            }
        }

        /// <summary>
        /// The pickers (LinkOrImportAyaObject) bind a cache through "Value" and "Text": these read
        /// the row's ID and name.
        /// </summary>
        private static void AddValueTextColumns(DataTable t)
        {
            // A null table is skipped. An existing "Value" column means the table was already
            // prepared, so refilling a cache never adds the columns twice.
            if (t == null || t.Columns.Contains("Value"))
                return;
            // These are expression columns: they always show the row's current ID and Name and
            // hold no data of their own.
            t.Columns.Add("Value", typeof(string), QDCN_ListID);
            t.Columns.Add("Text", typeof(string), QDCN_Name);
        }

        public static DataTable QBClients { get { return customerTable; } }

        public static DataTable QBItems { get { return itemTable; } }

        /// <summary>The current SyncToken of a customer, or "" when it is not found.</summary>
        private static string GetCustomerSyncToken(string QBCustomerID)
        {
            try
            {
                RefreshTokens();
                QueryService<Customer> qs = new QueryService<Customer>(serviceContext);
                // Backslashes are doubled before quotes are escaped, so the backslash added before
                // each quote is not doubled again. Worked example: 12'3 becomes 12\'3 inside the
                // quoted literal.
                string safeID = (QBCustomerID ?? string.Empty).Replace("\\", "\\\\").Replace("'", "\\'");
                var res = qs.ExecuteIdsQuery("SELECT Id,SyncToken FROM Customer WHERE Id = '" + safeID + "'", QueryOperationType.query).ToList();
                // With no matching customer the result is "". Errors are logged and rethrown
                // rather than turned into "".
                if (res.Count >= 1)
                    return res[0].SyncToken;
                return string.Empty;
            }
            catch (Exception ex)
            {
                IntegrationLog.Log(QBID, "Util.GetCustomerSyncToken Exception: " + CrackException(ex));
                throw;
            }
        }

        /// <summary>
        /// The GarroNex vendor linked to the preferred vendor of a QuickBooks item, or Guid.Empty.
        /// </summary>
        public static Guid AyaVendorForQBItem(string QBItemID)
        {
            if (string.IsNullOrEmpty(QBItemID))
                return Guid.Empty;
            // Needs itemTable and vendorTable loaded; Rows.Find relies on the ID column being each
            // table's primary key.
            DataRow R = itemTable.Rows.Find(QBItemID);
            if (R == null || R[QDPCN_WholesalerID] == null || R[QDPCN_WholesalerID].ToString() == "")
                return Guid.Empty;
            // Looking the vendor up in the cache first means a preferred vendor that is not in the
            // vendor cache gives Guid.Empty even when a map for it exists.
            DataRow VR = vendorTable.Rows.Find(R[QDPCN_WholesalerID].ToString());
            if (VR == null)
                return Guid.Empty;
            // Only a vendor map counts; a map of another type with the same QuickBooks ID is
            // ignored.
            if (!QBOIntegration.Maps.Contains(VR[QDCN_ListID].ToString(), RootObjectTypes.Vendor))
                return Guid.Empty;
            return QBOIntegration.Maps[VR[QDCN_ListID].ToString(), RootObjectTypes.Vendor].RootObjectID;
        }

        private static void LoadQBItems()
        {
            RefreshTokens();
            if (itemTable == null)
            {
                itemTable = new DataTable("ItemsDataTable");
                itemTable.Columns.Add(QDPCN_ListID, typeof(string));
                itemTable.Columns.Add(QDPCN_Name, typeof(string));
                // The Type column stores the plug-in's own qbitemtype enum rather than the SDK's
                // ItemTypeEnum.
                itemTable.Columns.Add(QDPCN_Type, typeof(qbitemtype));
                itemTable.Columns.Add(QDPCN_DL, typeof(DateTime));
                itemTable.Columns.Add(QDPCN_SalesPrice, typeof(decimal));
                itemTable.Columns.Add(QDPCN_PurchaseCost, typeof(decimal));
                itemTable.Columns.Add(QDPCN_Description, typeof(string));
                itemTable.Columns.Add(QDPCN_Taxable, typeof(bool));
                itemTable.Columns.Add(QDPCN_TaxCode, typeof(string));
                itemTable.Columns.Add(QDPCN_WholesalerID, typeof(string));
                // The ID key lets PreFlightCheck and AyaVendorForQBItem test for and find items by
                // QuickBooks ID.
                itemTable.PrimaryKey = new DataColumn[] { itemTable.Columns[0] };
                itemTable.DefaultView.Sort = QDPCN_Name;
            }
            else
                itemTable.Clear();

            try
            {
                bool done = false;
                int pos = 0;
                var service = new QueryService<Item>(serviceContext);
                while (!done)
                {
                    // Only active items are read, in pages of up to 1000 starting at pos.
                    IList<Item> results = service.ExecuteIdsQuery("SELECT * FROM Item WHERE Active = true STARTPOSITION " + pos.ToString() + " MAXRESULTS 1000").ToList();
                    // A page with fewer than 999 rows ends the loop; otherwise the next query
                    // starts 1000 further on.
                    if (results.Count < 999)
                        done = true;
                    else
                        pos += 1000;

                    foreach (Item i in results)
                    {
                        qbitemtype t;
                        // Only items that can be sold on an invoice are cached.
                        switch (i.Type)
                        {
                            case ItemTypeEnum.Inventory: t = qbitemtype.Inventory; break;
                            case ItemTypeEnum.NonInventory: t = qbitemtype.NonInventory; break;
                            case ItemTypeEnum.Service: t = qbitemtype.Service; break;
                            case ItemTypeEnum.OtherCharge: t = qbitemtype.OtherCharge; break;
                            case ItemTypeEnum.Assembly: t = qbitemtype.Assembly; break;
                            // Any other item type is skipped and never cached.
                            default: continue;
                        }
                        // An ID already in the table is skipped; adding it again would break the
                        // primary key and throw.
                        if (itemTable.Rows.Contains(i.Id))
                            continue;
                        itemTable.Rows.Add(
                            i.Id,
                            i.Name,
                            t,
                            i.MetaData != null ? i.MetaData.LastUpdatedTime : DateTime.MinValue,
                            i.UnitPrice,
                            i.PurchaseCost,
                            i.Description ?? "",
                            i.Taxable,
                            i.SalesTaxCodeRef != null ? i.SalesTaxCodeRef.Value : "",
                            i.PrefVendorRef != null ? i.PrefVendorRef.Value : "");
                    }
                }
            }
            catch (Exception ex)
            {
                IntegrationLog.Log(Util.QBID, "Util::LoadQBItems() exception = " + CrackException(ex));
                // Rethrown after logging, so PopulateQBListCache stops and its finally closes the
                // progress window.
                throw;
            }
        }

        #endregion
    }
}
