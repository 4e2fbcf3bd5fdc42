// The part of the QuickBooks desktop plug-in's Util that the other parts use and no file held:
// its nested types, invoice line builders, item price change and small helpers. Written from the
// callers in GarroNex.PlugIn.QBI and from the twin parts of GarroNex.PlugIn.QBOI's Util (QBOI namespace, Intuit types: not linkable).
using System;
using System.Globalization;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using Interop.QBFC7;

namespace GarroNex.PlugIn.QBI
{
    public partial class Util
    {
        public enum pfstat { OK, Failed, Cancel };
        public enum qbitemtype { Inventory, NonInventory, Service, OtherCharge, Assembly };

        /// <summary>Reasons a work order can't be invoiced as it is.</summary>
        public enum MisMatchReason
        {
            NotLinkedToQB,
            PriceDifferent,
            NothingToInvoice,
        }

        /// <summary>One problem found by ScanLinksOK; callers fill the m-fields directly.</summary>
        public struct MisMatch
        {
            public Guid RootObjectID { get { return mRootObjectID; } }
            public RootObjectTypes ObjectType { get { return mObjectType; } }
            public string Name { get { return mName; } }
            public MisMatchReason Reason { get { return mReason; } }
            public decimal AyaPrice { get { return mAyaPrice; } }
            public decimal QBPrice { get { return mQBPrice; } }
            public Guid WorkorderItemPartID { get { return mWorkorderItemPartID; } }
            public string QBListID { get { return mQBListID; } }

            public Guid mRootObjectID;
            public RootObjectTypes mObjectType;
            public string mName;
            public MisMatchReason mReason;
            public decimal mAyaPrice;
            public decimal mQBPrice;
            public Guid mWorkorderItemPartID;
            public string mQBListID;
        }

        /// <summary>A QuickBooks address as kept in the customer and vendor caches.</summary>
        public struct Address
        {
            public string DeliveryAddress;
            public string City;
            public string StateProv;
            public string Country;
            public string Postal;
        }

        /// <summary>Adds a description-only line to the invoice.</summary>
        private static void getInvoiceLine(IInvoiceAdd invoiceAdd, string description)
        {
            IInvoiceLineAdd line = invoiceAdd.ORInvoiceLineAddList.Append().InvoiceLineAdd;
            line.Desc.SetValue(Truncate(4095, description));
        }

        /// <summary>
        /// Adds a line for a QuickBooks item. A zero price sends the quantity alone so QuickBooks
        /// uses the item's own rate; otherwise the rate and the line amount are sent.
        /// </summary>
        private static void getInvoiceServiceItemLine(IInvoiceAdd invoiceAdd, string itemListID, decimal quantity, decimal price)
        {
            IInvoiceLineAdd line = invoiceAdd.ORInvoiceLineAddList.Append().InvoiceLineAdd;
            line.ItemRef.ListID.SetValue(itemListID);
            line.Quantity.SetValue((double)quantity);
            if (price != 0)
            {
                line.ORRatePriceLevel.Rate.SetValue((double)price);
                line.Amount.SetValue((double)decimal.Round(quantity * price, 2, MidpointRounding.AwayFromZero));
            }
        }

        /// <summary>
        /// Returns the current EditSequence of one inventory item, which a modify request must
        /// send back; empty when the item is not found.
        /// </summary>
        public static string GetInventoryItemEditSequence(string itemListID)
        {
            string editSequence = "";
            QBSessionManager sessionManager = new QBSessionManagerClass();
            bool sessionBegun = false;
            bool connected = false;
            try
            {
                IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
                requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue;

                IItemInventoryQuery itemQueryRq = requestMsgSet.AppendItemInventoryQueryRq();
                itemQueryRq.IncludeRetElementList.Add("EditSequence");
                itemQueryRq.ORListQuery.ListIDList.Add(itemListID);

                sessionManager.OpenConnection2("", "GarroNex QBIntegration", ENConnectionType.ctLocalQBDLaunchUI);
                connected = true;
                sessionManager.BeginSession("", ENOpenMode.omDontCare);
                sessionBegun = true;

                IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
                IResponse response = responseMsgSet.ResponseList.GetAt(0);
                if (response.StatusCode > 499)
                    throw new ApplicationException(response.StatusMessage + "\r\n\r\n" + "Error code:" + response.StatusCode);
                if (response.StatusCode == 0)
                {
                    IItemInventoryRetList retList = response.Detail as IItemInventoryRetList;
                    if (retList != null && retList.Count != 0 && retList.GetAt(0) != null)
                        editSequence = retList.GetAt(0).EditSequence.GetValue();
                }

                sessionManager.EndSession();
                sessionBegun = false;
                sessionManager.CloseConnection();
                connected = false;
            }
            catch (Exception ex)
            {
                IntegrationLog.Log(QBID, "Problem with GetInventoryItemEditSequence " + ex.Message);
                if (sessionBegun)
                {
                    sessionManager.EndSession();
                }
                if (connected)
                {
                    sessionManager.CloseConnection();
                }
                throw;
            }
            return editSequence;
        }

