/*
 * Adds a rate from the rate pick list to QB as a service item and checks whether a work order can
 * be invoiced there. ImportAyaRate sends one add request over a QBFC7 session, then records the
 * returned ListID in the shared itemTable and as a new integration map saved through Util.QBI.
 * ScanLinksOK walks every billable line of a work order against Util.QBI.Maps, Util.QBItems and
 * the charge-as settings in Util.QDat, so those and the client, rate and part pick lists must be
 * loaded first. Every problem found goes through AddMismatch into the caller's list, and import
 * failures go into the caller's error list.
 */
using System;
using System.Collections;
using System.Data;
namespace GarroNex.PlugIn.QBI
{
	public partial class Util
	{
		public static void ImportAyaRate(Guid RateID, GARRATO.GarroNex.BLL.RatePickList ratelist, ArrayList alErrors)
		{
			// A rate ID missing from the pick list is reported and skipped, and nothing is sent to
			// QB.
			if(!ratelist.Contains(RateID))
			{
				alErrors.Add(Resources.StringTable.GetString(43800) + RateID.ToString() + Resources.StringTable.GetString(42149));
				return;
			}
			GARRATO.GarroNex.BLL.RatePickList.RatePickListInfo rateinfo = ratelist[RateID];
			string rname = rateinfo.Name;
			// Names over 31 characters are cut to their first 31 and reported, but the import
			// still goes ahead with the shortened name.
			if(rname.Length > 31)
			{
				rname = rname.Substring(0, 31);
				alErrors.Add(Resources.StringTable.GetString(43925) + rateinfo.Name + Resources.StringTable.GetString(42326) + rname);
			}
			string rnote = rateinfo.Description;
			// A null or empty description falls back to the rate name, so the item description is
			// never blank.
			if(rnote == null || rnote=="")
				rnote = rateinfo.Name;
			if(rnote.Length > 4095)
			{
				rnote = rnote.Substring(0, 4095);
				alErrors.Add(Resources.StringTable.GetString(44091) + rnote);
			}
            // The manager is created outside the try so the catch can use it, and the two flags
            // record how far the connection got so only what was opened gets closed.
            Interop.QBFC7.QBSessionManager QBSMgr = new Interop.QBFC7.QBSessionManager();
            bool blnInsession = false;
            bool blnConnected = false;
            try
            {
                Interop.QBFC7.IMsgSetRequest requestMsgSet = getLatestMsgSetRequest(QBSMgr);
                requestMsgSet.Attributes.OnError = Interop.QBFC7.ENRqOnError.roeStop;
                Interop.QBFC7.IItemServiceAdd ServiceAdd = requestMsgSet.AppendItemServiceAddRq();
                // The row is filled now but added to itemTable only after QB returns a ListID, so
                // a failed add leaves the table unchanged.
                DataRow drQB = itemTable.NewRow();
                drQB[Resources.StringTable.GetString(8340)] = rname;
                drQB[Resources.StringTable.GetString(13737)] = qbitemtype.Service;
                drQB[Resources.StringTable.GetString(17172)] = rateinfo.Charge;
                drQB[Resources.StringTable.GetString(17183)] = rateinfo.Cost;
                drQB[Resources.StringTable.GetString(38212)] = rnote;
                drQB[Resources.StringTable.GetString(38231)] = 0;
                drQB[Resources.StringTable.GetString(38195)] = DateTime.MinValue;
                drQB[Resources.StringTable.GetString(38163)]  = "";
                // Only name, description, charge and income account go to QB; the cost is kept in
                // the local row alone.
                ServiceAdd.Name.SetValue(rname);
                ServiceAdd.ORSalesPurchase.SalesOrPurchase.Desc.SetValue(rnote);
                ServiceAdd.ORSalesPurchase.SalesOrPurchase.ORPrice.Price.SetValue(Convert.ToDouble(rateinfo.Charge));
                ServiceAdd.ORSalesPurchase.SalesOrPurchase.AccountRef.ListID.SetValue(Util.QDat.QBServiceIncomeAccountRef);
                // The connection is opened only after the whole request is built, so building
                // errors never leave a session open.
                QBSMgr.OpenConnection2("", Resources.StringTable.GetString(10000), Interop.QBFC7.ENConnectionType.ctLocalQBDLaunchUI);
                blnConnected = true;
                QBSMgr.BeginSession("", Interop.QBFC7.ENOpenMode.omDontCare);
                blnInsession = true;
                Interop.QBFC7.IMsgSetResponse responseMsgSet = QBSMgr.DoRequests(requestMsgSet);
                // The set holds a single request, so its response is at index 0.
                Interop.QBFC7.IResponse response = responseMsgSet.ResponseList.GetAt(0);
                // A non-zero status is raised as an exception so the catch below reports it with
                // the rate name.
                if (response.StatusCode != 0)
                {
                    throw new System.ApplicationException(response.StatusMessage + Resources.StringTable.GetString(38281) + response.StatusCode.ToString());
                }
                Interop.QBFC7.IItemServiceRet serviceRet = response.Detail as Interop.QBFC7.IItemServiceRet;
                string strServiceListID = serviceRet.ListID.GetValue();
                // The session and connection are closed and the flags cleared before the local
                // updates, so a failure while saving the map does not try to close them a second
                // time.
                requestMsgSet.ClearRequests();
                QBSMgr.EndSession();
                blnInsession = false;
                QBSMgr.CloseConnection();
                blnConnected = false;
                drQB[Resources.StringTable.GetString(8335)] = strServiceListID;
                itemTable.Rows.Add(drQB);
                // The map ties the rate ID to the new QB ListID, which later lets ScanLinksOK
                // treat this rate as linked; Save returns the saved object, which replaces QBI.
                GARRATO.GarroNex.BLL.IntegrationMap newmap = Util.QBI.Maps.Add(Util.QBI);
                newmap.Name = rname;
                newmap.RootObjectID = rateinfo.ID;
                newmap.RootObjectType = GARRATO.GarroNex.BLL.RootObjectTypes.Rate;
                newmap.LastSync = DateTime.Now;
                newmap.ForeignID = strServiceListID;
                QBI = (GARRATO.GarroNex.BLL.Integration)Util.QBI.Save();
            }
            catch (System.Exception ex)
            {
                if (blnInsession)
                {
                    QBSMgr.EndSession();
                }
                if (blnConnected)
                {
                    QBSMgr.CloseConnection();
                }
                // One level of inner exception is unwrapped, and its message is reported instead
                // of the wrapper's.
                System.Exception ex2 = ex.InnerException;
                if (ex2 != null)
                    ex = ex2;
                alErrors.Add(Resources.StringTable.GetString(44347) + rname + Resources.StringTable.GetString(40222) + ex.Message);
            }
		}
		static string Truncate(int maxLength, string text)
		{
			if(text == null || text=="")
				return "";
			if(text.Length <= maxLength)
				return text;
			return text.Substring(0, maxLength);
		}
		/// <summary>
		/// Returns true only when the client, every labor and travel rate and every part is linked,
		/// part prices agree, the needed charge-as items exist in QBItems and at least one line is
		/// billable. All problems are collected rather than stopping at the first. PriceOverrides
		/// holds work order part line IDs whose price check is skipped.
		/// </summary>
		public static bool ScanLinksOK(Guid WorkorderID, ArrayList MisMatches, ArrayList PriceOverrides)
		{
			bool linksOk = true;
			bool hasBillableItems = false;
			GARRATO.GarroNex.BLL.Workorder wo = GARRATO.GarroNex.BLL.Workorder.GetItem(WorkorderID);
			if(!Util.QBI.Maps.Contains(wo.ClientID))
			{
				linksOk=false;
				AddMismatch(AyaClientList[wo.ClientID].Name, wo.ClientID, GARRATO.GarroNex.BLL.RootObjectTypes.Client, MisMatchReason.NotLinkedToQB, MisMatches);
			}
			foreach(GARRATO.GarroNex.BLL.WorkorderItem wi in wo.WorkorderItems)
			{
				foreach(GARRATO.GarroNex.BLL.WorkorderItemLabor wil in wi.Labors)
				{
					hasBillableItems=true;
					// A labor line without a rate throws instead of adding a mismatch, ending the
					// whole scan.
					if(wil.ServiceRateID == Guid.Empty)
						throw new System.ApplicationException(Resources.StringTable.GetString(44444) + wo.WorkorderService.ServiceNumber.ToString() + Resources.StringTable.GetString(44479));
					if(!Util.QBI.Maps.Contains(wil.ServiceRateID))
					{
						linksOk=false;
						GARRATO.GarroNex.BLL.RatePickList.RatePickListInfo rpc = AyaRateList[wil.ServiceRateID];
						AddMismatch(rpc.Name, wil.ServiceRateID, GARRATO.GarroNex.BLL.RootObjectTypes.Rate, MisMatchReason.NotLinkedToQB, MisMatches);
					}
				}
				foreach(GARRATO.GarroNex.BLL.WorkorderItemTravel wit in wi.Travels)
				{
					hasBillableItems=true;
					if(wit.TravelRateID == Guid.Empty)
						throw new System.ApplicationException(Resources.StringTable.GetString(44444) + wo.WorkorderService.ServiceNumber.ToString() + Resources.StringTable.GetString(44733));
					if(!Util.QBI.Maps.Contains(wit.TravelRateID))
					{
						linksOk=false;
						AddMismatch(AyaRateList[wit.TravelRateID].Name, wit.TravelRateID, GARRATO.GarroNex.BLL.RootObjectTypes.Rate, MisMatchReason.NotLinkedToQB, MisMatches);
					}
				}
				foreach(GARRATO.GarroNex.BLL.WorkorderItemPart wip in wi.Parts)
				{
					hasBillableItems=true;
					// A mapped part still counts as unlinked when its ForeignID no longer matches
					// a row in QBItems.
					if(Util.QBI.Maps.Contains(wip.PartID))
					{
						DataRow findrow = Util.QBItems.Rows.Find(Util.QBI.Maps[wip.PartID].ForeignID);
						if(findrow == null)
						{
							linksOk=false;
							GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo ppli = AyaPartList[wip.PartID];
							AddMismatch(ppli.DisplayName(GlobalSettings.DefaultPartDisplayFormat), wip.PartID, GARRATO.GarroNex.BLL.RootObjectTypes.Part, MisMatchReason.NotLinkedToQB, MisMatches);
						}
						else
						{
							// Lines the caller has already accepted a price for are not compared
							// again.
							if(!PriceOverrides.Contains(wip.ID))
							{
								decimal QBPrice = (decimal)Util.QBItems.Rows.Find(Util.QBI.Maps[wip.PartID].ForeignID)[Resources.StringTable.GetString(17172)];
								string discounted = "";
								// The price is rounded before the discount is taken off, and the
								// discount amount is rounded too. For example, a price of 10.005
								// becomes 10.01, and a discount of 0.15 gives 1.5015, rounded to
								// 1.50, for a result of 8.51. That result must equal the QB price
								// exactly.
								decimal PartsPrice = decimal.Round(wip.Price, 2, MidpointRounding.AwayFromZero);
								PartsPrice = PartsPrice - decimal.Round(PartsPrice * wip.Discount,2, MidpointRounding.AwayFromZero);
								// The extra text showing the original price and discount is added
								// only when a discount applies.
								if (wip.Discount != 0)
									discounted= Resources.StringTable.GetString(44989)+ wip.Price.ToString(Resources.StringTable.GetString(1242)) + Resources.StringTable.GetString(45006) + wip.Discount.ToString(Resources.StringTable.GetString(45057)) + Resources.StringTable.GetString(45060);
								if(PartsPrice != QBPrice)
								{
									linksOk=false;
									// This entry carries both prices, the part line ID and the QB
									// ListID so the caller can act on it. Price entries are never
									// merged by AddMismatch.
									AddMismatch(Resources.StringTable.GetString(11399) + wo.WorkorderService.ServiceNumber.ToString() + discounted+ Resources.StringTable.GetString(45069) + AyaPartList[wip.PartID].DisplayName(GlobalSettings.DefaultPartDisplayFormat), wip.PartID, GARRATO.GarroNex.BLL.RootObjectTypes.Part, MisMatchReason.PriceDifferent, MisMatches, QBPrice, PartsPrice, wip.ID, Util.QBI.Maps[wip.PartID].ForeignID);
								}
							}
						}
					}
					else
					{
						linksOk=false;
						GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo ppli = AyaPartList[wip.PartID];
						AddMismatch(ppli.DisplayName(GlobalSettings.DefaultPartDisplayFormat), wip.PartID, GARRATO.GarroNex.BLL.RootObjectTypes.Part, MisMatchReason.NotLinkedToQB, MisMatches);
					}
				}
				// An outside service counts as billable only when its repair or shipping price is
				// non-zero. It then needs the configured charge-as item to exist as a key in
				// QBItems.
				if(wi.HasOutsideService && (wi.OutsideService.RepairPrice != 0 || wi.OutsideService.ShippingPrice != 0))
				{
					hasBillableItems=true;
					if(Util.QDat.OutsideServiceChargeAs == null || Util.QDat.OutsideServiceChargeAs == "" || !Util.QBItems.Rows.Contains(Util.QDat.OutsideServiceChargeAs))
					{
						linksOk=false;
						AddMismatch(Resources.StringTable.GetString(30806), Guid.Empty, GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderItemOutsideService, MisMatchReason.NotLinkedToQB, MisMatches);
					}
				}
				if(wi.HasLoans)
				{
					foreach(GARRATO.GarroNex.BLL.WorkorderItemLoan wl in wi.Loans)
					{
						// Loans with zero charges are neither billable nor checked.
						if(wl.Charges != 0)
						{
							hasBillableItems=true;
							if(Util.QDat.WorkorderItemLoanChargeAs == null || Util.QDat.WorkorderItemLoanChargeAs == "" || !Util.QBItems.Rows.Contains(Util.QDat.WorkorderItemLoanChargeAs))
							{
								linksOk=false;
								AddMismatch(Resources.StringTable.GetString(45084), Guid.Empty, GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderItemLoan, MisMatchReason.NotLinkedToQB, MisMatches);
								// All loans share one setting, so one report per work order item
								// is enough, and AddMismatch drops repeats from later items.
								break;
							}
						}
					}
				}
				if(wi.HasExpenses)
				{
					foreach(GARRATO.GarroNex.BLL.WorkorderItemMiscExpense me in wi.Expenses)
					{
						if(me.ChargeToClient)
						{
							hasBillableItems=true;
							if(Util.QDat.MiscExpenseChargeAs == null || Util.QDat.MiscExpenseChargeAs == "" || !Util.QBItems.Rows.Contains(Util.QDat.MiscExpenseChargeAs))
							{
								linksOk=false;
								AddMismatch(Resources.StringTable.GetString(45123), Guid.Empty, GARRATO.GarroNex.BLL.RootObjectTypes.WorkorderItemMiscExpense, MisMatchReason.NotLinkedToQB, MisMatches);
								break;
							}
						}
					}
				}
			}
			// The nothing-to-invoice entry appears only when no other problem was found, so it
			// never hides a missing link.
			if(linksOk)
			{
				if(!hasBillableItems)
				{
					linksOk=false;
					AddMismatch(Resources.StringTable.GetString(11399) + wo.WorkorderService.ServiceNumber.ToString() + Resources.StringTable.GetString(45168), Guid.Empty, GARRATO.GarroNex.BLL.RootObjectTypes.Nothing, MisMatchReason.NothingToInvoice, MisMatches);
				}
			}
			return linksOk;
		}
		/// <summary>
		/// Shorthand for mismatches that have no prices, part line or QB ListID, passing zeros and
		/// empty values.
		/// </summary>
		static void AddMismatch(string name, Guid rootObjectID, GARRATO.GarroNex.BLL.RootObjectTypes objectType, Util.MisMatchReason reason, ArrayList mismatches)
		{
			AddMismatch(name, rootObjectID, objectType, reason, mismatches, 0, 0,Guid.Empty, "");
		}
		static void AddMismatch(string name, Guid rootObjectID, GARRATO.GarroNex.BLL.RootObjectTypes objectType, Util.MisMatchReason reason, ArrayList mismatches, decimal qbPrice, decimal ayaPrice, Guid workorderItemPartID, string qbListID)
		{
			bool blnFound = false;
			// Only not-linked entries are merged, keyed by object ID and type. For example, one
			// rate used on three labor lines is listed once, while each price difference gets its
			// own entry.
			if(reason == MisMatchReason.NotLinkedToQB)
				foreach(MisMatch mm in mismatches)
					if(mm.RootObjectID== rootObjectID && mm.ObjectType == objectType)
					{
						blnFound = true;
						break;
					}
			if(!blnFound)
			{
				MisMatch mNew = new MisMatch();
				mNew.mName = name;
				mNew.mRootObjectID = rootObjectID;
				mNew.mObjectType = objectType;
				mNew.mReason = reason;
				mNew.mAyaPrice = ayaPrice;
				mNew.mQBPrice = qbPrice;
				mNew.mWorkorderItemPartID = workorderItemPartID;
				mNew.mQBListID = qbListID;
				mismatches.Add(mNew);
			}
		}
	}
}
