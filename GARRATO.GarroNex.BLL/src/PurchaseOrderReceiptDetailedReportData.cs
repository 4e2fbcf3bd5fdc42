/*
 * Builds a ReportDataSet for the detailed purchase order receipt report, from a schema embedded in
 * the assembly. GetItem asks for one receipt by ID, and GetItems asks for a set chosen by grid
 * criteria XML; both go through the data portal to DataPortal_Fetch. For each receipt row it opens
 * a nested reader for the receipt's items, and for each item another for its serial numbers. It
 * fills three tables, PurchaseOrderReceipt, Item and SN, linked by receipt ID and item ID.
 */
using System;
using System.Data;
using System.Reflection;
using System.IO;   // for Stream

using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable]
	public class PurchaseOrderReceiptDetailedReportData : ReadOnlyBase
	{
		#region Business Methods
		private ReportDataSet ds;
		#endregion
		#region Factory Methods
		private PurchaseOrderReceiptDetailedReportData()
		{ }	
		[Serializable()]
		private class Criteria
		{
			public Guid ID;
			public String CriteriaXML;
			public Criteria(String _CriteriaXML, Guid _ID)
			{
				CriteriaXML = _CriteriaXML;
				ID = _ID;
			}
		}
		public static string ReportKey { get { return @"PurchaseOrderReceiptDetailed"; } }
		
		public static ReportDataSet GetItems(String xmlCriteria)
		{
			// Passing an empty ID sends the fetch down the criteria-XML branch.
			return ((PurchaseOrderReceiptDetailedReportData)DataPortal.Fetch(new Criteria(xmlCriteria, System.Guid.Empty))).ds;
		}
		public static ReportDataSet GetItem(Guid PurchaseOrderReceiptID)
		{
			// An empty criteria string is passed, because a non-empty ID takes the single-receipt
			// branch and the XML is not read.
			return ((PurchaseOrderReceiptDetailedReportData)DataPortal.Fetch(new Criteria("", PurchaseOrderReceiptID))).ds;
		}
		#endregion
		#region Data Access
		private void InitDS()
		{
			ds = new ReportDataSet();
			// The tables and columns filled below must exist in this embedded schema, or the row
			// assignments fail.
			Stream str = Assembly.GetExecutingAssembly().GetManifestResourceStream("GARRATO.GarroNex.BLL.PurchaseOrderReceiptDetailedSchema.xsd");
			ds.ReadXmlSchema(str);
			ds.ShowOnlyStartingWith = "PurchaseOrderReceipt";
		}
		
		protected override void DataPortal_Fetch(Object Criteria)
		{
			InitDS();
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				// The user list is loaded once and used to turn each creator ID into a display
				// value.
				UserPickList userPickList = UserPickList.GetList(false);
				DBCommandWrapper cmdTemp = null;
				String strSQLA = "SELECT aPurchaseOrderReceipt.aID, aPurchaseOrderReceipt.aCreator AS aCreatorID, aPurchaseOrderReceipt.aReceivedDate, aVendor.aID AS aVendorID, aVendor.aName AS aVendorName FROM aPurchaseOrderReceipt LEFT OUTER JOIN aVendor ON aPurchaseOrderReceipt.aVendorID = aVendor.aID ";
				String strSQLC = " aPurchaseOrderReceipt.aID ";
				// A non-empty ID selects exactly that receipt. Otherwise the WHERE clause and sort
				// order come from the grid helper methods applied to the criteria XML.
				if (crit.ID != System.Guid.Empty)
				{
					cmdTemp = DBUtil.DB.GetSqlStringCommandWrapper(strSQLA + " WHERE (aPurchaseOrderReceipt.aID=@ID) ORDER BY " + strSQLC);
					cmdTemp.AddInParameter("@ID", DbType.Guid, crit.ID);
				}
				else
				{
					cmdTemp = DBUtil.DB.GetSqlStringCommandWrapper(strSQLA + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
				}

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdTemp));

				DataRow ItemRow = null;
				while (dr.Read())
				{
					//Gather up popluar record items 
					ItemRow = ds.Tables["PurchaseOrderReceipt"].NewRow();
					ItemRow[@"ID"] = dr.GetGuid("aID");
					ItemRow["LT_Common_Label_Creator"] = userPickList[dr.GetGuid("aCreatorID")];
					// The received date is converted from stored UTC to local before it is written
					// to the row.
					ItemRow[@"LT_PurchaseOrderReceipt_Label_ReceivedDate"] = DBUtil.ToLocal(dr.GetSmartDate("aReceivedDate")).Date;
					ItemRow[@"LT_O_Vendor"] = dr.GetString("aVendorName");
					ds.Tables["PurchaseOrderReceipt"].Rows.Add(ItemRow);
					
					//now build item set for this receipt
					SafeDataReader dr2 = DBUtil.GetReaderFromSQLString("SELECT aPurchaseOrderReceiptItem.aID, aPartWarehouse.aName AS aPartWarehouseName, aPurchaseOrderReceiptItem.aQuantityReceived,  aPurchaseOrderReceiptItem.aReceiptCost,  aVendor.aName AS aMANUFACTURERNAME, aPart.aName, aPart.aPartNumber AS aPARTNUMBER, aPart.aUPC, aPart.aRetail, aPartCategory.aName AS aPARTCATEGORYNAME, aPartAssembly.aName AS aPARTASSEMBLYNAME, aPurchaseOrder.aPONumber FROM aPurchaseOrderReceiptItem LEFT OUTER JOIN aPurchaseOrder ON aPurchaseOrderReceiptItem.aPurchaseOrderID = aPurchaseOrder.aID LEFT OUTER JOIN aPart ON aPurchaseOrderReceiptItem.aPartID = aPart.aID LEFT OUTER JOIN aPartWarehouse ON aPurchaseOrderReceiptItem.aPartWarehouseID = aPartWarehouse.aID LEFT OUTER JOIN aPartAssembly ON aPart.aPartAssemblyID = aPartAssembly.aID LEFT OUTER JOIN aVendor ON aPart.aManufacturerID = aVendor.aID LEFT OUTER JOIN aPartCategory ON aPart.aPartCategoryID = aPartCategory.aID WHERE (aPurchaseOrderReceiptItem.aPurchaseOrderReceiptID = @ID) ", dr.GetGuid("aID"));
					while(dr2.Read())
					{
						ItemRow = ds.Tables["Item"].NewRow();
						ItemRow["ItemID"] = dr2.GetGuid("aID");
						ItemRow[@"LT_O_PartWarehouse"] = dr2.GetString("aPartWarehouseName");
						// The part's display text is built from its name, number, UPC,
						// manufacturer, category and assembly, using the global default part
						// display format.
						ItemRow[@"LT_O_Part"] = Part.PartDisplayFormatter(dr2.GetString("aName"),dr2.GetString("aPARTNUMBER"),dr2.GetString("aUPC"),dr2.GetString("aMANUFACTURERNAME"),dr2.GetString("aPARTCATEGORYNAME"), dr2.GetString("aPARTASSEMBLYNAME"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
						ItemRow[@"LT_PurchaseOrderReceiptItem_Label_QuantityReceived"] = dr2.GetDecimal("aQuantityReceived");
						// Each item row carries its receipt's ID, linking it to the matching
						// PurchaseOrderReceipt row.
						ItemRow[@"PurchaseOrderReceiptID"] = dr.GetGuid("aID");
						ItemRow[@"LT_PurchaseOrderReceiptItem_Label_ReceiptCost"] = dr2.GetDecimal("aReceiptCost");
						ItemRow[@"LT_Part_Label_Retail"] = dr2.GetDecimal("aRetail");
						// The PO number is stored as text in the report column.
						ItemRow[@"LT_PurchaseOrder_Label_PONumber"] = dr2.GetInt32("aPONumber").ToString();

						ds.Tables[@"Item"].Rows.Add(ItemRow);

						//S/N's
						//now build sets of serial numbers for each part
						SafeDataReader dr3 = DBUtil.GetReaderFromSQLString("SELECT aSerialNumber FROM aPartSerial WHERE (aPurchaseOrderReceiptItemID = @ID)", dr2.GetGuid("aID"));
						while (dr3.Read())
						{
							ItemRow = ds.Tables["SN"].NewRow();
							// Each serial number row is tied to its item through ParentItemID,
							// which holds the item's ID.
							ItemRow["ParentItemID"] = dr2.GetGuid("aID");
							ItemRow[@"LT_Common_Label_SerialNumber"] = dr3.GetString("aSerialNumber");
							ds.Tables[@"SN"].Rows.Add(ItemRow);
						}
						dr3.Close();
					    
					}
					dr2.Close();
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}
		}
		#endregion
	}
}
