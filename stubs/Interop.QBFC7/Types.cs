// Stand-in for the types of Interop.QBFC7 (QuickBooks desktop's request/response SDK), written from the
// calls of GarroNex.PlugIn.QBI. Only the members the plug-in uses are declared. No class implements
// these interfaces: QBView (QBView.cs) serves each of them over the request/response data, and
// QBCompany (QBSessionManager.cs) answers the requests from its in-memory lists.
using System;

namespace Interop.QBFC7
{
    public enum ENConnectionType { ctUnknown, ctLocalQBD, ctRemoteQBD, ctLocalQBDLaunchUI, ctRemoteQBOE }
    public enum ENOpenMode { omSingleUser, omMultiUser, omDontCare }
    public enum ENRqOnError { roeStop, roeContinue, roeRollback }
    public enum ENActiveStatus { asActiveOnly, asInactiveOnly, asAll }
    public enum ENTemplateType { ttCreditMemo, ttEstimate, ttInvoice, ttPurchaseOrder, ttSalesOrder, ttSalesReceipt }
    /// <summary>
    /// Only five item kinds are listed here, while QBFC's ENORItemRet also has members for
    /// discount, fixed asset, group, payment, sales tax, sales tax group and subtotal items, so
    /// items of those kinds have no value in this stub.
    /// </summary>
    public enum ENORItemRet { orirItemServiceRet, orirItemInventoryRet, orirItemNonInventoryRet, orirItemOtherChargeRet, orirItemInventoryAssemblyRet }
    /// <summary>
    /// Unlike QBFC's ENAccountType, this enum has no member for non-posting accounts, so such an
    /// account has no value in this stub.
    /// </summary>
    public enum ENAccountType
    {
        atAccountsPayable, atAccountsReceivable, atBank, atCostOfGoodsSold, atCreditCard, atEquity, atExpense,
        atFixedAsset, atIncome, atLongTermLiability, atOtherAsset, atOtherCurrentAsset, atOtherCurrentLiability,
        atOtherExpense, atOtherIncome
    }

    // ---- values ----
    public interface IQBValueBase { }
    public interface IQBValue<T> : IQBValueBase
    {
        void SetValue(T val);
        T GetValue();
        bool IsSet();
        string GetAsString();
    }
    public interface IQBStringType : IQBValue<string> { }
    public interface IQBIDType : IQBValue<string> { }
    public interface IQBPriceType : IQBValue<double> { }
    public interface IQBQuanType : IQBValue<double> { }
    public interface IQBAmountType : IQBValue<double> { }
    public interface IQBBoolType : IQBValue<bool> { }
    public interface IQBDateTimeType : IQBValue<DateTime> { }
    public interface IQBENActiveStatusType : IQBValue<ENActiveStatus> { }
    public interface IQBENTemplateTypeType : IQBValue<ENTemplateType> { }
    public interface IQBENAccountTypeType : IQBValue<ENAccountType> { }

    // ---- lists ----
    public interface IQBListBase { }
    public interface IQBList<T> : IQBListBase
    {
        int Count { get; }
        T GetAt(int index);
    }
    public interface IBSTRList : IQBList<string> { void Add(string val); }

    // ---- message sets ----
    public interface IMsgSetRequestAttributes { ENRqOnError OnError { get; set; } }
    public interface IMsgSetRequest
    {
        IMsgSetRequestAttributes Attributes { get; }
        void ClearRequests();
        ICompanyQuery AppendCompanyQueryRq();
        IAccountQuery AppendAccountQueryRq();
        IClassQuery AppendClassQueryRq();
        ITemplateQuery AppendTemplateQueryRq();
        ITermsQuery AppendTermsQueryRq();
        ICustomerQuery AppendCustomerQueryRq();
        ICustomerAdd AppendCustomerAddRq();
        ICustomerMod AppendCustomerModRq();
        IVendorQuery AppendVendorQueryRq();
        IVendorAdd AppendVendorAddRq();
        IItemQuery AppendItemQueryRq();
        IItemInventoryQuery AppendItemInventoryQueryRq();
        IItemInventoryAdd AppendItemInventoryAddRq();
        IItemInventoryMod AppendItemInventoryModRq();
        IItemServiceAdd AppendItemServiceAddRq();
        IInvoiceAdd AppendInvoiceAddRq();
    }
    public interface IMsgSetResponse { IResponseList ResponseList { get; } }
    public interface IResponseList : IQBList<IResponse> { }
    public interface IResponse
    {
        int StatusCode { get; }
        string StatusMessage { get; }
        string StatusSeverity { get; }
        object Detail { get; }
    }

