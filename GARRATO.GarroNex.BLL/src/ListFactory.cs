/*
 * Maps a list name string to the static Get method of the matching list type, passing the filter,
 * record limit and optional ID list through unchanged. The result is returned as object, so
 * callers must cast it to the type they asked for. Before dispatch, an empty ID list is normalized
 * to null. In Lite mode the user list is limited to the single lite user. An unknown name raises
 * an exception instead of returning null.
 */
using System;
using System.Collections.Generic;

namespace GARRATO.GarroNex.BLL
{
    public sealed class ListFactory
    {
        /// <summary>
        /// Shorthand for calls that do not restrict by ID; passes null as the ID list.
        /// </summary>
        public static object GetList(string key, string filter, int maxrecords)
        {
            return GetList(key, filter, maxrecords, null);
        }

        /// <summary>
        /// Each case passes the same three arguments on, so adding a list type only needs a new
        /// case whose key string callers will use.
        /// </summary>
        public static object GetList(string key, string filter, int maxrecords, List<Guid> idlist)
        {//In the lite version only the single lite user is returned for the user list
            // An empty list and null mean the same thing here. For example, a caller passing new
            // List<Guid>() reaches every Get below with null, never with a zero-length list.
            if (idlist != null && idlist.Count == 0)
                idlist = null;
            // String switch matching is ordinal and case-sensitive, so "clientlist" does not match
            // "ClientList". A null key matches no case and falls through to the exception below.
            switch (key)
            {
                case "ClientList":
                    return ClientList.Get(filter, maxrecords, idlist);

                case "ClientListDetailed":
                    return ClientListDetailed.Get(filter, maxrecords, idlist);

                case "HeadOfficeList":
                    return HeadOfficeList.Get(filter, maxrecords, idlist);

                case "HeadOfficeListDetailed":
                    return HeadOfficeListDetailed.Get(filter, maxrecords, idlist);

                case "ContractList":
                    return ContractList.Get(filter, maxrecords, idlist);

                case "ProjectList":
                    return ProjectList.Get(filter, maxrecords, idlist);

                case "ClientServiceRequestList":
                    return ClientServiceRequestList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceList":
                    return WorkorderServiceList.Get(filter, maxrecords, idlist);

                // Some keys differ from the type they dispatch to. "WorkorderServiceDetailed"
                // here, and the other "...Detailed" keys whose types end in ReportData, return
                // report data objects.
                case "WorkorderServiceDetailed":
                    return WorkorderServiceDetailedReportData.Get(filter, maxrecords, idlist);

                case "WorkorderServiceItemList":
                    return WorkorderServiceItemList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceScheduledUserList":
                    return WorkorderServiceScheduledUserList.Get(filter, maxrecords, idlist);

                case "WorkorderServicePartList":
                    return WorkorderServicePartList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceLaborList":
                    return WorkorderServiceLaborList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceTravelList":
                    return WorkorderServiceTravelList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceLoanList":
                    return WorkorderServiceLoanList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceExpenseList":
                    return WorkorderServiceExpenseList.Get(filter, maxrecords, idlist);

                case "WorkorderServiceCustomList":
                    return WorkorderServiceCustomList.Get(filter, maxrecords, idlist);

                case "TemplateServiceList":
                    return TemplateServiceList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteList":
                    return WorkorderQuoteList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteDetailed":
                    return WorkorderQuoteDetailedReportData.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteItemList":
                    return WorkorderQuoteItemList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteScheduledUserList":
                    return WorkorderQuoteScheduledUserList.Get(filter, maxrecords, idlist);

                case "WorkorderQuotePartList":
                    return WorkorderQuotePartList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteLaborList":
                    return WorkorderQuoteLaborList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteTravelList":
                    return WorkorderQuoteTravelList.Get(filter, maxrecords, idlist);

                case "WorkorderQuoteCustomList":
                    return WorkorderQuoteCustomList.Get(filter, maxrecords, idlist);

                case "TemplateQuoteList":
                    return TemplateQuoteList.Get(filter, maxrecords, idlist);

                case "WorkorderPMList":
                    return WorkorderPMList.Get(filter, maxrecords, idlist);

                case "WorkorderPMDetailed":
                    return WorkorderPMDetailedReportData.Get(filter, maxrecords, idlist);

                case "WorkorderPMItemList":
                    return WorkorderPMItemList.Get(filter, maxrecords, idlist);

                case "WorkorderPMScheduledUserList":
                    return WorkorderPMScheduledUserList.Get(filter, maxrecords, idlist);

                case "WorkorderPMPartList":
                    return WorkorderPMPartList.Get(filter, maxrecords, idlist);

                case "WorkorderPMLaborList":
                    return WorkorderPMLaborList.Get(filter, maxrecords, idlist);

                case "WorkorderPMTravelList":
                    return WorkorderPMTravelList.Get(filter, maxrecords, idlist);

                case "WorkorderPMCustomList":
                    return WorkorderPMCustomList.Get(filter, maxrecords, idlist);

                case "TemplatePreventiveMaintenanceList":
                    return TemplatePreventiveMaintenanceList.Get(filter, maxrecords, idlist);

                case "PartList":
                    return PartList.Get(filter, maxrecords, idlist);

                case "PurchaseOrderList":
                    return PurchaseOrderList.Get(filter, maxrecords, idlist);

                case "PurchaseOrderListDetailed":
                    return PurchaseOrderListDetailed.Get(filter, maxrecords, idlist);

                case "PurchaseOrderDetailed":
                    return PurchaseOrderDetailedReportData.Get(filter, maxrecords, idlist);

                case "PurchaseOrderReceiptList":
                    return PurchaseOrderReceiptList.Get(filter, maxrecords, idlist);

                case "PurchaseOrderReceiptListDetailed":
                    return PurchaseOrderReceiptListDetailed.Get(filter, maxrecords, idlist);

                case "PartInventoryAdjustmentList":
                    return PartInventoryAdjustmentList.Get(filter, maxrecords, idlist);

                case "PartInventoryAdjustmentListDetailed":
                    return PartInventoryAdjustmentListDetailed.Get(filter, maxrecords, idlist);

                case "PartInventoryAdjustmentDetailed":
                    return PartInventoryAdjustmentDetailedReportData.Get(filter, maxrecords, idlist);

                case "PartWarehouseInventoryList":
                    return PartWarehouseInventoryList.Get(filter, maxrecords, idlist);

                case "WorkorderItemPartRequestList":
                    return WorkorderItemPartRequestList.Get(filter, maxrecords, idlist);

                case "UnitList":
                    return UnitList.Get(filter, maxrecords, idlist);

                case "UnitModelList":
                    return UnitModelList.Get(filter, maxrecords, idlist);

                case "LoanItemList":
                    return LoanItemList.Get(filter, maxrecords, idlist);

                case "VendorList":
                    return VendorList.Get(filter, maxrecords, idlist);

                case "VendorListDetailed":
                    return VendorListDetailed.Get(filter, maxrecords, idlist);

                case "SearchResultList":
                    return SearchResultList.Get(filter, maxrecords, idlist);

                case "MemoList":
                    return MemoList.Get(filter, maxrecords, idlist);

                case "ScheduleMarkerList":
                    return ScheduleMarkerList.Get(filter, maxrecords, idlist);

                case "UserList":
                    // In Lite mode any ID list the caller gave is replaced by one holding only
                    // User.LiteUserID. A non-empty list passed in is the caller's own object, so
                    // it is cleared and refilled in place. An empty one was already turned to null
                    // above, so a new list is made instead.
                    if (AyaBizUtils.Lite)
                    {
                        if (idlist == null)
                            idlist = new List<Guid>();
                        else
                            idlist.Clear();
                        idlist.Add(User.LiteUserID);
                    }
                    // Outside Lite mode the filter, limit and ID list reach UserList unchanged.
                    return UserList.Get(filter, maxrecords, idlist);

                case "ReportList":
                    return ReportList.Get(filter, maxrecords, idlist);

                case "AyaFileList":
                    return AyaFileList.Get(filter, maxrecords, idlist);

                case "ScheduleMarkerListAllUsers":
                    return ScheduleMarkerListAllUsers.Get(filter, maxrecords, idlist);


                // The key appears in the message. For example, key "Foo" gives "ListFactory -
                // list: Foo Not recognized".
                default:
                    throw new ApplicationException("ListFactory - list: " + key + " Not recognized");
            }

        }

    }
}
