// Invoicing of work orders into QuickBooks Online (Util.Invoice), written from its caller (MainForm)
// after the same logic of the desktop QuickBooks plug-in (GarroNex.PlugIn.QBI), built with AddLineItem / AddDescItem.
using System;
using System.Collections;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;
using Intuit.Ipp.Data;
using Intuit.Ipp.DataService;

namespace GarroNex.PlugIn.QBOI
{
    public partial class Util
    {
        /// <summary>
        /// Invoice a list of workorders (of one client) into one QuickBooks invoice; every failure
        /// becomes one entry in alErrors.
        /// </summary>
        public static void Invoice(ArrayList alWorkorders, ArrayList alErrors)
        {
            // An empty list returns at once, with no invoice and no entry in alErrors.
            if (alWorkorders.Count == 0) return;
            try
            {
                // A single invoice collects the lines of every workorder in the list, in list
                // order, so the lines of each workorder follow those of the one before it.
                Intuit.Ipp.Data.Invoice inv = new Intuit.Ipp.Data.Invoice();
                List<Line> lines = new List<Line>();

                // if desired also update the memo field with the user name and work order # list
                System.Text.StringBuilder sbMemo = new System.Text.StringBuilder();
                // The memo is built up across the loop and is assigned to the invoice only after
                // every workorder has been read.
                if (QDat.SetMemoField)
                {
                    sbMemo.Append("Imported by: " + System.Threading.Thread.CurrentPrincipal.Identity.Name);
                    if (alWorkorders.Count == 1)
                        sbMemo.Append(" Workorder: ");
                    else
                        sbMemo.Append(" Workorders: ");
                }

                // The first flag ensures customer, terms, class, print, email and date are set
                // once. The ClientID of any later workorder is never read here.
                bool first = true;
                foreach (Guid g in alWorkorders)
                {
                    Workorder wo = Workorder.GetItem(g);
                    // Customer, class, terms and print / email flags come from the first workorder.
                    if (first)
                    {
                        first = false;
                        // The client must already have a mapping in QBOIntegration.Maps. Any
                        // exception thrown before the Add call lands in the catch below, so
                        // nothing is sent to QuickBooks.
                        inv.CustomerRef = new ReferenceType() { Value = QBOIntegration.Maps[wo.ClientID].ForeignID };
                        if (!string.IsNullOrEmpty(QDat.TermsDefault))
                            inv.SalesTermRef = new ReferenceType() { Value = QDat.TermsDefault };
                        if (!string.IsNullOrEmpty(QDat.TransactionClass) && QDat.TransactionClass != TRANSACTION_CLASS_NO_CLASS_SELECTED)
                            inv.ClassRef = new ReferenceType() { Value = QDat.TransactionClass };
                        if (QDat.ToBePrinted)
                        {
                            inv.PrintStatus = PrintStatusEnum.NeedToPrint;
                            inv.PrintStatusSpecified = true;
                        }
                        if (QDat.ToBeEmailed)
                        {
                            inv.EmailStatus = EmailStatusEnum.NeedToSend;
                            inv.EmailStatusSpecified = true;
                        }
                        // The transaction date is always the day of the import, not the service
                        // date of any workorder.
                        inv.TxnDate = DateTime.Today;
                        inv.TxnDateSpecified = true;
                    }
                    else if (QDat.SetMemoField)
                        sbMemo.Append(", ");
                    // For two workorders the memo reads like "Imported by: name Workorders: 101,
                    // 102", because a comma and space go before every number except the first.
                    if (QDat.SetMemoField)
                        sbMemo.Append(wo.WorkorderService.ServiceNumber.ToString());

                    // The header template is filled and added once per workorder, so it comes
                    // before that workorder's charge lines.
                    if (QDat.HasInvoiceHeaderTemplate)
                    {
                        string s = QDat.InvoiceHeaderTemplate;
                        // Each marker ends in a single digit, so no marker is a prefix of another
                        // and the order of the Fill calls does not change the result.
                        s = Fill(s, "**HEADER_FIELD_1", () => wo.WorkorderService.ServiceNumber.ToString());
                        s = Fill(s, "**HEADER_FIELD_2", () => wo.CustomerContactName);
                        s = Fill(s, "**HEADER_FIELD_3", () => wo.CustomerReferenceNumber);
                        s = Fill(s, "**HEADER_FIELD_4", () => wo.InternalReferenceNumber);
                        // An empty ProjectID fills an empty string instead of doing a name lookup.
                        s = Fill(s, "**HEADER_FIELD_5", () => wo.ProjectID == Guid.Empty ? "" : NameFetcher.GetItem(RootObjectTypes.Project, wo.ProjectID, true).RecordName);
                        s = Fill(s, "**HEADER_FIELD_6", () => NameFetcher.GetItem(RootObjectTypes.Client, wo.ClientID, true).RecordName);
                        s = Fill(s, "**HEADER_FIELD_7", () => wo.WorkorderService.ServiceDate.ToString());
                        s = Fill(s, "**HEADER_FIELD_8", () => wo.WorkorderService.WorkorderStatusID == Guid.Empty ? "" : NameFetcher.GetItem(RootObjectTypes.WorkorderStatus, wo.WorkorderService.WorkorderStatusID, true).RecordName);
                        s = Fill(s, "**HEADER_FIELD_9", () => wo.Summary);
                        AddDescItem(lines, s);
                    }

                    //Parts
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                    {
                        foreach (WorkorderItemPart part in wi.Parts)
                        {
                            // Price rounded to cents, less the discount rounded to cents, as ScanLinksOK compares it.
                            decimal partPrice = Decimal.Round(part.Price, 2, MidpointRounding.AwayFromZero);
                            partPrice = partPrice - Decimal.Round(partPrice * part.Discount, 2, MidpointRounding.AwayFromZero);
                            // The quantity is passed as it is; only the unit price is adjusted.
                            AddLineItem(lines, QBOIntegration.Maps[part.PartID].ForeignID, part.Quantity, partPrice);
                            // The serial is kept outside the if so the description test below can
                            // compare against it even when there is no serial.
                            string stSerial = "";
                            if (part.PartSerialID != Guid.Empty)
                            {
                                stSerial = PartSerial.GetSerialNumberFromPartSerialID(part.PartSerialID);
                                if (stSerial != "")
                                    AddDescItem(lines, "SN: " + stSerial);
                            }
                            // A description equal to the serial number is skipped, so the same
                            // text is not added twice.
                            if (part.Description != "" && stSerial != part.Description)
                                AddDescItem(lines, part.Description);
                        }
                    }

                    //Labor: labor from a service bank is listed at no charge
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                        foreach (WorkorderItemLabor labor in wi.Labors)
                            AddLineItem(lines, QBOIntegration.Maps[labor.ServiceRateID].ForeignID, labor.ServiceRateQuantity,
                                labor.ServiceBankID != Guid.Empty ? 0 : AyaRateList[labor.ServiceRateID].Charge);

                    //Travel
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                        foreach (WorkorderItemTravel travel in wi.Travels)
                            AddLineItem(lines, QBOIntegration.Maps[travel.TravelRateID].ForeignID, travel.TravelRateQuantity, AyaRateList[travel.TravelRateID].Charge);

                    //Expenses charged to the client
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                        foreach (WorkorderItemMiscExpense expense in wi.Expenses)
                            if (expense.ChargeToClient)
                                AddLineItem(lines, QDat.MiscExpenseChargeAs, 1, expense.ChargeAmount);

                    //Loans with a charge
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                        foreach (WorkorderItemLoan loan in wi.Loans)
                            if (loan.Charges != 0)
                                AddLineItem(lines, QDat.WorkorderItemLoanChargeAs, 1, loan.Charges);

                    //Outside service: one line of shipping plus repair
                    foreach (WorkorderItem wi in wo.WorkorderItems)
                        if (wi.HasOutsideService && (wi.OutsideService.ShippingPrice != 0 || wi.OutsideService.RepairPrice != 0))
                            AddLineItem(lines, QDat.OutsideServiceChargeAs, 1, wi.OutsideService.ShippingPrice + wi.OutsideService.RepairPrice);

                    // Footer lines for a workorder come after all of its charge lines and before
                    // the next workorder's header.
                    if (QDat.HasAnyInvoiceFooterTemplateFields)
                        AddFooterLines(lines, wo);
                }

                // The memo is cut to 4000 characters by UtilLimitLength, so a long list of
                // workorder numbers cannot exceed that length.
                if (QDat.SetMemoField)
                    inv.PrivateNote = UtilLimitLength(4000, sbMemo.ToString());
                inv.Line = lines.ToArray();

                // Tokens are refreshed just before the DataService is built from serviceContext,
                // so the Add call uses the current credentials.
                RefreshTokens();
                DataService service = new DataService(serviceContext);
                // Add returns the invoice as stored by QuickBooks. DocNumber is read from that
                // result, not from inv, and a null number is stored as an empty string.
                Intuit.Ipp.Data.Invoice result = service.Add<Intuit.Ipp.Data.Invoice>(inv);
                string refNumber = result.DocNumber ?? "";

                //change WO status, set the invoice number
                foreach (Guid g in alWorkorders)
                {
                    Workorder wo = Workorder.GetItem(g);
                    // An empty PostWOStatus leaves the status unchanged; the invoice number is set
                    // in every case.
                    if (QDat.PostWOStatus != Guid.Empty)
                        wo.WorkorderService.WorkorderStatusID = QDat.PostWOStatus;
                    wo.WorkorderService.InvoiceNumber = refNumber;
                    if (QDat.AutoClose)
                        wo.Closed = true;
                    wo.Save();
                }
            }
            catch (Exception ex)
            {
                // The log receives the full text from CrackException. The user entry gets the
                // message of the inner exception when there is one, going one level deep only.
                IntegrationLog.Log(QBID, "Util.Invoice Exception: " + CrackException(ex));
                Exception e = ex;
                if (e.InnerException != null)
                    e = ex.InnerException;
                alErrors.Add("Invoice not created: " + e.Message);
            }
        }