        /// <summary>
        /// Sets a new sales price on an inventory item in QuickBooks and in the item cache. Only
        /// inventory items may be changed.
        /// </summary>
        public static void ChangeQBItemPrice(string QBListID, decimal NewPrice)
        {
            System.Data.DataRow dr = QBItems.Rows.Find(QBListID);
            qbitemtype itemType = (qbitemtype)dr[Resources.StringTable.GetString(13737)];
            if (itemType != qbitemtype.Inventory)
            {
                MessageBox.Show("Cannot change price of QB item type " + itemType.ToString());
                return;
            }

            QBSessionManager sessionManager = new QBSessionManagerClass();
            bool sessionBegun = false;
            bool connected = false;
            try
            {
                string editSequence = GetInventoryItemEditSequence(QBListID);
                if (string.IsNullOrEmpty(editSequence))
                {
                    MessageBox.Show("The item was not found in QuickBooks.");
                    return;
                }

                IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(sessionManager);
                requestMsgSet.Attributes.OnError = ENRqOnError.roeStop;
                IItemInventoryMod itemMod = requestMsgSet.AppendItemInventoryModRq();
                itemMod.ListID.SetValue(QBListID);
                itemMod.EditSequence.SetValue(editSequence);
                itemMod.SalesPrice.SetValue((double)NewPrice);

                sessionManager.OpenConnection2("", Resources.StringTable.GetString(10000), ENConnectionType.ctLocalQBDLaunchUI);
                connected = true;
                sessionManager.BeginSession("", ENOpenMode.omDontCare);
                sessionBegun = true;

                IMsgSetResponse responseMsgSet = sessionManager.DoRequests(requestMsgSet);
                IResponse response = responseMsgSet.ResponseList.GetAt(0);
                if (response.StatusCode != 0)
                    throw new ApplicationException(response.StatusMessage + Resources.StringTable.GetString(38281) + response.StatusCode);

                sessionManager.EndSession();
                sessionBegun = false;
                sessionManager.CloseConnection();
                connected = false;

                // The cache follows only after QuickBooks took the change.
                dr[Resources.StringTable.GetString(17172)] = NewPrice;
            }
            catch (Exception ex)
            {
                if (sessionBegun)
                {
                    sessionManager.EndSession();
                }
                if (connected)
                {
                    sessionManager.CloseConnection();
                }
                IntegrationLog.Log(QBID, "Util.ChangeQBItemPrice Exception: " + CrackException(ex));
                throw;
            }
        }

        /// <summary>Saves pending changes of the settings back to the integration object.</summary>
        public static void SaveQBIData()
        {
            if (QDat.IsDirty)
            {
                QBI.AIObject = QDat.XMLData;
                QBI = (Integration)QBI.Save();
                QDat.IsDirty = false;
            }
        }

        /// <summary>The innermost exception's message, with its stack trace.</summary>
        public static string CrackException(Exception ex)
        {
            while (ex.InnerException != null) { ex = ex.InnerException; }
            return ex.Message + "\r\nSTACK:" + ex.StackTrace;
        }

        /// <summary>
        /// Logs an exception of a long operation and shows it in a copyable box: the message says
        /// what was being done, the caption titles the box.
        /// </summary>
        public static void CrackDisplayAndIntegrationLogException(Exception ex, string message, string caption)
        {
            string cracked = CrackException(ex);
            IntegrationLog.Log(QBID, message + " " + cracked);
            CopyableMessageBox box = new CopyableMessageBox(message + "\r\n\r\n" + cracked);
            box.Text = caption;
            box.ShowDialog();
            box.Dispose();
        }

        /// <summary>
        /// Converts text from QuickBooks to a double: empty is zero; the current culture is tried
        /// first, then the invariant one.
        /// </summary>
        public static double SafeToDouble(string s)
        {
            if (string.IsNullOrEmpty(s))
                return 0;
            if (s.Contains("\0"))
                s = s.Replace("\0", "");
            double val;
            if (!double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out val))
            {
                try
                {
                    val = Convert.ToDouble(s, CultureInfo.InvariantCulture);
                }
                catch (FormatException)
                {
                    throw new ApplicationException("Got invalid number from QB: " + s);
                }
            }
            return val;
        }
    }
}
