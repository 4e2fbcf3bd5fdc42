/*
 * Builds one QuickBooks invoice from a list of workorders with the QBFC7 request API, sends it,
 * and then stamps every workorder with the returned reference number. The first workorder supplies
 * the invoice-level fields: customer, template, class and print flag. Each workorder in turn adds
 * an optional header line, then charge lines for parts, labor, travel, expenses, loans and outside
 * service, then text lines built from the footer templates. The connection opens only after the
 * whole request is built, and only the first response is read. Failures are never rethrown; they
 * are added as messages to alErrors.
 */
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using GARRATO.GarroNex.BLL;
using Resources;

namespace GarroNex.PlugIn.QBI
{
	public partial class Util
	{
		/// <summary>
		/// Invoice a list of workorders into QuickBooks
		/// </summary>
		/// <param name="alWorkorders"></param>
		/// <param name="alErrors"></param>
		public static void Invoice(ArrayList alWorkorders, ArrayList alErrors)
		{
			// An empty list returns before any COM object is created, so no connection is
			// attempted and alErrors is left untouched.
			if (alWorkorders.Count == 0) return;
			// create the session manager instance
			Interop.QBFC7.QBSessionManager sessionManager = new Interop.QBFC7.QBSessionManagerClass();
			// Tracks whether BeginSession succeeded; the catch block only ends the session when
			// this is true, and closes the connection only when connected is, so failures before
			// the connection opens skip that cleanup.
			bool started = false;
			bool connected = false;
			// Every exception raised in this block is caught below and reduced to a message in
			// alErrors, including the ApplicationException for a non-zero status. Callers must
			// check alErrors to learn whether invoicing failed.
			try
			{
				// create a message set request (with no filtering)
				// to place our queries into
				Interop.QBFC7.IMsgSetRequest msgSetRequest = getLatestMsgSetRequest(sessionManager);
				// With roeContinue, QuickBooks goes on processing later requests after an error.
				// This set holds a single InvoiceAdd, so the status of the first response decides
				// success.
				msgSetRequest.Attributes.OnError = Interop.QBFC7.ENRqOnError.roeContinue;

				//Build the invoice add object
				Interop.QBFC7.IInvoiceAdd invoiceAdd = msgSetRequest.AppendInvoiceAddRq();

				// if desired also update the memo field with the user name and work order # list
				System.Text.StringBuilder sbMemo = new System.Text.StringBuilder();
				// The memo starts with a prefix and the current thread principal's name, then one
				// of two strings chosen by whether there is exactly one workorder. Service numbers
				// are appended later.
				if (QDat.SetMemoField)
				{
					sbMemo.Append(StringTable.GetString(45267) + System.Threading.Thread.CurrentPrincipal.Identity.Name);
					if(alWorkorders.Count == 1)
						sbMemo.Append(StringTable.GetString(45321));
					else
						sbMemo.Append(StringTable.GetString(45294));
				}

				// Invoice-level fields are set from the first workorder only. The ClientID of
				// later workorders is never read here, so all lines go to the first workorder's
				// customer.
				bool first = true;

				//walk list of workorders
				foreach (Guid g in alWorkorders)
				{
					// Each workorder is loaded by id here and loaded again in the posting loop
					// after the request succeeds.
					Workorder wo = Workorder.GetItem(g);

					if (first)
					{
						first = false;

						// QBI.Maps is indexed by the client's id, and its ForeignID is written as
						// the QuickBooks customer ListID.
						invoiceAdd.CustomerRef.ListID.SetValue(QBI.Maps[wo.ClientID].ForeignID);
						// A template is applied only when QVersion is at least 3 and the template
						// id is neither null nor empty.
						if (QVersion >= 3)
						{
							if (QDat.QBInvoiceTemplate != null)
							{
								if (QDat.QBInvoiceTemplate != "")
									invoiceAdd.TemplateRef.ListID.SetValue(QDat.QBInvoiceTemplate);
							}
						}

						// The class reference is set only when the stored class is not null, not
						// empty and not the TRANSACTION_CLASS_NO_CLASS_SELECTED sentinel.
						if (QDat.TransactionClass != null)
						{
							if (QDat.TransactionClass != "")
								if (QDat.TransactionClass != TRANSACTION_CLASS_NO_CLASS_SELECTED)
									invoiceAdd.ClassRef.ListID.SetValue(QDat.TransactionClass);
						}

						if (QDat.ToBePrinted)
							invoiceAdd.IsToBePrinted.SetValue(true);
					}
					else
					{
						// String 28036 is appended before every service number except the first.
						// With three workorders the memo ends "n1", separator, "n2", separator,
						// "n3".
						if (QDat.SetMemoField)
							sbMemo.Append(StringTable.GetString(28036));
					}
					if (QDat.SetMemoField)
						sbMemo.Append(wo.WorkorderService.ServiceNumber.ToString());

					// Each placeholder token from StringTable is located with IndexOf and then
					// replaced with Replace, which swaps every occurrence. The finished text
					// becomes a description-only line placed ahead of this workorder's charge
					// lines.
					if (QDat.HasInvoiceHeaderTemplate)
					{
						string lineMemo = QDat.InvoiceHeaderTemplate;

						if (lineMemo.IndexOf(StringTable.GetString(2565)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2565), wo.WorkorderService.ServiceNumber.ToString());

						if (lineMemo.IndexOf(StringTable.GetString(2482)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2482), wo.CustomerContactName);

						if (lineMemo.IndexOf(StringTable.GetString(2501)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2501), wo.CustomerReferenceNumber);

						if (lineMemo.IndexOf(StringTable.GetString(2516)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2516), wo.InternalReferenceNumber);

						if (lineMemo.IndexOf(StringTable.GetString(2535)) != -1)
						{
							// An empty ProjectID clears the token instead of looking up a name.
							// The status token below follows the same rule.
							if (wo.ProjectID == Guid.Empty)
								lineMemo = lineMemo.Replace(StringTable.GetString(2535), "");
							else
								lineMemo = lineMemo.Replace(StringTable.GetString(2535), NameFetcher.GetItem(StringTable.GetString(45346), StringTable.GetString(11205), wo.ProjectID).RecordName);
						}

						if (lineMemo.IndexOf(StringTable.GetString(2548)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2548), NameFetcher.GetItem(StringTable.GetString(45363), StringTable.GetString(11205), wo.ClientID).RecordName);

						if (lineMemo.IndexOf(StringTable.GetString(2576)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2576), wo.WorkorderService.ServiceDate.ToString());

						if (lineMemo.IndexOf(StringTable.GetString(2597)) != -1)
						{
							if (wo.WorkorderService.WorkorderStatusID == Guid.Empty)
								lineMemo = lineMemo.Replace(StringTable.GetString(2597), "");
							else
								lineMemo = lineMemo.Replace(StringTable.GetString(2597), NameFetcher.GetItem(StringTable.GetString(11172), StringTable.GetString(11205), wo.WorkorderService.WorkorderStatusID).RecordName);
						}

						if (lineMemo.IndexOf(StringTable.GetString(2610)) != -1)
							lineMemo = lineMemo.Replace(StringTable.GetString(2610), wo.Summary);

						getInvoiceLine(invoiceAdd, lineMemo);
					}

					#region Parts
					//Do parts
					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						foreach (WorkorderItemPart part in wi.Parts)
						{
							// The unit price is rounded to two places away from zero, and the
							// discount is computed on that rounded price and rounded again.
							// Example: Price 10.005 gives 10.01; Discount 0.15 gives 1.5015,
							// rounded to 1.50; the total is 8.51. The quantity is passed
							// separately as part.Quantity.
							decimal partPriceTotal = Decimal.Round(1 * part.Price, 2, MidpointRounding.AwayFromZero);
							partPriceTotal = partPriceTotal - Decimal.Round((partPriceTotal * part.Discount), 2, MidpointRounding.AwayFromZero);

							getInvoiceServiceItemLine(invoiceAdd, QBI.Maps[part.PartID].ForeignID, part.Quantity, partPriceTotal);
							string stSerial = "";
							// A serial line is added only when the part has a serial id and the
							// lookup returns non-empty text. Without a serial, stSerial stays ""
							// for the description check below.
							if (part.PartSerialID != Guid.Empty)
							{
								stSerial = PartSerial.GetSerialNumberFromPartSerialID(part.PartSerialID);
								if (stSerial != "")
									getInvoiceLine(invoiceAdd, StringTable.GetString(45378) + stSerial);
							}
							if (part.Description != "")
							{
								// The description is skipped when it equals the serial text, so
								// the same text is not added twice.
								if (stSerial != part.Description)
									getInvoiceLine(invoiceAdd, part.Description);
							}
						}
					}

					#endregion

					#region Labor
					//do labor

					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						foreach (WorkorderItemLabor labor in wi.Labors)
						{
							// Labor drawn from a service bank is still listed with its quantity,
							// but at a rate of 0. Other labor uses the Charge of its rate from
							// AyaRateList.
							if (labor.ServiceBankID != Guid.Empty)
							{
								getInvoiceServiceItemLine(invoiceAdd, QBI.Maps[labor.ServiceRateID].ForeignID, labor.ServiceRateQuantity, 0);
							}
							else
							{
								getInvoiceServiceItemLine(invoiceAdd, QBI.Maps[labor.ServiceRateID].ForeignID, labor.ServiceRateQuantity, AyaRateList[labor.ServiceRateID].Charge);
							}
						}
					}
					#endregion

					#region Travel
					//do travel

					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						// Travel has no service-bank branch and is always billed at its rate's
						// Charge.
						foreach (WorkorderItemTravel travel in wi.Travels)
							getInvoiceServiceItemLine(invoiceAdd, QBI.Maps[travel.TravelRateID].ForeignID, travel.TravelRateQuantity, AyaRateList[travel.TravelRateID].Charge);
					}
					#endregion