        /// <summary>Replaces a template field only when the template holds it.</summary>
        private static string Fill(string template, string field, Func<string> value)
        {
            // The value delegate runs only when the marker is present, so lookups such as
            // NameFetcher calls are skipped for fields the template does not use.
            if (template.IndexOf(field) == -1)
                return template;
            // Replace fills every occurrence of the marker, and a null value becomes an empty
            // string.
            return template.Replace(field, value() ?? "");
        }

        /// <summary>The per-item description lines of one workorder, from the footer templates.</summary>
        private static void AddFooterLines(List<Line> lines, Workorder wo)
        {
            // For each item the blocks are added in a fixed order: item summary, unit, each labor,
            // each travel, outside service, each expense, then each loan. Each block appears only
            // when its template is not empty.
            foreach (WorkorderItem wi in wo.WorkorderItems)
            {
                if (QDat.InvoiceFooterTemplate != "")
                {
                    string s = QDat.InvoiceFooterTemplate;
                    s = Fill(s, "**FOOTER_FIELD_1", () => wi.Summary);
                    s = Fill(s, "**FOOTER_FIELD_2", () => wi.TechNotes);
                    s = Fill(s, "**FOOTER_FIELD_3", () => wi.TypeID == Guid.Empty ? "" : NameFetcher.GetItem(RootObjectTypes.WorkorderItemType, wi.TypeID, true).RecordName);
                    s = Fill(s, "**FOOTER_FIELD_4", () => wi.RequestDate.ToString());
                    s = Fill(s, "**FOOTER_FIELD_5", () => wi.WorkorderStatusID == Guid.Empty ? "" : NameFetcher.GetItem(RootObjectTypes.WorkorderStatus, wi.WorkorderStatusID, true).RecordName);
                    AddDescItem(lines, s);
                }

                // The unit block also needs the item to have a unit, because the fields read the
                // first row of a pick list built for that one unit.
                if (QDat.InvoiceUnitTemplate != "" && wi.UnitID != Guid.Empty)
                {
                    UnitPickList ul = UnitPickList.GetListOfOneSpecificUnit(wi.UnitID);
                    string s = QDat.InvoiceUnitTemplate;
                    s = Fill(s, "**UNIT_FIELD_1", () => ul[0].UnitName());
                    s = Fill(s, "**UNIT_FIELD_2", () => ul[0].Serial);
                    // A meter reading is looked up only for metered units; otherwise the field is
                    // filled with an empty string.
                    s = Fill(s, "**UNIT_FIELD_3", () => ul[0].Metered ? Unit.LastMeterReading(ul[0].ID).ToString() : "");
                    s = Fill(s, "**UNIT_FIELD_4", () => ul[0].VendorName);
                    s = Fill(s, "**UNIT_FIELD_5", () => ul[0].ModelName);
                    s = Fill(s, "**UNIT_FIELD_6", () => ul[0].ModelNumber);
                    AddDescItem(lines, s);
                }

                if (QDat.InvoiceServiceTemplate != "" && wi.HasLabor)
                {
                    // One description line is added per labor record, so an item with three labor
                    // entries adds three filled copies of the service template.
                    foreach (WorkorderItemLabor labor in wi.Labors)
                    {
                        string s = QDat.InvoiceServiceTemplate;
                        s = Fill(s, "**SERVICE_FIELD_1", () => labor.ServiceStartDate.ToString());
                        s = Fill(s, "**SERVICE_FIELD_2", () => labor.ServiceStopDate.ToString());
                        s = Fill(s, "**SERVICE_FIELD_3", () => labor.ServiceRateQuantity.ToString());
                        // The no-charge quantity is only shown in the text; the labor charge line
                        // above is priced from ServiceRateQuantity.
                        s = Fill(s, "**SERVICE_FIELD_4", () => labor.NoChargeQuantity.ToString());
                        s = Fill(s, "**SERVICE_FIELD_5", () => AyaRateList[labor.ServiceRateID].Name);
                        s = Fill(s, "**SERVICE_FIELD_6", () => UserPickList.GetNameOfOneSpecificUser(labor.UserID));
                        s = Fill(s, "**SERVICE_FIELD_7", () => labor.ServiceDetails);
                        AddDescItem(lines, s);
                    }
                }

                if (QDat.InvoiceTravelTemplate != "" && wi.HasTravel)
                {
                    // As with labor, there is one travel line per travel record, and field 8 adds
                    // the distance, which the service template lacks.
                    foreach (WorkorderItemTravel travel in wi.Travels)
                    {
                        string s = QDat.InvoiceTravelTemplate;
                        s = Fill(s, "**TRAVEL_FIELD_1", () => travel.TravelStartDate.ToString());
                        s = Fill(s, "**TRAVEL_FIELD_2", () => travel.TravelStopDate.ToString());
                        s = Fill(s, "**TRAVEL_FIELD_3", () => travel.TravelRateQuantity.ToString());
                        s = Fill(s, "**TRAVEL_FIELD_4", () => travel.NoChargeQuantity.ToString());
                        s = Fill(s, "**TRAVEL_FIELD_5", () => AyaRateList[travel.TravelRateID].Name);
                        s = Fill(s, "**TRAVEL_FIELD_6", () => UserPickList.GetNameOfOneSpecificUser(travel.UserID));
                        s = Fill(s, "**TRAVEL_FIELD_7", () => travel.TravelDetails);
                        s = Fill(s, "**TRAVEL_FIELD_8", () => travel.Distance.ToString());
                        AddDescItem(lines, s);
                    }
                }

                if (QDat.InvoiceOutsideServiceTemplate != "" && wi.HasOutsideService)
                {
                    string s = QDat.InvoiceOutsideServiceTemplate;
                    // The "c" format uses the current culture's currency symbol and decimals, so
                    // the text can differ from the amount sent as the line price.
                    s = Fill(s, "**OUTSIDE_SERVICE_FIELD_1", () => wi.OutsideService.RepairPrice.ToString("c"));
                    s = Fill(s, "**OUTSIDE_SERVICE_FIELD_2", () => wi.OutsideService.ShippingPrice.ToString("c"));
                    s = Fill(s, "**OUTSIDE_SERVICE_FIELD_3", () => wi.OutsideService.DateSent.ToString());
                    s = Fill(s, "**OUTSIDE_SERVICE_FIELD_4", () => wi.OutsideService.DateReturned.ToString());
                    s = Fill(s, "**OUTSIDE_SERVICE_FIELD_5", () => wi.OutsideService.Notes);
                    AddDescItem(lines, s);
                }

                if (QDat.InvoiceMiscExpenseTemplate != "" && wi.HasExpenses)
                {
                    // Expense lines are written for every expense on the item, including ones not
                    // charged to the client, which never produced a charge line.
                    foreach (WorkorderItemMiscExpense expense in wi.Expenses)
                    {
                        string s = QDat.InvoiceMiscExpenseTemplate;
                        s = Fill(s, "**MISC_EXPENSE_FIELD_1", () => expense.ChargeAmount.ToString("c"));
                        s = Fill(s, "**MISC_EXPENSE_FIELD_2", () => expense.Name);
                        s = Fill(s, "**MISC_EXPENSE_FIELD_3", () => expense.Description);
                        s = Fill(s, "**MISC_EXPENSE_FIELD_4", () => UserPickList.GetNameOfOneSpecificUser(expense.UserID));
                        AddDescItem(lines, s);
                    }
                }

                if (QDat.InvoiceLoanItemTemplate != "" && wi.HasLoans)
                {
                    // Loan lines cover every loan on the item, including loans with zero charges
                    // that were skipped as charge lines.
                    foreach (WorkorderItemLoan loan in wi.Loans)
                    {
                        string s = QDat.InvoiceLoanItemTemplate;
                        s = Fill(s, "**LOAN_ITEM_FIELD_1", () => loan.Charges.ToString("c"));
                        s = Fill(s, "**LOAN_ITEM_FIELD_2", () => NameFetcher.GetItem(RootObjectTypes.LoanItem, loan.LoanItemID, true).RecordName);
                        s = Fill(s, "**LOAN_ITEM_FIELD_3", () => loan.OutDate.ToString());
                        s = Fill(s, "**LOAN_ITEM_FIELD_4", () => loan.ReturnDate.ToString());
                        s = Fill(s, "**LOAN_ITEM_FIELD_5", () => loan.Notes);
                        AddDescItem(lines, s);
                    }
                }
            }
        }
    }
}
