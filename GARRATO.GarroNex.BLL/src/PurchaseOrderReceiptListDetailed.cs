/*
 * Loads purchase order receipt lines into a read-only grid list, one row per received receipt
 * item, joined with its vendor, purchase order, part, warehouse and any linked work order. Callers
 * use the static factories, which pack a criteria XML string, an optional receipt ID list and a
 * row cap into a Criteria object for DataPortal.Fetch. DataPortal_Fetch then builds the SQL, reads
 * each result row into a PurchaseOrderReceiptListDetailedInfo struct and appends it to InnerList.
 * The struct's Display and SqlColumnName attributes describe each grid column and the database
 * columns that back it.
 */
using System;
using System.Collections.Generic;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using CSLA.Server;
namespace GARRATO.GarroNex.BLL
{
[Serializable()]
public class PurchaseOrderReceiptListDetailed : CSLA.ReadOnlyCollectionBase{
/// <summary>
/// The int indexer casts the stored object back to the row struct, and the protected constructor
/// forces creation through the static factories. The Guid indexer scans rows in order and returns
/// the ToString of the first row whose mID matches; when none matches it returns "Missing: " plus
/// the ID rather than throwing.
/// </summary>
public PurchaseOrderReceiptListDetailedInfo this[int Item]{get{return (PurchaseOrderReceiptListDetailedInfo)List[Item];}}protected PurchaseOrderReceiptListDetailed()
{/* require use of factory methods */}public string this[Guid ItemID]{get{foreach(PurchaseOrderReceiptListDetailedInfo tmp in List)	if(tmp.mID == ItemID)return tmp.ToString();return "Missing: " + ItemID.ToString();}}
/// <summary>
/// One list row. Each GridNameValueCellItem pairs display text with an ID and an object type, and
/// SqlColumnName names the display column first and the ID column second. Equals compares only mID,
/// which holds the receipt ID, so two rows from different items of the same receipt compare equal.
/// </summary>
[Serializable()]public struct PurchaseOrderReceiptListDetailedInfo{internal GridNameValueCellItem mVendor;internal CSLA.SmartDate mReceivedDate;internal Guid mID;internal GridNameValueCellItem mReceipt;internal GridNameValueCellItem mPONumber;internal GridNameValueCellItem mWorkorder;internal GridNameValueCellItem mName;internal GridNameValueCellItem mPartNumber;internal GridNameValueCellItem mPartCategory;internal GridNameValueCellItem mPartAssembly;internal decimal mReceiptCost;internal bool mActive;internal GridNameValueCellItem mPartWarehouseID;internal string mPartSerial;internal decimal mQuantityOrdered;internal decimal mQuantityReceived;internal string mText1;internal string mText2;internal decimal mRetail;[Display(DisplayType.Hidden)]public Guid ID {get{return mID;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.Vendor)][SqlColumnName("aVendor.aName","aVendor.aID")]public GridNameValueCellItem LT_O_Vendor {get{return mVendor;}}[Display(DisplayType.DateTime)]public object LT_PurchaseOrderReceipt_Label_ReceivedDate{get{return mReceivedDate.DBValue;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.Vendor)][SqlColumnName("grid","aPurchaseOrderReceipt.aID")]public GridNameValueCellItem LT_O_PurchaseOrderReceipt {get{return mReceipt;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.PurchaseOrder)][SqlColumnName("aPurchaseOrder.aPONumber","aPurchaseOrder.aID")]public GridNameValueCellItem LT_PurchaseOrder_Label_PONumber {get{return mPONumber;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.Workorder, CompareAs=CompareType.StringToInt32)][SqlColumnName("aWorkorderService.aServiceNumber","aWorkorderService.aWorkorderID")]public GridNameValueCellItem LT_O_Workorder {get{return mWorkorder;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.Part)][SqlColumnName("aPart.aName","aPart.aID")]public GridNameValueCellItem LT_O_Part {get{return mName;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.Part)][SqlColumnName("aPart.aPartNumber","aPart.aID")]public GridNameValueCellItem LT_Part_Label_PartNumber {get{return mPartNumber;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.PartCategory)][SqlColumnName("aPartCategory.aName","aPartCategory.aID")]public GridNameValueCellItem LT_O_PartCategory {get{return mPartCategory;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.PartAssembly)][SqlColumnName("aPartAssembly.aName","aPartAssembly.aID")]public GridNameValueCellItem LT_O_PartAssembly {get{return mPartAssembly;}}[Display(DisplayType.Currency)]public decimal LT_PurchaseOrderReceiptItem_Label_ReceiptCost{get{return mReceiptCost;}}[Display(DisplayType.TrueFalse)]public bool LT_Part_Label_Active{get{return mActive;}}[Display(DisplayType.Button, RootObjectType=RootObjectTypes.PartWarehouse)][SqlColumnName("aPartWarehouse.aName","aPurchaseOrderReceiptItem.aPartWarehouseID")]public GridNameValueCellItem LT_O_PartWarehouse {get{return mPartWarehouseID;}}[Display(DisplayType.Text)][SqlColumnName("aPartSerial.aSerialNumber")]public string LT_WorkorderItemPart_Label_PartSerialID{get{return mPartSerial;}}[Display(DisplayType.DecimalNumber)]public decimal LT_PurchaseOrderItem_Label_QuantityOrdered{get{return mQuantityOrdered;}}[Display(DisplayType.DecimalNumber)]public decimal LT_PurchaseOrderReceiptItem_Label_QuantityReceived{get{return mQuantityReceived;}}[Display(DisplayType.Text)]public string LT_PurchaseOrderReceipt_Label_Text1{get{return mText1;}}[Display(DisplayType.Text)]public string LT_PurchaseOrderReceipt_Label_Text2{get{return mText2;}}[Display(DisplayType.Currency)]public decimal LT_Part_Label_Retail{get{return mRetail;}}public bool Equals(PurchaseOrderReceiptListDetailedInfo obj)
{return (mID.Equals(obj.mID));}  }/// <summary>Satisfies the contains method for the collection</summary>
/// <summary>
/// Because it uses the struct's Equals, this returns true when any row shares obj's receipt ID, not
/// only when the same item row is present.
/// </summary>
public bool Contains(PurchaseOrderReceiptListDetailedInfo obj)
{ foreach (PurchaseOrderReceiptListDetailedInfo tmp in List)
if (tmp.Equals(obj)) return true; return false;}
///<summary>Key used when searching in the TableLoader collection</summary>
public static string ReportKey {get{ return "PurchaseOrderReceiptListDetailed";}}
public static string DetailedReportKey {get{ return "";}}
///<summary>Used by the search/report mechanism to determine what type of list/item it is</summary>
public static RootObjectTypes BaseObjectType {get{ return RootObjectTypes.PurchaseOrderReceiptItem;}}

///<summary>Locale text key prefix used to report on messages, errors etc</summary>
public String LocaleKey{
get{ return "UI.Go.Inventory.PurchaseOrderReceiptsDetailed";}}

///<summary>Gets the type for the list record item, used when the list is bound to a gridview control or a combo box - allows columns to be auto generated </summary>
public static Type ListRecordType { get {return typeof(PurchaseOrderReceiptListDetailedInfo);} }

///<summary>The name of the ID field as defined in the Server.Exists method</summary>		
public static string IDField {get{ return "LT_O_PurchaseOrderReceipt";}}
///<summary>The name of the ID field as defined in the Server.Exists method</summary>		
public static string IDFieldDetailed {get{ return IDField;}}
#region Fetch

/// <summary>
/// Bundles the fetch parameters into one serializable object so they travel through
/// DataPortal.Fetch to DataPortal_Fetch.
/// </summary>
[Serializable()] private class Criteria
{
	/// <summary>
	/// When not null, rows are limited to these receipt IDs, and CriteriaXML then supplies only the
	/// sort order, not column filters.
	/// </summary>
	public List<Guid> IDList;
	/// <summary>
	/// Grid criteria XML, handed to AyaBizUtils to produce extra WHERE text and ORDER BY text.
	/// </summary>
	public string CriteriaXML;
	/// <summary>
	/// Values above zero become a TOP clause; zero or negative values, such as the -1 the public
	/// factories pass, leave the row count uncapped.
	/// </summary>
	public int MaxRecords;
	public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
	{CriteriaXML = _CriteriaXML; IDList = _IDList; MaxRecords = _MaxRecords; }
}

/// <summary>
/// Lets internal callers set all three criteria at once; with a non-null IDList, Filter contributes
/// only its sort order.
/// </summary>
internal static PurchaseOrderReceiptListDetailed Get(string Filter, int MaxRecords,List<System.Guid> IDList)
{
	return (PurchaseOrderReceiptListDetailed) DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
}

///<summary>Gets the list of records with the specified criteria</summary>
public static PurchaseOrderReceiptListDetailed GetList(string xmlCriteria)
{
	// A null ID list and -1 mean the filter comes entirely from the XML and the row count is
	// uncapped.
	return (PurchaseOrderReceiptListDetailed) DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
}

///<summary>
///Gets one record
///</summary>
public static PurchaseOrderReceiptListDetailed GetListForSingleItem(System.Guid PurchaseOrderReceiptID)
{
	// Wraps the single receipt ID in a one-item list; the result can still hold several rows, one
	// per received item of that receipt.
	return GetListFromIDList(new List<Guid>() { PurchaseOrderReceiptID});
}

///<summary>
///Gets a list based on supplied ID's
///</summary>
public static PurchaseOrderReceiptListDetailed GetListFromIDList(List<Guid> IDList)
{
	// With no IDs, the fetch would build an empty IN list, and trimming the "trailing comma" would
	// remove the opening parenthesis instead, giving invalid SQL, so an empty list is returned
	// without a query.
	if (IDList.Count == 0)
		return new PurchaseOrderReceiptListDetailed();
	
	// The criteria XML is empty here, so only what GetGridSortOrderColumns produces for an empty
	// string is appended.
	return (PurchaseOrderReceiptListDetailed)DataPortal.Fetch(new Criteria("", IDList,-1));
}

/// <summary>
/// Returns a list with no rows and makes no database call.
/// </summary>
public static PurchaseOrderReceiptListDetailed GetEmptyList()
{
	return new PurchaseOrderReceiptListDetailed();
}

/// <summary>
/// Receives the Criteria built by the factories, runs the query and fills InnerList.
/// </summary>
protected override void DataPortal_Fetch(object Criteria)
{
// Fetched once before the loop and used as the display text of every row's receipt cell.
string Open = LocalizedTextTable.GetLocalizedTextDirect("UI.Command.Open");
Criteria crit = (Criteria)Criteria;
// Declared outside the try so the finally block can close the reader even if building the command
// or reading a row throws.
SafeDataReader dr = null; 
try{


DBCommandWrapper cmd = null;

// Inner joins drop receipt items lacking a purchase order, part, warehouse or purchase order item,
// while left joins keep rows with empty vendor, serial, assembly, category or work order data. The
// work order is reached through PO item, part request, work order item and service. A received
// item with several serial records produces one row per serial. ~MAXRECS~ is replaced below: a cap
// of 50 gives "SELECT TOP 50 ...", and a cap of -1 simply removes the placeholder. The WHERE
// clause ends in a space, so appended clauses can start with AND.
string baseSQL = "SELECT ~MAXRECS~   APURCHASEORDERRECEIPT.AID,   APURCHASEORDERRECEIPT.ARECEIVEDDATE,   AVENDOR.AID AS AVENDORID,   AVENDOR.ANAME AS AVENDORNAME,   APURCHASEORDERRECEIPT.ATEXT1,   APURCHASEORDERRECEIPT.ATEXT2,   APURCHASEORDERRECEIPTITEM.AQUANTITYRECEIVED AS ARECEIPTRECEIVED,   APURCHASEORDERRECEIPTITEM.ARECEIPTCOST,   APARTSERIAL.ASERIALNUMBER,   APURCHASEORDER.APONUMBER,   APURCHASEORDER.AID AS APURCHASEORDERID,   APART.AID AS APARTID,   APART.ANAME AS APARTNAME,   APART.APARTNUMBER,   APARTCATEGORY.ANAME AS APARTCATEGORYNAME,   APARTCATEGORY.AID AS APARTCATEGORYID,   AMANUFACTURERS.ANAME AS AMANUFACTURERNAME,   AMANUFACTURERS.AID AS AMANUFACTURERID,   AWHOLESALERS.ANAME AS AWHOLESALERNAME,   AWHOLESALERS.AID AS AWHOLESALERID,   APART.AMANUFACTURERNUMBER,   APART.AWHOLESALERNUMBER,  APART.ARETAIL,   AALTERNATIVEWHOLESALERS.ANAME AS AALTERNATIVEWHOLESALERNAME,   AALTERNATIVEWHOLESALERS.AID AS AALTERNATIVEWHOLESALERID,   APART.AALTERNATIVEWHOLESALERNUMBER,   AUNITOFMEASURE.ANAME AS AUNITOFMEASURENAME,   AUNITOFMEASURE.AID AS AUNITOFMEASUREID,   APARTASSEMBLY.ANAME AS APARTASSEMBLYNAME,   APARTASSEMBLY.AID AS APARTASSEMBLYID,   APART.AUPC,   APART.ATRACKSERIALNUMBER,   APART.AACTIVE AS APARTACTIVE,   APARTWAREHOUSE.ANAME AS APARTWAREHOUSENAME,   APARTWAREHOUSE.AID AS APARTWAREHOUSEID,   APURCHASEORDERITEM.AQUANTITYORDERED,   AWORKORDERSERVICE.ASERVICENUMBER, AWORKORDERSERVICE.AWORKORDERID FROM   APURCHASEORDERRECEIPT   LEFT OUTER JOIN AVENDOR ON (APURCHASEORDERRECEIPT.AVENDORID = AVENDOR.AID)   INNER JOIN APURCHASEORDERRECEIPTITEM ON (APURCHASEORDERRECEIPT.AID = APURCHASEORDERRECEIPTITEM.APURCHASEORDERRECEIPTID)   LEFT OUTER JOIN APARTSERIAL ON (APURCHASEORDERRECEIPTITEM.AID = APARTSERIAL.APURCHASEORDERRECEIPTITEMID)   INNER JOIN APURCHASEORDER ON (APURCHASEORDERRECEIPTITEM.APURCHASEORDERID = APURCHASEORDER.AID)   INNER JOIN APART ON (APURCHASEORDERRECEIPTITEM.APARTID = APART.AID)   LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID = APARTASSEMBLY.AID)   LEFT OUTER JOIN AVENDOR AMANUFACTURERS ON (APART.AMANUFACTURERID = AMANUFACTURERS.AID)   LEFT OUTER JOIN AVENDOR AWHOLESALERS ON (APART.AWHOLESALERID = AWHOLESALERS.AID)   LEFT OUTER JOIN AVENDOR AALTERNATIVEWHOLESALERS ON (APART.AALTERNATIVEWHOLESALERID = AALTERNATIVEWHOLESALERS.AID)   LEFT OUTER JOIN AUNITOFMEASURE ON (APART.AUNITOFMEASUREID = AUNITOFMEASURE.AID)   LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID = APARTCATEGORY.AID)   INNER JOIN APARTWAREHOUSE ON (APURCHASEORDERRECEIPTITEM.APARTWAREHOUSEID = APARTWAREHOUSE.AID)   INNER JOIN APURCHASEORDERITEM ON (APURCHASEORDERRECEIPTITEM.APURCHASEORDERITEMID = APURCHASEORDERITEM.AID)   LEFT OUTER JOIN AWORKORDERITEMPARTREQUEST ON (APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID = AWORKORDERITEMPARTREQUEST.AID)   LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID) WHERE   (APURCHASEORDERRECEIPTITEM.AQUANTITYRECEIVED > 0) ";

//MAX RECORDS?
if (crit.MaxRecords > 0)
	baseSQL = baseSQL.Replace("~MAXRECS~","TOP " + crit.MaxRecords.ToString());
else
	baseSQL = baseSQL.Replace("~MAXRECS~","");

// ID-list branch: restricts the query to the given receipts and skips the XML column filters.
if (crit.IDList != null)
{
	System.Text.StringBuilder sb = new System.Text.StringBuilder();
	sb.Append(" AND (aPurchaseOrderReceipt.aID in (");
	foreach (Guid g in crit.IDList)
	{
		sb.Append("'");
		sb.Append("{");
		// Each ID is written quoted, braced and upper-cased, so two IDs give "in ('{ID1}','{ID2}'"
		// and then, after the last comma is cut and ")) " appended, "in ('{ID1}','{ID2}')) ".
		sb.Append(g.ToString().ToUpperInvariant());
		sb.Append("}");
		sb.Append("',");
	}
	//Remove trailing comma
	sb.Length = sb.Length - 1;
	sb.Append(")) ");
	// Only the sort order from the criteria XML is appended here, after the IN clause.
	cmd = DBUtil.DB.GetSqlStringCommandWrapper(baseSQL + sb.ToString() +  " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
}else{
// Otherwise, filter text generated from the criteria XML follows the quantity-received condition,
// then the sort order.
cmd = DBUtil.DB.GetSqlStringCommandWrapper(baseSQL + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML,false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
}

// Each row's fields are set on a fresh struct before the Add, since changing a struct after
// storing it would not alter the stored copy.
dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));while (dr.Read()){PurchaseOrderReceiptListDetailedInfo tmp = new PurchaseOrderReceiptListDetailedInfo();
// The received date is converted with DBUtil.ToLocal before it is stored. The service number is
// read as an int, and when its text is "0" the work order cell is replaced with an empty cell and
// Guid.Empty, so rows with no linked work order show blank. The part name and part number cells
// share the same part ID, and the receipt cell links the receipt ID with the localized "Open"
// text.
tmp.mID =  dr.GetGuid("aID");tmp.mReceivedDate = (CSLA.SmartDate)DBUtil.ToLocal(dr.GetSmartDate("aReceivedDate"));tmp.mVendor = new GridNameValueCellItem(dr.GetGuid("aVendorID"),dr.GetString("aVendorName"),RootObjectTypes.Vendor);tmp.mReceipt = new GridNameValueCellItem(dr.GetGuid("aID"),Open,RootObjectTypes.PurchaseOrderReceiptItem);tmp.mPONumber = new GridNameValueCellItem(dr.GetGuid("APURCHASEORDERID"),dr.GetInt32("aPONumber").ToString(),RootObjectTypes.PurchaseOrder);tmp.mWorkorder = new GridNameValueCellItem(dr.GetGuid("AWORKORDERID"),dr.GetInt32("ASERVICENUMBER").ToString(),RootObjectTypes.Workorder);if(tmp.mWorkorder.Display == "0")tmp.mWorkorder = new GridNameValueCellItem(Guid.Empty, "", RootObjectTypes.Workorder);tmp.mName = new GridNameValueCellItem(dr.GetGuid("APARTID"),dr.GetString("APARTNAME"),RootObjectTypes.Part);tmp.mPartNumber = new GridNameValueCellItem(dr.GetGuid("APARTID"),dr.GetString("aPartNumber"),RootObjectTypes.Part);tmp.mPartCategory = new GridNameValueCellItem(dr.GetGuid("aPartCategoryID"),dr.GetString("aPartCategoryName"),RootObjectTypes.PartCategory);tmp.mPartAssembly = new GridNameValueCellItem(dr.GetGuid("aPartAssemblyID"),dr.GetString("aPartAssemblyName"),RootObjectTypes.PartAssembly);tmp.mRetail = dr.GetDecimal("aRetail");tmp.mReceiptCost = dr.GetDecimal("aReceiptCost");tmp.mActive = dr.GetBoolean("APARTACTIVE");tmp.mPartWarehouseID = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"),dr.GetString("aPartWarehouseName"),RootObjectTypes.PartWarehouse);tmp.mPartSerial = dr.GetString("aSerialNumber");tmp.mQuantityOrdered = dr.GetDecimal("aQuantityOrdered");tmp.mQuantityReceived = dr.GetDecimal("ARECEIPTRECEIVED");tmp.mText1 = dr.GetString("ATEXT1");tmp.mText2 = dr.GetString("ATEXT2");InnerList.Add(tmp);
}
}finally{
// Closing in finally releases the reader whether the loop finishes or throws.
if (dr != null)dr.Close();
}}
#endregion
}
}