					#region Expenses
					//do expenses
					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						// Only expenses flagged ChargeToClient are billed, each as quantity 1 of
						// the MiscExpenseChargeAs item at ChargeAmount.
						foreach (WorkorderItemMiscExpense expense in wi.Expenses)
							if (expense.ChargeToClient)
								getInvoiceServiceItemLine(invoiceAdd, QDat.MiscExpenseChargeAs, 1, expense.ChargeAmount);
					}

					#endregion

					#region Loaners
					//loaners
					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						// Every loan is billed with no filter, so a loan with zero charges still
						// produces a line.
						foreach (WorkorderItemLoan loan in wi.Loans)
							getInvoiceServiceItemLine(invoiceAdd, QDat.WorkorderItemLoanChargeAs, 1, loan.Charges);
					}

					#endregion

					#region Outside Service
					//Outside Service
					foreach (WorkorderItem wi in wo.WorkorderItems)
					{
						if (wi.HasOutsideService)
						{
							// Shipping and repair are combined into one line, skipped only when
							// both are zero. Example: shipping 15 and repair 0 give a single line
							// of 15.
							if ((wi.OutsideService.ShippingPrice != 0) || (wi.OutsideService.RepairPrice != 0))
								getInvoiceServiceItemLine(invoiceAdd, QDat.OutsideServiceChargeAs, 1, (wi.OutsideService.ShippingPrice + wi.OutsideService.RepairPrice));
						}
					}
					#endregion

					#region WO footer details
					// Per item, the text lines follow a fixed order: item footer, unit, one per
					// labor, one per travel, outside service, one per expense, one per loan. Each
					// runs only when its own template string is not "".
					if (QDat.HasAnyInvoiceFooterTemplateFields)
					{
						foreach (WorkorderItem wi in wo.WorkorderItems)
						{
							if (QDat.InvoiceFooterTemplate != "")
							{
								string lineMemo = QDat.InvoiceFooterTemplate;
								if (lineMemo.IndexOf(StringTable.GetString(2623)) != -1)
									lineMemo = lineMemo.Replace(StringTable.GetString(2623), wi.Summary);

								if (lineMemo.IndexOf(StringTable.GetString(2652)) != -1)
									lineMemo = lineMemo.Replace(StringTable.GetString(2652), wi.TechNotes);

								if (lineMemo.IndexOf(StringTable.GetString(2693)) != -1)
								{
									// An empty TypeID clears the token. The status token further
									// down is handled the same way.
									if (wi.TypeID == Guid.Empty)
										lineMemo = lineMemo.Replace(StringTable.GetString(2693), "");
									else
										lineMemo = lineMemo.Replace(StringTable.GetString(2693), NameFetcher.GetItem(StringTable.GetString(45387), StringTable.GetString(11205), wi.TypeID).RecordName);
								}

								if (lineMemo.IndexOf(StringTable.GetString(2716)) != -1)
									lineMemo = lineMemo.Replace(StringTable.GetString(2716), wi.RequestDate.ToString());

								if (lineMemo.IndexOf(StringTable.GetString(2755)) != -1)
								{
									if (wi.WorkorderStatusID == Guid.Empty)
										lineMemo = lineMemo.Replace(StringTable.GetString(2755), "");
									else
										lineMemo = lineMemo.Replace(StringTable.GetString(2755), NameFetcher.GetItem(StringTable.GetString(11172), StringTable.GetString(11205), wi.WorkorderStatusID).RecordName);
								}

								getInvoiceLine(invoiceAdd, lineMemo);
							}

							//Unit
							if (QDat.InvoiceUnitTemplate != "")
							{
								// The unit line needs a unit on the item; items with an empty
								// UnitID add no unit line.
								if (wi.UnitID != Guid.Empty)
								{
									string lineMemo = QDat.InvoiceUnitTemplate;

									// The pick list is fetched for this one unit id, and every
									// token reads entry 0 of it.
									UnitPickList ul = UnitPickList.GetListOfOneSpecificUnit(wi.UnitID);
									if (lineMemo.IndexOf(StringTable.GetString(2782)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(2782), ul[0].UnitName());

									if (lineMemo.IndexOf(StringTable.GetString(2805)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(2805), ul[0].Serial);

									if (lineMemo.IndexOf(StringTable.GetString(2824)) != -1)
									{
										// For units that are not metered, the meter token is
										// cleared. Metered units use Unit.LastMeterReading.
										if (!ul[0].Metered)
											lineMemo = lineMemo.Replace(StringTable.GetString(2824), "");
										else
											lineMemo = lineMemo.Replace(StringTable.GetString(2824), Unit.LastMeterReading(ul[0].ID).ToString());
									}

									if (lineMemo.IndexOf(StringTable.GetString(2849)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(2849), ul[0].VendorName);

									if (lineMemo.IndexOf(StringTable.GetString(2872)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(2872), ul[0].ModelName);

									if (lineMemo.IndexOf(StringTable.GetString(2907)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(2907), ul[0].ModelNumber);

									getInvoiceLine(invoiceAdd, lineMemo);
								}
							}

							//Service
							if (QDat.InvoiceServiceTemplate != "")
							{
								// One service line is written per labor entry, each with its rate
								// name from AyaRateList and its user's name.
								if (wi.HasLabor)
								{
									foreach (WorkorderItemLabor labor in wi.Labors)
									{
										string lineMemo = QDat.InvoiceServiceTemplate;

										if (lineMemo.IndexOf(StringTable.GetString(2946)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(2946), labor.ServiceStartDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(2977)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(2977), labor.ServiceStopDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3006)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3006), labor.ServiceRateQuantity.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3114)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3114), labor.NoChargeQuantity.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3043)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3043), AyaRateList[labor.ServiceRateID].Name);

										if (lineMemo.IndexOf(StringTable.GetString(3066)) != -1)
										{
											lineMemo = lineMemo.Replace(StringTable.GetString(3066), UserPickList.GetNameOfOneSpecificUser(labor.UserID));
										}

										if (lineMemo.IndexOf(StringTable.GetString(3095)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3095), labor.ServiceDetails);

										getInvoiceLine(invoiceAdd, lineMemo);
									}
								}
							}

							//Travel
							if (QDat.InvoiceTravelTemplate != "")
							{
								if (wi.HasTravel)
								{
									// One travel line is written per travel entry, with the same
									// fields as labor plus Distance.
									foreach (WorkorderItemTravel travel in wi.Travels)
									{
										string lineMemo = QDat.InvoiceTravelTemplate;

										if (lineMemo.IndexOf(StringTable.GetString(3155)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3155), travel.TravelStartDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3184)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3184), travel.TravelStopDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3211)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3211), travel.TravelRateQuantity.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3378)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3378), travel.NoChargeQuantity.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3246)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3246), AyaRateList[travel.TravelRateID].Name);

										if (lineMemo.IndexOf(StringTable.GetString(3283)) != -1)
										{
											lineMemo = lineMemo.Replace(StringTable.GetString(3283), UserPickList.GetNameOfOneSpecificUser(travel.UserID));
										}

										if (lineMemo.IndexOf(StringTable.GetString(3310)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3310), travel.TravelDetails);

										if (lineMemo.IndexOf(StringTable.GetString(3343)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3343), travel.Distance.ToString());

										getInvoiceLine(invoiceAdd, lineMemo);
									}
								}
							}

							//OutsideService
							if (QDat.InvoiceOutsideServiceTemplate != "")
							{
								if (wi.HasOutsideService)
								{
									string lineMemo = QDat.InvoiceOutsideServiceTemplate;

									// Money values are formatted with the format string held in
									// StringTable entry 1242.
									if (lineMemo.IndexOf(StringTable.GetString(3433)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(3433), wi.OutsideService.RepairPrice.ToString(StringTable.GetString(1242)));

									if (lineMemo.IndexOf(StringTable.GetString(3462)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(3462), wi.OutsideService.ShippingPrice.ToString(StringTable.GetString(1242)));

									if (lineMemo.IndexOf(StringTable.GetString(3489)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(3489), wi.OutsideService.DateSent.ToString());

									if (lineMemo.IndexOf(StringTable.GetString(3502)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(3502), wi.OutsideService.DateReturned.ToString());

									if (lineMemo.IndexOf(StringTable.GetString(3523)) != -1)
										lineMemo = lineMemo.Replace(StringTable.GetString(3523), wi.OutsideService.Notes);

									getInvoiceLine(invoiceAdd, lineMemo);
								}
							}

							//MiscExpense
							if (QDat.InvoiceMiscExpenseTemplate != "")
							{
								if (wi.HasExpenses)
								{
									foreach (WorkorderItemMiscExpense expense in wi.Expenses)
									{
										string lineMemo = QDat.InvoiceMiscExpenseTemplate;
										if (lineMemo.IndexOf(StringTable.GetString(3538)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3538), expense.ChargeAmount.ToString(StringTable.GetString(1242)));

										if (lineMemo.IndexOf(StringTable.GetString(3557)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3557), expense.Name);

										if (lineMemo.IndexOf(StringTable.GetString(3576)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3576), expense.Description);

										if (lineMemo.IndexOf(StringTable.GetString(3603)) != -1)
										{
											lineMemo = lineMemo.Replace(StringTable.GetString(3603), UserPickList.GetNameOfOneSpecificUser(expense.UserID));
										}

										getInvoiceLine(invoiceAdd, lineMemo);
									}
								}
							}
							//Loaners
							if (QDat.InvoiceLoanItemTemplate != "")
							{
								if (wi.HasLoans)
								{
									foreach (WorkorderItemLoan loan in wi.Loans)
									{
										// One line is written per loan; the loan item's name comes
										// from NameFetcher by LoanItemID.
										string lineMemo = QDat.InvoiceLoanItemTemplate;

										if (lineMemo.IndexOf(StringTable.GetString(3629)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3629), loan.Charges.ToString(StringTable.GetString(1242)));

										if (lineMemo.IndexOf(StringTable.GetString(3616)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3616), NameFetcher.GetItem(StringTable.GetString(45424), StringTable.GetString(11205), loan.LoanItemID).RecordName);

										if (lineMemo.IndexOf(StringTable.GetString(3646)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3646), loan.OutDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3663)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3663), loan.ReturnDate.ToString());

										if (lineMemo.IndexOf(StringTable.GetString(3694)) != -1)
											lineMemo = lineMemo.Replace(StringTable.GetString(3694), loan.Notes);

										getInvoiceLine(invoiceAdd, lineMemo);
									}
								}
							}
						}
					}
					#endregion
				}
				// The memo is written only when enabled, after Truncate with a limit of 4094.
				if (QDat.SetMemoField)
				{
					// memo
					invoiceAdd.Memo.SetValue(Truncate(4094, sbMemo.ToString()));
				}
				// do the request
				sessionManager.OpenConnection2("", StringTable.GetString(10000), Interop.QBFC7.ENConnectionType.ctLocalQBDLaunchUI);
				// Each flag is set right after its call returns, so the catch block undoes exactly
				// what was opened.
				connected = true;
				sessionManager.BeginSession("", Interop.QBFC7.ENOpenMode.omDontCare);
				started = true;

				Interop.QBFC7.IMsgSetResponse msgSetResponse;
				msgSetResponse = sessionManager.DoRequests(msgSetRequest);
				// Only the first response is read; it answers the single InvoiceAdd. A non-zero
				// status throws, which skips the workorder updates below.
				Interop.QBFC7.IResponse response = msgSetResponse.ResponseList.GetAt(0);
				if (response.StatusCode != 0)
					throw new ApplicationException(response.StatusMessage + StringTable.GetString(38281) + response.StatusCode);

				//get transaction number back, it's important!
				string refNumber = "";
				// Detail is cast to an invoice result. When RefNumber is null, refNumber stays ""
				// and each workorder is saved with an empty invoice number.
				Interop.QBFC7.IInvoiceRet iir = (Interop.QBFC7.IInvoiceRet)response.Detail;
				if (iir.RefNumber != null)
				{
					refNumber = iir.RefNumber.GetValue();
				}

				msgSetRequest.ClearRequests();

				// close the session and end the connection
				sessionManager.EndSession();
				// The flags are cleared so that a failure in the posting loop does not end the
				// session or close the connection a second time.
				started = false;
				sessionManager.CloseConnection();
				connected = false;

				//Need to post that the invoice was generated
				//change WO status and set transaction number
				foreach (Guid g in alWorkorders)
				{
					// The posting loop runs only after QuickBooks has accepted the invoice. If one
					// Save throws, earlier workorders stay saved, later ones are not, and the
					// error goes to alErrors.
					Workorder wo = Workorder.GetItem(g);
					// The status changes only when PostWOStatus is not empty. Closing happens only
					// when AutoClose is set.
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
				//if this is a DLL exception then the connection failed and looks like it
				//didn't close properly too so catch it here.
				if (started)
				{
					// The session is ended before the connection is closed, the reverse of the
					// opening order.
					sessionManager.EndSession();
				}
				if (connected)
				{
					sessionManager.CloseConnection();
				}

				// The inner exception's message is used when one exists, looking one level deep
				// only, and is prefixed with string 45443.
				Exception e = ex;
				if (e.InnerException != null)
					e = ex.InnerException;
				alErrors.Add(StringTable.GetString(45443) + e.Message);
			}
		}
	}
}