    // ---- shared elements ----
    public interface IQBBaseRef { IQBIDType ListID { get; } IQBStringType FullName { get; } }
    public interface IAddress
    {
        IQBStringType Addr1 { get; } IQBStringType Addr2 { get; } IQBStringType Addr3 { get; } IQBStringType Addr4 { get; }
        IQBStringType City { get; } IQBStringType State { get; } IQBStringType PostalCode { get; } IQBStringType Country { get; }
    }
    public interface IORPrice { IQBPriceType Price { get; } }
    public interface ISalesOrPurchase { IQBStringType Desc { get; } IORPrice ORPrice { get; } IQBBaseRef AccountRef { get; } }
    public interface ISalesAndPurchase
    {
        IQBStringType SalesDesc { get; } IQBPriceType SalesPrice { get; } IQBPriceType PurchaseCost { get; } IQBBaseRef PrefVendorRef { get; }
    }
    public interface IORSalesPurchase { ISalesOrPurchase SalesOrPurchase { get; } ISalesAndPurchase SalesAndPurchase { get; } }

    // ---- queries ----
    public interface INameRangeFilter { IQBStringType FromName { get; } IQBStringType ToName { get; } }
    public interface IORNameFilter { INameRangeFilter NameRangeFilter { get; } }
    public interface IListFilter { IQBENActiveStatusType ActiveStatus { get; } }
    public interface IORListQuery { IBSTRList ListIDList { get; } IListFilter ListFilter { get; } }
    public interface ICustomerListFilter { IQBENActiveStatusType ActiveStatus { get; } IORNameFilter ORNameFilter { get; } }
    public interface IORCustomerListQuery { IBSTRList ListIDList { get; } ICustomerListFilter CustomerListFilter { get; } }
    public interface IVendorListFilter { IQBENActiveStatusType ActiveStatus { get; } }
    public interface IORVendorListQuery { IVendorListFilter VendorListFilter { get; } }
    public interface IAccountListFilter { IQBENActiveStatusType ActiveStatus { get; } }
    public interface IORAccountListQuery { IAccountListFilter AccountListFilter { get; } }

    public interface ICompanyQuery { }
    public interface IAccountQuery { IORAccountListQuery ORAccountListQuery { get; } }
    public interface IClassQuery { IORListQuery ORListQuery { get; } }
    public interface ITemplateQuery { }
    public interface ITermsQuery { }
    public interface ICustomerQuery { IBSTRList IncludeRetElementList { get; } IORCustomerListQuery ORCustomerListQuery { get; } }
    public interface IVendorQuery { IORVendorListQuery ORVendorListQuery { get; } }
    public interface IItemQuery { IORListQuery ORListQuery { get; } }
    public interface IItemInventoryQuery { IBSTRList IncludeRetElementList { get; } IORListQuery ORListQuery { get; } }

    // ---- returned records ----
    public interface ICompanyRet { IQBStringType CompanyName { get; } }
    public interface IAccountRet { IQBIDType ListID { get; } IQBStringType FullName { get; } IQBENAccountTypeType AccountType { get; } }
    public interface IAccountRetList : IQBList<IAccountRet> { }
    public interface IClassRet { IQBIDType ListID { get; } IQBStringType FullName { get; } }
    public interface IClassRetList : IQBList<IClassRet> { }
    public interface ITemplateRet { IQBIDType ListID { get; } IQBStringType Name { get; } IQBBoolType IsActive { get; } IQBENTemplateTypeType TemplateType { get; } }
    public interface ITemplateRetList : IQBList<ITemplateRet> { }
    public interface IStandardTermsRet { IQBIDType ListID { get; } IQBStringType Name { get; } }
    public interface IDateDrivenTermsRet { IQBIDType ListID { get; } IQBStringType Name { get; } }
    public interface IORTermsRet { IStandardTermsRet StandardTermsRet { get; } IDateDrivenTermsRet DateDrivenTermsRet { get; } }
    public interface IORTermsRetList : IQBList<IORTermsRet> { }

    public interface ICustomerRet
    {
        IQBIDType ListID { get; } IQBStringType EditSequence { get; } IQBStringType FullName { get; }
        IQBDateTimeType TimeCreated { get; } IQBDateTimeType TimeModified { get; }
        IAddress BillAddress { get; } IAddress ShipAddress { get; }
        IQBStringType Phone { get; } IQBStringType Fax { get; } IQBStringType AltPhone { get; } IQBStringType Email { get; }
        IQBStringType Contact { get; } IQBStringType AccountNumber { get; }
    }
    public interface ICustomerRetList : IQBList<ICustomerRet> { }
    public interface IVendorRet
    {
        IQBIDType ListID { get; } IQBStringType Name { get; }
        IQBDateTimeType TimeCreated { get; } IQBDateTimeType TimeModified { get; }
        IAddress VendorAddress { get; }
        IQBStringType Phone { get; } IQBStringType Fax { get; } IQBStringType AltPhone { get; } IQBStringType Email { get; }
        IQBStringType Contact { get; } IQBStringType AccountNumber { get; }
    }
    public interface IVendorRetList : IQBList<IVendorRet> { }

