/*
 * Builds a read-only grid list with one row per labor record on workorder items. Each row is
 * joined up to its item, its workorder, the preventive maintenance record and their lookup tables.
 * The public factories and the internal Get wrap their inputs in a private Criteria for the data
 * portal, while the empty cases return a new list directly. DataPortal_Fetch loads the tax code,
 * user and rate pick lists once, builds one SQL statement, and maps each row into a
 * WorkorderPMLaborListInfo. Names come from those lists, and net, tax and line totals are computed
 * in code. The static keys and the property attributes describe the list to the grid and report
 * layers.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read only list of the labor records on WorkorderPreventiveMaintenance work order items
    /// </summary>
    [Serializable()]
    public class WorkorderPMLaborList : ReadOnlyCollectionBase
    {
        protected WorkorderPMLaborList()
        {
        }

        /// <summary>
        /// Positional access in load order. The index goes straight to the underlying list, so an
        /// out-of-range index throws from there.
        /// </summary>
        public WorkorderPMLaborListInfo this[int Item]
        {
            get { return (WorkorderPMLaborListInfo)List[Item]; }
        }

        /// <summary>
        /// Looks up by workorder ID, not labor ID, and returns the display text of the first row
        /// for that workorder, which is the maintenance number. A workorder with several labor rows
        /// appears several times, and the first one wins. An unknown ID yields "Missing: " followed
        /// by the Guid.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderPMLaborListInfo item in List)
                    if (item.mWorkorder.Value == ItemID)
                        return item.mWorkorder.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// A linear scan using the struct's Equals, so two rows match when their labor IDs are the
        /// same, even if other fields differ.
        /// </summary>
        public bool Contains(WorkorderPMLaborListInfo obj)
        {
            foreach (WorkorderPMLaborListInfo item in List)
                if (item.Equals(obj))
                    return true;
            return false;
        }

        /// <summary>
        /// Static descriptors read outside this class: the report key, the base object type, the
        /// row type, the locale key and the hidden column that holds each row's labor ID.
        /// </summary>
        public static string ReportKey { get { return "WorkorderPMLaborList"; } }
        public static string DetailedReportKey { get { return ""; } }
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.WorkorderPreventiveMaintenance; } }
        public static Type ListRecordType { get { return typeof(WorkorderPMLaborListInfo); } }
        public string LocaleKey { get { return "WorkorderItemLabor.Label.List"; } }
        public static string IDField { get { return "LT_WorkorderItemLabor_Label_ID"; } }
        /// <summary>
        /// Reuses the detailed ID field of WorkorderPMList instead of defining its own.
        /// </summary>
        public static string IDFieldDetailed { get { return WorkorderPMList.IDFieldDetailed; } }

        internal static WorkorderPMLaborList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // Passes a criteria filter, an ID list and a record cap together. When IDList is not
            // null, the fetch ignores the filter and uses the IDs.
            return (WorkorderPMLaborList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static WorkorderPMLaborList GetList(string xmlCriteria)
        {
            // -1 produces no TOP clause, so every matching row is returned. A null IDList selects
            // the XML-criteria path.
            return (WorkorderPMLaborList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static WorkorderPMLaborList GetListForSingleItem(Guid WorkorderItemLaborID)
        {
            // Wraps the single labor ID in a one-element list and reuses the ID-list path.
            return GetListFromIDList(new List<Guid>() { WorkorderItemLaborID });
        }

        public static WorkorderPMLaborList GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns an empty collection without building any SQL.
            if (IDList.Count == 0)
                return new WorkorderPMLaborList();
            return (WorkorderPMLaborList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static WorkorderPMLaborList GetEmptyList()
        {
            // Built directly; no database access happens.
            return new WorkorderPMLaborList();
        }

        /// <summary>
        /// A value type holding one grid row. Each public property returns an internal field that
        /// only the fetch assigns. Display attributes tell the grid how to show the property, and
        /// SqlColumnName, where present, ties it to database columns.
        /// </summary>
        [Serializable()]
        public struct WorkorderPMLaborListInfo
        {
            internal Guid mWorkorderID;
            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID { get { return mWorkorderID; } }

            /// <summary>
            /// The cell pairs the workorder ID with the maintenance number converted to text.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance { get { return mWorkorder; } }

            internal GridNameValueCellItem mClient;
            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }

            internal GridNameValueCellItem mProject;
            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project { get { return mProject; } }

            internal GridNameValueCellItem mRegion;
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }

            internal GridNameValueCellItem mCategory;
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory { get { return mCategory; } }

            internal string mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber { get { return mInternalReferenceNumber; } }

            internal string mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mCustomerReferenceNumber; } }

            internal string mCustomerContactName;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mCustomerContactName; } }

            internal string mSummary;
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            internal bool mOnsite;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite { get { return mOnsite; } }

            internal bool mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted { get { return mServiceCompleted; } }

            internal GridNameValueCellItem mClientGroup;
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }

            internal GridNameValueCellItem mDispatchZone;
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }

            internal GridNameValueCellItem mStatus;
            /// <summary>
            /// Status comes from the maintenance record, not the workorder. Its color comes from
            /// the hidden property whose name ColorField gives.
            /// </summary>
            [SqlColumnName("aWorkorderStatus.aName", "aWorkorderPreventiveMaintenance.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "LT_WorkorderStatus_Label_ARGB")]
            public GridNameValueCellItem LT_O_WorkorderStatus { get { return mStatus; } }

            /// <summary>
            /// Holds the status row's AARGB value; the status cell's ColorField names this
            /// property.
            /// </summary>
            internal int mStatusARGB;
            [Display(DisplayType.Hidden)]
            public int LT_WorkorderStatus_Label_ARGB { get { return mStatusARGB; } }

            internal SmartDate mStopGeneratingDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate { get { return mStopGeneratingDate.DBValue; } }

            internal SmartDate mNextServiceDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate { get { return mNextServiceDate.DBValue; } }

            /// <summary>
            /// Stored in the database as a short and cast to AyaDayOfWeek during the fetch.
            /// </summary>
            internal AyaDayOfWeek mDayOfTheWeek;
            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek { get { return mDayOfTheWeek; } }

            internal bool mActive;
            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Common_Label_Active { get { return mActive; } }

            internal Guid mWorkorderItemID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID { get { return mWorkorderItemID; } }

            internal string mWorkorderItemSummary;
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary { get { return mWorkorderItemSummary; } }

            internal GridNameValueCellItem mWorkorderItemType;
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID { get { return mWorkorderItemType; } }

            internal SmartDate mRequestDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate { get { return mRequestDate.DBValue; } }

            internal GridNameValueCellItem mPriority;
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID { get { return mPriority; } }

            internal GridNameValueCellItem mWorkorderItemStatus;
            /// <summary>
            /// Item status has its own color property, WorkorderItemStatusARGB, which ColorField
            /// names here.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID { get { return mWorkorderItemStatus; } }

            internal int mWorkorderItemStatusARGB;
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB { get { return mWorkorderItemStatusARGB; } }

            internal GridNameValueCellItem mSerial;
            /// <summary>
            /// The display text is formatted from model number, model name, vendor, serial and unit
            /// description using the global unit name format, not from the serial alone.
            /// </summary>
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }

            internal GridNameValueCellItem mUnitModel;
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel { get { return mUnitModel; } }

            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType { get { return mWorkorderItemUnitServiceType; } }

            internal bool mWarrantyService;
            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService { get { return mWarrantyService; } }

            internal string mTechNotes;
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_TechNotes { get { return mTechNotes; } }

            /// <summary>
            /// Identity of the row; Equals compares only this field.
            /// </summary>
            internal Guid mWorkorderItemLaborID;
            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItemLabor_Label_ID { get { return mWorkorderItemLaborID; } }

            internal GridNameValueCellItem mLaborUser;
            [SqlColumnName("aUser.aLastName", "aWorkorderItemLabor.aUserID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_WorkorderItemLabor_Label_UserID { get { return mLaborUser; } }

            /// <summary>
            /// Rate name, charge and unit come from the rate pick list loaded for the fetch. Only
            /// the account number is read from the joined rate table.
            /// </summary>
            internal string mLaborServiceRate;
            [SqlColumnName("aRate.aName")]
            [Display(DisplayType.Text, RootObjectType = RootObjectTypes.Rate)]
            public string LT_WorkorderItemLabor_Label_ServiceRateID { get { return mLaborServiceRate; } }

            internal string mLaborServiceRateAccountNumber;
            [SqlColumnName("aRate.AACCOUNTNUMBER")]
            [Display(DisplayType.Text, RootObjectType = RootObjectTypes.Rate)]
            public string LT_Rate_Label_AccountNumber { get { return mLaborServiceRateAccountNumber; } }

            internal decimal mLaborRateCharge;
            [SqlColumnName("aRate.aCharge")]
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemLabor_Label_LaborRateCharge { get { return mLaborRateCharge; } }

            internal string mLaborRateUnit;
            [SqlColumnName("aRateUnitChargeDescription.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_RateUnitChargeDescription { get { return mLaborRateUnit; } }

            /// <summary>
            /// The tax code name and its rates and flags are likewise taken from the tax code pick
            /// list.
            /// </summary>
            internal string mLaborTaxRateSale;
            [SqlColumnName("aTaxCode.aName")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemLabor_Label_TaxCodeID { get { return mLaborTaxRateSale; } }

            internal decimal mLaborTaxA;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxA { get { return mLaborTaxA; } }

            internal decimal mLaborTaxB;
            [SqlColumnName("grid")]
            [Display(DisplayType.Percentage)]
            public decimal LT_TaxCode_Label_TaxB { get { return mLaborTaxB; } }

            /// <summary>
            /// When the labor line has no tax code, both exemption flags are true and both rates
            /// are zero.
            /// </summary>
            internal bool mLaborTaxAExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxAExempt { get { return mLaborTaxAExempt; } }

            internal bool mLaborTaxBExempt;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxBExempt { get { return mLaborTaxBExempt; } }

            internal bool mLaborTaxOnTax;
            [SqlColumnName("grid")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_TaxCode_Label_TaxOnTax { get { return mLaborTaxOnTax; } }

            internal SmartDate mServiceStartDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemLabor_Label_ServiceStartDate { get { return mServiceStartDate.DBValue; } }

            internal SmartDate mServiceStopDate;
            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItemLabor_Label_ServiceStopDate { get { return mServiceStopDate.DBValue; } }

            internal decimal mServiceRateQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemLabor_Label_ServiceRateQuantity { get { return mServiceRateQuantity; } }

            internal decimal mNoChargeQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemLabor_Label_NoChargeQuantity { get { return mNoChargeQuantity; } }

            internal string mServiceDetails;
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_WorkorderItemLabor_Label_ServiceDetails { get { return mServiceDetails; } }

            /// <summary>
            /// Net, the tax values and the line total are computed per row in the fetch, each
            /// rounded to two places away from zero.
            /// </summary>
            internal decimal mNet;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_NetValue { get { return mNet; } }

            internal decimal mTaxAValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxAValue { get { return mTaxAValue; } }

            internal decimal mTaxBValue;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_TaxCode_Label_TaxBValue { get { return mTaxBValue; } }

            internal decimal mLineTotal;
            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_UI_Label_LineTotal { get { return mLineTotal; } }


            /// <summary>
            /// Only the labor ID decides equality. This overload takes the struct directly, and
            /// Contains calls it with a row of that type.
            /// </summary>
            public bool Equals(WorkorderPMLaborListInfo obj)
            {
                return mWorkorderItemLaborID.Equals(obj.mWorkorderItemLaborID);
            }
        }

        /// <summary>
        /// Carries the three inputs through the data portal. IDList is null on the XML-criteria
        /// path.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;

            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            // The three pick lists are loaded before the query, so every row resolves user, rate
            // and tax names from memory rather than with extra queries.
            TaxCodeList taxcodes = TaxCodeList.GetList();
            UserPickList userlist = UserPickList.GetList(false);
            RatePickList rates = RatePickList.GetList(false);
            Criteria crit = (Criteria)Criteria;

            // A row needs a labor record, because the IS NOT NULL test drops items without labor,
            // and a maintenance row, because of the INNER JOIN. The workorder type condition
            // narrows the set further. All other tables are LEFT OUTER joined, so a missing lookup
            // leaves empty values instead of removing the row.
            string q = "SELECT ~MAXRECS~ " +
                "aWorkorder.aID AS aWorkorderID, aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, " +
                "aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName, aRegion.aID AS aRegionID, aWorkorderCategory.aName AS " +
                "aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aInternalReferenceNumber, aWorkorder.aCustomerReferenceNumber, " +
                "aWorkorder.aCustomerContactName, aWorkorder.aSummary, aWorkorder.aOnsite, aWorkorder.aServiceCompleted, ACLIENT.aClientGroupID, aClientGroup.aName AS " +
                "aClientGroupName, ACLIENT.aDispatchZoneID, aDispatchZone.aName AS aDispatchZoneName, aWorkorderStatus.aName AS aWorkorderStatusName, " +
                "aWorkorderStatus.aID AS aWorkorderStatusID, aWorkorderStatus.AARGB, aWorkorderPreventiveMaintenance.aStopGeneratingDate, " +
                "aWorkorderPreventiveMaintenance.aNextServiceDate, aWorkorderPreventiveMaintenance.aDayOfTheWeek, aWorkorderPreventiveMaintenance.AACTIVE AS aPMActive, " +
                "AWORKORDERITEM.aID AS aWorkorderItemID, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID, aWorkorderItemType.aName AS " +
                "aTypeName, AWORKORDERITEM.aRequestDate, AWORKORDERITEM.aPriorityID, aPriority.aName AS aPriorityName, AWORKORDERITEM.aWorkorderStatusID AS " +
                "aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.AARGB AS aWIARGB, AWORKORDERITEM.aUnitID, " +
                "aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber, " +
                "aUnitModelVendor.aName AS aUnitVendorName, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, aUnitServiceType.aName AS aWIUnitServiceTypeName, " +
                "AWORKORDERITEM.aWarrantyService, AWORKORDERITEM.aTechNotes, aWorkorderItemLabor.aID AS aWorkorderItemDetailID, aWorkorderItemLabor.aUserID AS " +
                "aWILUserID, aWorkorderItemLabor.aServiceRateID AS aWILRateID, aWorkorderItemLabor.aTaxRateSaleID AS aWILTaxRateSaleID, " +
                "aWorkorderItemLabor.aServiceStartDate, aWorkorderItemLabor.aServiceStopDate, aWorkorderItemLabor.aServiceRateQuantity, " +
                "aWorkorderItemLabor.aNoChargeQuantity, aWorkorderItemLabor.aServiceDetails, aRate.AACCOUNTNUMBER AS aWILRateAccount " +
                "FROM AWORKORDER " +
                "LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
                "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
                "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
                "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
                "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
                "LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID) " +
                "INNER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERID=AWORKORDER.AID) " +
                "LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERPREVENTIVEMAINTENANCE.AWORKORDERSTATUSID=AWORKORDERSTATUS.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
                "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) " +
                "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) " +
                "LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) " +
                "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) " +
                "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) " +
                "LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) " +
                "LEFT OUTER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID=AWORKORDERITEMLABOR.AWORKORDERITEMID) " +
                "LEFT OUTER JOIN ARATE ON (AWORKORDERITEMLABOR.ASERVICERATEID=ARATE.AID) " +
                "LEFT OUTER JOIN ARATEUNITCHARGEDESCRIPTION ON (ARATE.ARATEUNITCHARGEDESCRIPTIONID=ARATEUNITCHARGEDESCRIPTION.AID) " +
                "LEFT OUTER JOIN ATAXCODE ON (AWORKORDERITEMLABOR.ATAXRATESALEID=ATAXCODE.AID) " +
                "LEFT OUTER JOIN AUSER ON (AWORKORDERITEMLABOR.AUSERID=AUSER.AID) " +
                "WHERE (aWorkorder.aWorkorderType = 2) AND (aWorkorderItemLabor.aID IS NOT NULL) ";

            // Example: MaxRecords 50 turns the placeholder into "TOP 50". Zero or -1 removes the
            // placeholder and returns all rows.
            if (crit.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            DBCommandWrapper cm;
            // On the ID-list path, the XML filter, grid sort and region filter are not applied,
            // and rows are ordered by workorder ID.
            if (crit.IDList != null)
            {
                StringBuilder sbIN = new StringBuilder();
                sbIN.Append(" AND (aWorkorderItemLabor.aID in (");
                foreach (Guid gItem in crit.IDList)
                {
                    // Each Guid is written in uppercase inside braces and single quotes, followed
                    // by a comma. Two IDs therefore give '{first}','{second}', once the trailing
                    // comma is cut.
                    sbIN.Append("'{");
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}',");
                }
                // Drops the final comma left by the loop before both parentheses are closed.
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " ORDER BY aWorkorder.aID ");
            }
            else
            {
                // On the criteria path, the grid's column filter and sort order come from the XML
                // and are appended after the fixed WHERE. The whole statement then goes through
                // the region filter.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
            }

            // The using block closes the reader even if mapping a row throws.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {
                while (dr.Read())
                {
                    WorkorderPMLaborListInfo info = new WorkorderPMLaborListInfo();
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The workorder ID is read twice: once for the hidden ID field and once as the
                    // value behind the maintenance-number cell.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);
                    info.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    info.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    info.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    info.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    info.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    info.mCustomerContactName = dr.GetString("aCustomerContactName");
                    info.mSummary = dr.GetString("aSummary");
                    info.mOnsite = dr.GetBoolean("aOnsite");
                    info.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    info.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    info.mStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderStatusID"), dr.GetString("aWorkorderStatusName"), RootObjectTypes.WorkorderStatus);
                    info.mStatusARGB = dr.GetInt32("AARGB");
                    // Maintenance and item dates are converted to local time as they are read.
                    info.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
                    info.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
                    // The stored short is cast straight to AyaDayOfWeek with no range check.
                    info.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
                    info.mActive = dr.GetBoolean("aPMActive");
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");
                    info.mTechNotes = dr.GetString("aTechNotes");
                    info.mWorkorderItemLaborID = dr.GetGuid("aWorkorderItemDetailID");
                    Guid userID = dr.GetGuid("aWILUserID");
                    // The user's display text comes from the user pick list, indexed by ID.
                    info.mLaborUser = new GridNameValueCellItem(userID, userlist[userID], RootObjectTypes.User);
                    // Quantity is read before the rate branch because the unit label depends on
                    // it.
                    info.mServiceRateQuantity = dr.GetDecimal("aServiceRateQuantity");
                    Guid rateID = dr.GetGuid("aWILRateID");
                    // With no service rate, the name and unit are blank and the charge is zero,
                    // which makes net, both taxes and the total zero for the row.
                    if (rateID != Guid.Empty)
                    {
                        RatePickList.RatePickListInfo rate = rates[rateID];
                        info.mLaborServiceRate = rate.Name;
                        info.mLaborRateCharge = rate.Charge;
                        // The unit label is singular only when the quantity is exactly 1;
                        // quantities such as 0, 0.5 or 2 take the plural.
                        if (info.mServiceRateQuantity == 1)
                            info.mLaborRateUnit = rate.UnitNameSingle;
                        else
                            info.mLaborRateUnit = rate.UnitNamePlural;
                    }
                    else
                    {
                        info.mLaborServiceRate = "";
                        info.mLaborRateCharge = 0;
                        info.mLaborRateUnit = "";
                    }
                    // The account number comes from the joined rate row, so it is read even when
                    // the rate ID is empty.
                    info.mLaborServiceRateAccountNumber = dr.GetString("aWILRateAccount");
                    Guid taxID = dr.GetGuid("aWILTaxRateSaleID");
                    // With no tax code, the row is exempt from both taxes at zero rates and has
                    // tax-on-tax off.
                    if (taxID != Guid.Empty)
                    {
                        TaxCodeList.TaxCodeListInfo tax = taxcodes[taxID];
                        info.mLaborTaxRateSale = tax.Name;
                        info.mLaborTaxA = tax.TaxA;
                        info.mLaborTaxB = tax.TaxB;
                        info.mLaborTaxAExempt = tax.TaxAExempt;
                        info.mLaborTaxBExempt = tax.TaxBExempt;
                        info.mLaborTaxOnTax = tax.TaxOnTax;
                    }
                    else
                    {
                        info.mLaborTaxRateSale = "";
                        info.mLaborTaxA = 0;
                        info.mLaborTaxB = 0;
                        info.mLaborTaxAExempt = true;
                        info.mLaborTaxBExempt = true;
                        info.mLaborTaxOnTax = false;
                    }
                    // Labor start and stop dates are converted to local time in the same way as
                    // the item dates.
                    info.mServiceStartDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceStartDate"));
                    info.mServiceStopDate = DBUtil.ToLocal(dr.GetSmartDate("aServiceStopDate"));
                    info.mNoChargeQuantity = dr.GetDecimal("aNoChargeQuantity");
                    info.mServiceDetails = dr.GetString("aServiceDetails");
                    // Example: quantity 1.5 at charge 45.00 gives net 67.50. With TaxA 0.05, tax A
                    // is 3.375, which rounds away from zero to 3.38.
                    info.mNet = Decimal.Round(info.mServiceRateQuantity * info.mLaborRateCharge, 2, MidpointRounding.AwayFromZero);
                    info.mTaxAValue = Decimal.Round(info.mNet * info.mLaborTaxA, 2, MidpointRounding.AwayFromZero);
                    // With tax-on-tax, tax B applies to net plus tax A: (67.50 + 3.38) × 0.07 =
                    // 4.9616, rounded to 4.96. Without it, 67.50 × 0.07 = 4.725 rounds away from
                    // zero to 4.73.
                    if (info.mLaborTaxOnTax)
                        info.mTaxBValue = Decimal.Round((info.mNet + info.mTaxAValue) * info.mLaborTaxB, 2, MidpointRounding.AwayFromZero);
                    else
                        info.mTaxBValue = Decimal.Round(info.mNet * info.mLaborTaxB, 2, MidpointRounding.AwayFromZero);
                    // Continuing the example with tax-on-tax: 67.50 + 4.96 + 3.38 = 75.84. Each
                    // part is already rounded, so the total only adds them.
                    info.mLineTotal = Decimal.Round(info.mNet + info.mTaxBValue + info.mTaxAValue, 2, MidpointRounding.AwayFromZero);
                    // Rows are added in reader order, so positions in the integer indexer follow
                    // the SQL sort.
                    InnerList.Add(info);
                }
            }
        }
    }
}
