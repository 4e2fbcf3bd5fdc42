// Stand-in for the entities of the QuickBooks Online SDK (Intuit.Ipp.Data), written from the
// calls in GarroNex.PlugIn.QBOI: plain holders of the fields the plug-in reads and writes.
using System;

namespace Intuit.Ipp.Data
{
    public class ModificationMetaData
    {
        public DateTime CreateTime { get; set; }
        public DateTime LastUpdatedTime { get; set; }
    }

    public class ReferenceType
    {
        public string Value { get; set; }
        public string name { get; set; }
    }

    public class MemoRef
    {
        public string Value { get; set; }
    }

    public class NameValue
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }

    public class TelephoneNumber
    {
        public string FreeFormNumber { get; set; }
    }

    public class EmailAddress
    {
        public string Address { get; set; }
    }

    public class PhysicalAddress
    {
        public string Id { get; set; }
        public string Line1 { get; set; }
        public string Line2 { get; set; }
        public string Line3 { get; set; }
        public string Line4 { get; set; }
        public string Line5 { get; set; }
        public string City { get; set; }
        public string Country { get; set; }
        public string CountryCode { get; set; }
        public string CountrySubDivisionCode { get; set; }
        public string PostalCode { get; set; }
        public string PostalCodeSuffix { get; set; }
        public string Lat { get; set; }
        public string Long { get; set; }
        public string Note { get; set; }
        public string Tag { get; set; }
    }

    /// <summary>What every stored record carries; Id, SyncToken and MetaData are set by the service.</summary>
    public abstract class IntuitEntity
    {
        public string Id { get; set; }
        public string SyncToken { get; set; }
        public ModificationMetaData MetaData { get; set; }
        public bool sparse { get; set; }
        public bool sparseSpecified { get; set; }
    }

    /// <summary>The name-list fields customers and vendors share.</summary>
    public abstract class NameBase : IntuitEntity
    {
        public string DisplayName { get; set; }
        public string ContactName { get; set; }
        public string CompanyName { get; set; }
        public TelephoneNumber PrimaryPhone { get; set; }
        public TelephoneNumber AlternatePhone { get; set; }
        public TelephoneNumber Fax { get; set; }
        public EmailAddress PrimaryEmailAddr { get; set; }
        public PhysicalAddress BillAddr { get; set; }
        public PhysicalAddress ShipAddr { get; set; }
        public string AcctNum { get; set; }
        /// <summary>
        /// A new object reads Active as true in this stub, as do Item, Account, Term, TaxCode,
        /// TaxRate and Class, which start it the same way; the SDK's generated classes start it at
        /// false, and ActiveSpecified decides whether it is serialized at all.
        /// </summary>
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
    }

    public class Customer : NameBase
    {
        public bool Taxable { get; set; }
        public bool TaxableSpecified { get; set; }
        public ReferenceType DefaultTaxCodeRef { get; set; }
        public ReferenceType SalesTermRef { get; set; }
    }

    public class Vendor : NameBase
    {
        public ReferenceType TermRef { get; set; }
    }

    public enum ItemTypeEnum { Assembly, Fixed, Group, Inventory, NonInventory, OtherCharge, Payment, Service, Subtotal, Discount, Tax, TaxGroup }

    public class Item : IntuitEntity
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public string PurchaseDesc { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
        public ItemTypeEnum Type { get; set; }
        public bool TypeSpecified { get; set; }
        public decimal UnitPrice { get; set; }
        public bool UnitPriceSpecified { get; set; }
        public decimal PurchaseCost { get; set; }
        public bool PurchaseCostSpecified { get; set; }
        public bool Taxable { get; set; }
        public bool TaxableSpecified { get; set; }
        public ReferenceType SalesTaxCodeRef { get; set; }
        public ReferenceType IncomeAccountRef { get; set; }
        public ReferenceType ExpenseAccountRef { get; set; }
        public ReferenceType AssetAccountRef { get; set; }
        public ReferenceType PrefVendorRef { get; set; }
        public bool TrackQtyOnHand { get; set; }
        public bool TrackQtyOnHandSpecified { get; set; }
        public decimal QtyOnHand { get; set; }
        public bool QtyOnHandSpecified { get; set; }
        public decimal ReorderPoint { get; set; }
        public bool ReorderPointSpecified { get; set; }
        public DateTime InvStartDate { get; set; }
        public bool InvStartDateSpecified { get; set; }
    }

    public enum AccountTypeEnum
    {
        Bank, AccountsReceivable, OtherCurrentAsset, FixedAsset, OtherAsset, AccountsPayable, CreditCard,
        OtherCurrentLiability, LongTermLiability, Equity, Income, CostofGoodsSold, Expense, OtherIncome, OtherExpense
    }

    public class Account : IntuitEntity
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
        public AccountTypeEnum AccountType { get; set; }
        public bool AccountTypeSpecified { get; set; }
        public string AccountSubType { get; set; }
    }

    public class Term : IntuitEntity
    {
        public string Name { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
    }

    public class TaxCode : IntuitEntity
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
        public bool Taxable { get; set; }
        public bool TaxableSpecified { get; set; }
    }

    public class TaxRate : IntuitEntity
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
        public decimal RateValue { get; set; }
        public bool RateValueSpecified { get; set; }
    }

    /// <summary>A transaction class (QDat.TransactionClass holds the Id of one).</summary>
    public class Class : IntuitEntity
    {
        public string Name { get; set; }
        public bool Active { get; set; } = true;
        public bool ActiveSpecified { get; set; }
    }

    public class TaxPrefs
    {
        public bool UsingSalesTax { get; set; }
        public bool UsingSalesTaxSpecified { get; set; }
        /// <summary>The company's default sales tax code.</summary>
        public ReferenceType AnyIntuitObject { get; set; }
    }

    public class ProductAndServicesPrefs
    {
        public bool QuantityOnHand { get; set; }
        public bool QuantityOnHandSpecified { get; set; }
    }

    /// <summary>One per company; seeded with the company, changed through DataService.Update.</summary>
    public class Preferences : IntuitEntity
    {
        public TaxPrefs TaxPrefs { get; set; }
        public ProductAndServicesPrefs ProductAndServicesPrefs { get; set; }
    }

    /// <summary>One per company; seeded with the company, changed through DataService.Update.</summary>
    public class CompanyInfo : IntuitEntity
    {
        public string CompanyName { get; set; }
        public string LegalName { get; set; }
        public string Country { get; set; }
        public PhysicalAddress CompanyAddr { get; set; }
        public NameValue[] NameValue { get; set; }
    }

    /// <summary>
    /// Only four detail types are modelled here, whereas the SDK's LineDetailTypeEnum also has
    /// others such as payment, tax and expense line details, so those cannot be expressed with this
    /// stub.
    /// </summary>
    public enum LineDetailTypeEnum { DescriptionOnly, SalesItemLineDetail, SubTotalLineDetail, DiscountLineDetail }

    public enum ItemChoiceType { MarkupInfo, PriceLevelRef, RatePercent, UnitPrice }

    public class SalesItemLineDetail
    {
        public ReferenceType ItemRef { get; set; }
        public ReferenceType ClassRef { get; set; }
        public ReferenceType TaxCodeRef { get; set; }
        public decimal Qty { get; set; }
        public bool QtySpecified { get; set; }
        /// <summary>The value named by ItemElementName (the unit price as a decimal).</summary>
        public object AnyIntuitObject { get; set; }
        public ItemChoiceType ItemElementName { get; set; }
    }

    public class Line
    {
        public string Id { get; set; }
        public string Description { get; set; }
        public decimal Amount { get; set; }
        public bool AmountSpecified { get; set; }
        public LineDetailTypeEnum DetailType { get; set; }
        public bool DetailTypeSpecified { get; set; }
        /// <summary>The line's detail (a SalesItemLineDetail for DetailType SalesItemLineDetail).</summary>
        public object AnyIntuitObject { get; set; }
    }

    public enum PrintStatusEnum { NotSet, NeedToPrint, PrintComplete }
    public enum EmailStatusEnum { NotSet, NeedToSend, EmailSent }

    public class Invoice : IntuitEntity
    {
        public string DocNumber { get; set; }
        public DateTime TxnDate { get; set; }
        public bool TxnDateSpecified { get; set; }
        public ReferenceType CustomerRef { get; set; }
        public ReferenceType SalesTermRef { get; set; }
        public ReferenceType ClassRef { get; set; }
        public Line[] Line { get; set; }
        public string PrivateNote { get; set; }
        public MemoRef CustomerMemo { get; set; }
        public EmailAddress BillEmail { get; set; }
        public PhysicalAddress BillAddr { get; set; }
        public PhysicalAddress ShipAddr { get; set; }
        public PrintStatusEnum PrintStatus { get; set; }
        public bool PrintStatusSpecified { get; set; }
        public EmailStatusEnum EmailStatus { get; set; }
        public bool EmailStatusSpecified { get; set; }
        /// <summary>Sum of the line amounts, worked out by the service.</summary>
        public decimal TotalAmt { get; set; }
        public bool TotalAmtSpecified { get; set; }
    }
}