    public interface IItemServiceRet { IQBIDType ListID { get; } IQBStringType FullName { get; } IQBDateTimeType TimeModified { get; } IORSalesPurchase ORSalesPurchase { get; } }
    public interface IItemNonInventoryRet { IQBIDType ListID { get; } IQBStringType FullName { get; } IQBDateTimeType TimeModified { get; } IORSalesPurchase ORSalesPurchase { get; } }
    public interface IItemOtherChargeRet { IQBIDType ListID { get; } IQBStringType FullName { get; } IQBDateTimeType TimeModified { get; } IORSalesPurchase ORSalesPurchase { get; } }
    public interface IItemInventoryRet
    {
        IQBIDType ListID { get; } IQBStringType EditSequence { get; } IQBStringType FullName { get; } IQBDateTimeType TimeModified { get; }
        IQBPriceType SalesPrice { get; } IQBPriceType PurchaseCost { get; } IQBStringType SalesDesc { get; }
        IQBQuanType ReorderPoint { get; } IQBBaseRef PrefVendorRef { get; }
    }
    public interface IItemInventoryRetList : IQBList<IItemInventoryRet> { }
    public interface IItemInventoryAssemblyRet
    {
        IQBIDType ListID { get; } IQBStringType FullName { get; } IQBDateTimeType TimeModified { get; }
        IQBPriceType SalesPrice { get; } IQBPriceType PurchaseCost { get; } IQBStringType SalesDesc { get; }
        IQBQuanType BuildPoint { get; } IQBBaseRef PrefVendorRef { get; }
    }
    public interface IORItemRet
    {
        ENORItemRet ortype { get; }
        IItemServiceRet ItemServiceRet { get; } IItemInventoryRet ItemInventoryRet { get; } IItemNonInventoryRet ItemNonInventoryRet { get; }
        IItemOtherChargeRet ItemOtherChargeRet { get; } IItemInventoryAssemblyRet ItemInventoryAssemblyRet { get; }
    }
    public interface IORItemRetList : IQBList<IORItemRet> { }
    public interface IInvoiceRet { IQBIDType TxnID { get; } IQBStringType RefNumber { get; } }

    // ---- adds and mods ----
    public interface ICustomerAdd
    {
        IQBStringType Name { get; } IQBStringType Contact { get; }
        IQBStringType Phone { get; } IQBStringType Fax { get; } IQBStringType AltPhone { get; } IQBStringType Email { get; }
        IAddress BillAddress { get; } IAddress ShipAddress { get; }
        IQBStringType AccountNumber { get; } IQBBaseRef TermsRef { get; }
    }
    public interface ICustomerMod : ICustomerAdd { IQBIDType ListID { get; } IQBStringType EditSequence { get; } }
    public interface IVendorAdd
    {
        IQBStringType Name { get; } IQBStringType Contact { get; }
        IQBStringType Phone { get; } IQBStringType Fax { get; } IQBStringType AltPhone { get; } IQBStringType Email { get; }
        IAddress VendorAddress { get; } IQBStringType AccountNumber { get; }
    }
    public interface IItemServiceAdd { IQBStringType Name { get; } IORSalesPurchase ORSalesPurchase { get; } }
    public interface IItemInventoryAdd
    {
        IQBStringType Name { get; } IQBStringType SalesDesc { get; } IQBStringType PurchaseDesc { get; }
        IQBPriceType SalesPrice { get; } IQBPriceType PurchaseCost { get; }
        IQBBaseRef IncomeAccountRef { get; } IQBBaseRef COGSAccountRef { get; } IQBBaseRef AssetAccountRef { get; }
        IQBQuanType QuantityOnHand { get; } IQBQuanType ReorderPoint { get; }
    }
    public interface IItemInventoryMod
    {
        IQBIDType ListID { get; } IQBStringType EditSequence { get; }
        IQBStringType Name { get; } IQBStringType SalesDesc { get; } IQBStringType PurchaseDesc { get; }
        IQBPriceType SalesPrice { get; } IQBPriceType PurchaseCost { get; }
    }
    public interface IORRatePriceLevel { IQBPriceType Rate { get; } }
    public interface IInvoiceLineAdd
    {
        IQBBaseRef ItemRef { get; } IQBStringType Desc { get; } IQBQuanType Quantity { get; }
        IORRatePriceLevel ORRatePriceLevel { get; } IQBAmountType Amount { get; }
    }
    public interface IORInvoiceLineAdd { IInvoiceLineAdd InvoiceLineAdd { get; } }
    public interface IORInvoiceLineAddList : IQBList<IORInvoiceLineAdd> { IORInvoiceLineAdd Append(); }
    public interface IInvoiceAdd
    {
        IQBBaseRef CustomerRef { get; } IQBBaseRef TemplateRef { get; } IQBBaseRef ClassRef { get; }
        IQBBoolType IsToBePrinted { get; } IQBStringType Memo { get; } IORInvoiceLineAddList ORInvoiceLineAddList { get; }
    }
}
