using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using System.Globalization;
using System.Reflection;
using System.Data;
using Intuit.Ipp.Core;
using Intuit.Ipp.Data;
using Intuit.Ipp.DataService;
using Intuit.Ipp.OAuth2PlatformClient;
using Intuit.Ipp.QueryFilter;

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {


        /// <summary>
        /// Reasons a linked object or line could not be invoiced as-is; a NothingToInvoice entry
        /// carries no price comparison.
        /// </summary>
        public enum MisMatchReason
        {
            NotLinkedToQB,
            PriceDifferent,
            NothingToInvoice,
        }
        /// <summary>
        /// One problem found while preparing an invoice. The m-prefixed fields are public so
        /// callers fill them directly; the properties only read them back.
        /// </summary>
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


        private static void AddDescItem(List<Line> lines, string p)
        {
            if (string.IsNullOrEmpty(p))
                return;
            //Using 4000 as that is supposed to be the MAX, but it seems to fail with AIDescription if string is >= 4000, and we write our own lines so
            //it should be OK to break after 4000 to match what's recorded in AIDescription if it's > 4000
            //with this code we will put > 4000 on the end of the invoice but only up to 4000 in the ai* tables
            List<String> txts = new List<String>();
            // Splits the text into chunks of at most 4000 characters, e.g. 9500 characters become
            // 4000, 4000 and 1500, each on its own description line.
            while (p.Length > 4000)
            {
                txts.Add(p.Substring(0, 4000));
                p = p.Remove(0, 4000);
            }
            // Skips an empty tail when the length is an exact multiple of 4000, so no blank
            // description line is added.
            if (p.Length > 0)
                txts.Add(p);

            foreach (String s in txts)
            {
                Line dline = new Line();
                dline.Description = s;
                dline.DetailType = LineDetailTypeEnum.DescriptionOnly;
                dline.DetailTypeSpecified = true;
                lines.Add(dline);
            }

        }

        private static void AddLineItem(List<Line> Lines, string QBListID, decimal Quantity, decimal LinePrice, string Description = "")
        {

            Line l = new Line();
            //Sales item line
            l.Amount = LinePrice * Quantity;//Even for sales types, price has to be per total
            l.AmountSpecified = true;
            // Throws if the list ID is not a row key in itemTable, because the indexers below are applied
            // to a null row.
            DataRow drQBItemData = itemTable.Rows.Find(QBListID);
            if (!string.IsNullOrWhiteSpace(Description))
                l.Description = Description;
            else
                l.Description = drQBItemData["Description"].ToString();

            //If US homebase then NON or TAX otherwise the item's own tax code
            string AyaTaxCode = string.Empty;
            // For a USA company each line only gets the codes TAX or NON, chosen by the item's
            // taxable flag, instead of the item's own tax code.
            if (QCountry == "USA")
            {
                AyaTaxCode = "NON";
                if ((bool)drQBItemData["taxable"])
                {
                    AyaTaxCode = "TAX";
                }
            }
            else
            {
                AyaTaxCode = drQBItemData["TaxCode"].ToString();
            }



            //Item / prospect lines

            //line item
            l.DetailType = LineDetailTypeEnum.SalesItemLineDetail;
            l.DetailTypeSpecified = true;

            //TransactionClass
            ReferenceType cl = null;
            // ClassRef stays null, leaving the line unclassed, when no class was chosen or the "no
            // class" marker is set.
            if (QDat.TransactionClass != null && QDat.TransactionClass != Util.TRANSACTION_CLASS_NO_CLASS_SELECTED)
            {
                cl = new ReferenceType();
                cl.Value = QDat.TransactionClass;
            }

            
            l.AnyIntuitObject = new SalesItemLineDetail
            {
                Qty = Quantity,
                QtySpecified = true,
                ItemRef = new ReferenceType
                {
                    Value = QBListID
                },
                AnyIntuitObject = LinePrice,
                ItemElementName = ItemChoiceType.UnitPrice,
                TaxCodeRef = new ReferenceType
                {
                   Value = AyaTaxCode
                },
                ClassRef = cl
            };

            Lines.Add(l);
        }


      

        public static void ChangeQBItemPrice(string QBListID, decimal NewPrice)
        {
            // Throws if the list ID is not cached in QBItems; only inventory items get past the
            // switch below.
            qbitemtype AyaTypeID = (qbitemtype)QBItems.Rows.Find(QBListID)["ItemType"];

            switch (AyaTypeID)
            {
                case qbitemtype.Inventory:
                    break;//OK to change price of an inventory item
                default:
                    DialogResult dbg = MessageBox.Show("DEBUG: Cannot change price of QB item type " + AyaTypeID.ToString());
                    return;
            }

            try
            {
                //Get the current sync token
                String SyncToken = GetInventoryItemSyncToken(QBListID);
                // An empty token means the item was not found at the accounting service, so no
                // update is sent.
                if (string.IsNullOrEmpty(SyncToken))
                {
                    DialogResult dbg = MessageBox.Show("DEBUG: GetInventoryItemSyncToken returned empty value, tell Robin");
                    return;
                }
                // Add the Sync Token , Id and Set Sparse to True
                // To perform a sparse update, refer to sparse update section in the documentation [https://developer.intuit.com/docs/0100_quickbooks_online/0100_essentials/000300_references/0120_entities/item]
                Item itemToBeUpdated = new Item
                {
                    sparse = true,
                    sparseSpecified = true,
                    Id = QBListID,
                    SyncToken = SyncToken,
                    UnitPrice = NewPrice
                };
                RefreshTokens();
                DataService service = new DataService(serviceContext);
                Item serviceResult = service.Update<Item>(itemToBeUpdated);
                // The cached price is updated only after Update returns without throwing, so a
                // failed call leaves the cache alone.
                QBItems.Rows.Find(QBListID)["Retail"] = NewPrice;
            }
            catch (System.Exception ex)
            {
                IntegrationLog.Log(QBID, "Util.ChangeQBItemPrice Exception: " + Util.CrackException(ex));
                // Rethrown after logging so the caller still sees the failure.
                throw;
            }


        }

        public static string GetInventoryItemSyncToken(string QBListID)
        {
            try
            {
                //Query and filter on the id to get the sync token
                RefreshTokens();
                //Construct query
                QueryService<Item> itemQueryService = new QueryService<Item>(serviceContext);
                // Backslashes are escaped before single quotes so the quote escapes are not
                // doubled, keeping the ID inside the quoted query literal.
                string safeListID = (QBListID ?? string.Empty).Replace("\\", "\\\\").Replace("'", "\\'");
                var itemsArray =
                    itemQueryService.ExecuteIdsQuery(
                        "SELECT Id,SyncToken FROM Item WHERE Id = '" + safeListID + "'", QueryOperationType.query).ToList();

                // Only the first match is used; no match returns an empty string rather than null.
                if (itemsArray.Count >= 1)
                {

                    return itemsArray[0].SyncToken;
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (System.Exception ex)
            {
                IntegrationLog.Log(QBID, "Util.GetInventoryItemSyncToken Exception: " + CrackException(ex));
                throw;
            }

        }

        //Convert string to double, falling back to the invariant culture if the current culture can't parse it
        public static double SafeToDouble(string s)
        {
            // Null or empty text counts as zero instead of a parse error.
            if (string.IsNullOrEmpty(s))
            {
                return 0;
            }

            // Handle possibility that we have a binary zero terminator.
            if (s.Contains("\0"))
            {
                // Removes embedded NUL characters, which would make both parse attempts fail.
                s = s.Replace("\0", "");
            }

            double val = 0.0f;
            // Tries the current culture first, then the invariant culture, so "1234.56" still
            // parses where the comma is the decimal separator.
            if (!double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out val))
            {
                try
                {
                    val = Convert.ToDouble(s, CultureInfo.InvariantCulture);
                }
                catch (System.FormatException)
                {
                    CopyableMessageBox dbg = new CopyableMessageBox("DEBUG: A QBO data element did not contain a valid number in an expected place, string is \"" + s + "\", take a snapshot and tell Robin");
                    DialogResult res = dbg.ShowDialog();
                    // Thrown after the dialog closes, so the caller must handle [QBI004].
                    throw new ApplicationException("[QBI004] Got invalid number from QB: " + s);

                }
            }

            return val;
        }

        //If there are any pending data changes saves the data back to the integration object
        public static void SaveQBIData()
        {
            if (QDat.IsDirty)
            {
                QBOIntegration.AIObject = QDat.XMLData;
                // Save returns a new object, so the reference has to be replaced with the one
                // returned.
                QBOIntegration = (Integration)QBOIntegration.Save();
                // Cleared only after Save returns; if Save throws, the data stays dirty and will
                // be saved again next time.
                QDat.IsDirty = false;
            }
        }


        public struct Address
        {
            public string DeliveryAddress;
            public string City;
            public string StateProv;
            public string Country;
            public string Postal;
        }


        #region QuickBooks tokens and service context

        public enum pfstat { OK, Failed, Cancel };
        public enum qbitemtype { Inventory, NonInventory, Service, OtherCharge, Assembly };


        #endregion //end QuickBooks tokens and service context
    }



}
