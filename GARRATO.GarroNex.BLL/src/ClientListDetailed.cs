/*
 * Loads a read-only list of clients for grids, one row per client. Each row joins the client's
 * head office, dispatch zone, group, region, contract, last workorder service number, physical and
 * postal address, newest service bank balances, contact fields and custom fields. The static
 * factories wrap their arguments in a private Criteria and pass it to DataPortal.Fetch, which runs
 * DataPortal_Fetch on a new instance. That method builds either an ID-list query or a filtered
 * query from grid XML, runs it, and copies each row into a ClientListDetailedInfo struct held in
 * InnerList. The indexers and Contains then search InnerList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Collections;
using System.Data.SqlClient;
using System.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read only list for generic user grid in workookde manager
    /// </summary>
    [Serializable()]
    public class ClientListDetailed : ReadOnlyCollectionBase
    {

        #region Factory methods
        /// <summary>
        /// Sends both a filter and an ID list. DataPortal_Fetch tests IDList first, so when IDList
        /// is non-null, Filter and MaxRecords have no effect on the query.
        /// </summary>
        internal static ClientListDetailed Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // DataPortal.Fetch returns object, so the result is cast back to this list type. The
            // rows are already loaded into InnerList by DataPortal_Fetch.
            return (ClientListDetailed)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        //Get a list by criteria XML
        public static ClientListDetailed GetListByCriteria(string xmlCriteria)
        {
            // A null ID list routes the fetch to the filter branch, which reads xmlCriteria. A
            // MaxRecords of -1 removes the ~MAXRECS~ placeholder, so there is no TOP limit.
            return (ClientListDetailed)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        //Multipurpose version which takes a single ID and will handle it or empty and will return an empty list
        public static ClientListDetailed GetListForSingleItem(Guid ClientID)
        {
            // A Guid.Empty argument still becomes a one-item list and goes to the database. The
            // result is empty only because no client row matches that ID.
            List<Guid> IDList = new List<Guid>();
            IDList.Add(ClientID);
            return ClientListDetailed.GetListFromIDList(IDList);
        }

        //Required for user grid and workorder manager
        public static ClientListDetailed GetListFromIDList(List<Guid> IDList)
        {
            // With zero IDs the IN-list builder in DataPortal_Fetch would trim the opening
            // parenthesis and produce " AND (aClient.aID in)) ". Returning early avoids that and
            // skips the database. A null IDList throws here, on Count.
            if (IDList.Count == 0)
                return new ClientListDetailed();//empty


            // The empty criteria string is never read, because a non-null IDList selects the ID
            // branch.
            return (ClientListDetailed)DataPortal.Fetch(new Criteria("", IDList, -1));
        }




        /// <summary>
        /// Gives callers an empty list without any database call, using the same protected
        /// constructor as the empty-ID case.
        /// </summary>
        public static ClientListDetailed GetEmptyList() { return new ClientListDetailed(); }

        #endregion

        #region DataAccess

        /// <summary>
        /// The data portal calls this with the Criteria built by a factory. It fills InnerList in
        /// the order of the query's ORDER BY clause.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // Declared outside the try so that the finally block can close the reader if anything
            // fails.
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper com;
                // The branch depends only on whether IDList is null, not on whether the list is
                // empty.
                if (crit.IDList != null)
                {//ID fetch
                    // Builds an IN clause from the IDs. For two IDs the result is " AND
                    // (aClient.aID in ('{...}','{...}')) ". Each GUID uses the braced "B" format,
                    // upper-cased.
                    StringBuilder IDs = new StringBuilder();
                    IDs.Append(" AND (aClient.aID in (");
                    foreach (Guid IDX in crit.IDList)
                    {
                        IDs.Append("'");
                        IDs.Append(IDX.ToString("B").ToUpperInvariant());
                        IDs.Append("',");
                    }
                    // Drops the comma left after the last quoted ID. This relies on at least one
                    // ID, which GetListFromIDList ensures.
                    IDs.Length = IDs.Length - 1;
                    IDs.Append(")) ");

                    // Both aPHYSICAL and aPOSTAL join the same address table on the client ID. The
                    // WHERE keeps address type 2 under aPHYSICAL and type 1 under aPOSTAL, so a
                    // client with one address of each type gives one row, not every pairing. Each
                    // balance subquery takes the newest aServiceBank row by aCreated. This branch
                    // has no TOP clause, so MaxRecords is not applied here.
                    String Sql = "" +
                    "SELECT " +
                    //NOTE: Changes here to fields must be reflected in the EDITED select below in direct select of single item
                    //AND must be updated in clientEdit.BeginEdit
                    //AND if anything is added that is actually an ID (as opposed to a reference ID retrievable from this) or
                    // is a field not allowed to be null must also be updated in ClientList/clientEdit.DataPortal_Insert because sql insert can't insert nulls
                    "ACLIENT.aID, ACLIENT.aName, ACLIENT.aModified,  " +
                    "ACLIENT.AACTIVE, ACLIENT.aUsesBanking,  " +
                    "ACLIENT.aBillHeadOffice, ACLIENT.aWebAddress,  " +
                    "ACLIENT.aDispatchZoneID, " +
                    "ACLIENT.aClientGroupID,  " +
                    "ACLIENT.aLastWorkorderID,  " +
                    "ACLIENT.aLastServiceDate, " +

                    "(SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, " +
                    "(SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL,  " +
                    "(SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL,  " +

                    "ACLIENT.AACCOUNTNUMBER, aHeadOffice.aName AS aHeadOfficeName, aHeadOffice.aID AS aHeadOfficeID, aDispatchZone.aName AS aDispatchZoneName,  " +
                    "ACLIENT.aRegionID, aRegion.aName AS aRegionName, aClientGroup.aName AS aClientGroupName, " +
                    "aPHYSICAL.aDeliveryAddress, aPHYSICAL.aCity, aPHYSICAL.aStateProv, aPHYSICAL.aCountry,  " +
                    "aPHYSICAL.aPostal, aPHYSICAL.AADDRESSTYPE,  " +
                    "aPHYSICAL.aLongitude, aPHYSICAL.aLatitude,  " +
                    "aWorkorderService.aServiceNumber,  " +
                    "ACLIENT.aContractID, " +
                    "aContract.aName AS aContractName, " +
                    "ACLIENT.aContractExpires, " +

                    "aPHYSICAL.aCountryCode,  " +
                    "aPOSTAL.AADDRESSTYPE AS aPAddressType,  " +
                    "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  " +
                    "aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, aPOSTAL.aCountryCode AS aPCountryCode,  " +
                    "aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, ACLIENT.aCustom1, ACLIENT.aCustom2,  " +
                    "ACLIENT.aCustom3, ACLIENT.aCustom4,  " +
                    "ACLIENT.aCustom5, ACLIENT.aCustom6,  " +
                    "ACLIENT.aCustom7, ACLIENT.aCustom8, ACLIENT.aCustom9,  " +
                    "ACLIENT.aCustom0, ACLIENT.aTechNotes,  " +
                    "ACLIENT.aNotes, ACLIENT.aPopUpNotes,  " +
                    //Contact item
                    "ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, ACLIENT.APHONE4, ACLIENT.APHONE5, ACLIENT.ACONTACTNOTES " +

                    "FROM  " +
                    "ACLIENT " +

                    //Database join modifiers
                    "LEFT OUTER JOIN ADISPATCHZONE " +
                    "ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
                    "LEFT OUTER JOIN ACLIENTGROUP " +
                    "ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
                    "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (ACLIENT.AID=aPHYSICAL.AROOTOBJECTID)  " +
                    "LEFT OUTER JOIN AADDRESS aPOSTAL ON (ACLIENT.AID=aPOSTAL.AROOTOBJECTID)  " +
                    "LEFT OUTER JOIN ACONTRACT ON (ACLIENT.ACONTRACTID=ACONTRACT.AID)  " +
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  " +
                    "LEFT OUTER JOIN AWORKORDERSERVICE ON (ACLIENT.ALASTWORKORDERID=AWORKORDERSERVICE.AWORKORDERID)  " +
                    "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
                    "WHERE (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1) " +
                    IDs.ToString() +
                    "ORDER BY ACLIENT.ANAME " +
                    "";
                    // The ID list is written into the SQL text itself; no parameter is used for
                    // it.
                    com = DBUtil.DB.GetSqlStringCommandWrapper(Sql);
                }
                else
                {
                    //Filter fetch
                    //NOTE: max recs is typically always included in this string too

                    //With region wheres
                    string subqry1 = " (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) ";
                    // Each subquery repeats the matching select-list expression. SQL Server does
                    // not allow a WHERE clause to refer to a select-list alias such as HOURSBAL.
                    string subqry2 = " (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) ";
                    string subqry3 = " (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) ";

                    // Turns the grid criteria XML into the filter text that follows the fixed
                    // WHERE conditions. The column names it contains are rewritten below to match
                    // this query.
                    string filter = AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false);
                    //Replace refs with derived db object calls
                    filter = filter.Replace("CURRENCYBAL", subqry1);
                    // Each balance alias in the filter becomes its full subquery, so a condition
                    // on CURRENCYBAL filters on the newest bank row's currency balance.
                    // String.Replace is case-sensitive, so only the upper-case alias matches.
                    filter = filter.Replace("INCIDENTSBAL", subqry2);
                    // The next Replace maps the table name AADDRESS to the alias aPHYSICAL,
                    // because the joins give the address table only aliases. Address conditions
                    // therefore apply to the physical address, not the postal one.
                    filter = filter.Replace("HOURSBAL", subqry3);
                    //Translate order
                    filter = filter.Replace("AADDRESS", "aPHYSICAL");



                    // The sort columns come from the same XML. ORDER BY may name select-list
                    // aliases such as HOURSBAL, so only the address table name needs translating
                    // here.
                    string orderBy = AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    //Translate sort order fields to actual primary table query column names
                    orderBy = orderBy.Replace("AADDRESS", "aPHYSICAL");


                    /////////////////////////
                    string mainSelect = "SELECT ~MAXRECS~ ACLIENT.aID, ACLIENT.aName, ACLIENT.aModified,  " +
                    "ACLIENT.AACTIVE, ACLIENT.aUsesBanking,  " +
                    "ACLIENT.aBillHeadOffice, ACLIENT.aWebAddress,  " +
                    "ACLIENT.aDispatchZoneID, " +
                    "ACLIENT.aClientGroupID,  " +
                    "ACLIENT.aLastWorkorderID,  " +
                    "ACLIENT.aLastServiceDate, " +

                    "(SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, " +
                    "(SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL,  " +
                    "(SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = ACLIENT.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL,  " +

                    "ACLIENT.AACCOUNTNUMBER, aHeadOffice.aName AS aHeadOfficeName, aHeadOffice.aID AS aHeadOfficeID, aDispatchZone.aName AS aDispatchZoneName,  " +
                    "ACLIENT.aRegionID, aRegion.aName AS aRegionName, aClientGroup.aName AS aClientGroupName, " +
                    "aPHYSICAL.aDeliveryAddress, aPHYSICAL.aCity, aPHYSICAL.aStateProv, aPHYSICAL.aCountry,  " +
                    "aPHYSICAL.aPostal, aPHYSICAL.AADDRESSTYPE,  " +
                    "aPHYSICAL.aLongitude, aPHYSICAL.aLatitude,  " +
                    "aWorkorderService.aServiceNumber,  " +
                    "ACLIENT.aContractID, " +
                    "aContract.aName AS aContractName, " +
                    "ACLIENT.aContractExpires, " +

                    "aPHYSICAL.aCountryCode,  " +
                    "aPOSTAL.AADDRESSTYPE AS aPAddressType,  " +
                    "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  " +
                    "aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, aPOSTAL.aCountryCode AS aPCountryCode,  " +
                    "aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, ACLIENT.aCustom1, ACLIENT.aCustom2,  " +
                    "ACLIENT.aCustom3, ACLIENT.aCustom4,  " +
                    "ACLIENT.aCustom5, ACLIENT.aCustom6,  " +
                    "ACLIENT.aCustom7, ACLIENT.aCustom8, ACLIENT.aCustom9,  " +
                    "ACLIENT.aCustom0, ACLIENT.aTechNotes,  " +
                    "ACLIENT.aNotes, ACLIENT.aPopUpNotes,  " +
                    //Contact item
                    "ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, ACLIENT.APHONE4, ACLIENT.APHONE5, ACLIENT.ACONTACTNOTES " +

                    "FROM  " +
                    "ACLIENT ACLIENT " +

                    //Database join modifiers
                    "LEFT OUTER JOIN ADISPATCHZONE " +
                    "ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
                    "LEFT OUTER JOIN ACLIENTGROUP " +
                    "ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
                    "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (ACLIENT.AID=aPHYSICAL.AROOTOBJECTID)  " +
                    "LEFT OUTER JOIN AADDRESS aPOSTAL ON (ACLIENT.AID=aPOSTAL.AROOTOBJECTID)  " +
                    "LEFT OUTER JOIN ACONTRACT ON (ACLIENT.ACONTRACTID=ACONTRACT.AID)  " +
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  " +
                    "LEFT OUTER JOIN AWORKORDERSERVICE ON (ACLIENT.ALASTWORKORDERID=AWORKORDERSERVICE.AWORKORDERID)  " +
                    "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
                    "WHERE " +
                    "(aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1) \r\n ";
                    // The region clause goes right after the fixed address-type conditions and
                    // before the grid filter. The filter is followed by "\r\n " so that the ORDER
                    // BY text does not run into it.
                    mainSelect += DBUtil.RegionAClientClause;
                    mainSelect += filter + " \r\n ";
                    // The sort text is appended last. Then ~MAXRECS~ is replaced: a MaxRecords of
                    // 50 gives "SELECT TOP 50 ACLIENT.aID, ...", while 0 or -1 removes the
                    // placeholder and returns all matching rows.
                    mainSelect += orderBy;
                    /////////////////////////

                    if (crit.MaxRecords > 0)
                        mainSelect = mainSelect.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        mainSelect = mainSelect.Replace("~MAXRECS~", "");
                    // The finished statement, with region clause, filter and order, is sent as
                    // plain SQL text.
                    com = DBUtil.DB.GetSqlStringCommandWrapper(mainSelect);
                }
                // The parameter is added after the branch, so the command from either branch
                // carries it.
                com.AddInParameter("@TRUE", DbType.Boolean, true);
                //Execute fetch
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(com));
                // Each column position is found once, by name, before the loop, and rows are then
                // read by index. The names are upper-case while the select uses mixed case;
                // SqlDataReader falls back to a case-insensitive match. A select column that is
                // renamed or removed makes GetOrdinal throw before any row is read.
                int aIDCol = dr.GetOrdinal("AID");
                int aNameCol = dr.GetOrdinal("ANAME");
                int aHeadOfficeIDCol = dr.GetOrdinal("AHEADOFFICEID");
                int aHeadOfficeNameCol = dr.GetOrdinal("AHEADOFFICENAME");
                int aDispatchZoneIDCol = dr.GetOrdinal("ADISPATCHZONEID");
                int aDispatchZoneNameCol = dr.GetOrdinal("ADISPATCHZONENAME");
                int aClientGroupIDCol = dr.GetOrdinal("ACLIENTGROUPID");
                int aClientGroupNameCol = dr.GetOrdinal("ACLIENTGROUPNAME");
                int aRegionIDCol = dr.GetOrdinal("AREGIONID");
                int aRegionNameCol = dr.GetOrdinal("AREGIONNAME");
                int aLastWorkorderIDCol = dr.GetOrdinal("ALASTWORKORDERID");
                int aServiceNumberCol = dr.GetOrdinal("ASERVICENUMBER");
                int aLastServiceDateCol = dr.GetOrdinal("ALASTSERVICEDATE");
                int aContactCol = dr.GetOrdinal("ACONTACT");
                int aEmailCol = dr.GetOrdinal("AEMAIL");
                int aPhoneCol1 = dr.GetOrdinal("APHONE1");
                int aPhoneCol2 = dr.GetOrdinal("APHONE2");
                int aPhoneCol3 = dr.GetOrdinal("APHONE3");
                int aPhoneCol4 = dr.GetOrdinal("APHONE4");
                int aPhoneCol5 = dr.GetOrdinal("APHONE5");
                int aContactNotesCol = dr.GetOrdinal("ACONTACTNOTES");
                int aAccountNumberCol = dr.GetOrdinal("AACCOUNTNUMBER");
                int aDeliveryAddressCol = dr.GetOrdinal("ADELIVERYADDRESS");
                int aCityCol = dr.GetOrdinal("ACITY");
                int aStateProvCol = dr.GetOrdinal("ASTATEPROV");
                int aCountryCol = dr.GetOrdinal("ACOUNTRY");
                int aPostalCol = dr.GetOrdinal("APOSTAL");
                int aActiveCol = dr.GetOrdinal("AACTIVE");
                int aWebAddressCol = dr.GetOrdinal("AWEBADDRESS");
                int aUsesBankingCol = dr.GetOrdinal("AUSESBANKING");
                int aBillHeadOfficeCol = dr.GetOrdinal("ABILLHEADOFFICE");
                int aContractIDCol = dr.GetOrdinal("ACONTRACTID");
                int aContractNameCol = dr.GetOrdinal("ACONTRACTNAME");
                int aContractExpiresCol = dr.GetOrdinal("ACONTRACTEXPIRES");
                int aLatitudeCol = dr.GetOrdinal("ALATITUDE");
                int aLongitudeCol = dr.GetOrdinal("ALONGITUDE");
                int aCountryCodeCol = dr.GetOrdinal("ACOUNTRYCODE");
                int aHoursBalanceCol = dr.GetOrdinal("HOURSBAL");
                int aIncidentsBalanceCol = dr.GetOrdinal("INCIDENTSBAL");
                int aCurrencyBalanceCol = dr.GetOrdinal("CURRENCYBAL");
                int aPostalDeliveryAddressCol = dr.GetOrdinal("APDELIVERYADDRESS");
                int aPostalCityCol = dr.GetOrdinal("APCITY");
                int aPostalStateProvCol = dr.GetOrdinal("APSTATEPROV");
                int aPostalCountryCol = dr.GetOrdinal("APCOUNTRY");
                int aPostalPostalCol = dr.GetOrdinal("APPOSTAL");
                int aCustom1Col = dr.GetOrdinal("ACUSTOM1");
                int aCustom2Col = dr.GetOrdinal("ACUSTOM2");
                int aCustom3Col = dr.GetOrdinal("ACUSTOM3");
                int aCustom4Col = dr.GetOrdinal("ACUSTOM4");
                int aCustom5Col = dr.GetOrdinal("ACUSTOM5");
                int aCustom6Col = dr.GetOrdinal("ACUSTOM6");
                int aCustom7Col = dr.GetOrdinal("ACUSTOM7");
                int aCustom8Col = dr.GetOrdinal("ACUSTOM8");
                int aCustom9Col = dr.GetOrdinal("ACUSTOM9");
                int aCustom0Col = dr.GetOrdinal("ACUSTOM0");
                int aTechNotesCol = dr.GetOrdinal("ATECHNOTES");
                int aNotesCol = dr.GetOrdinal("ANOTES");
                int aPopUpNotesCol = dr.GetOrdinal("APOPUPNOTES");


                // Each row becomes one struct. Rows arrive sorted by client name in the ID branch,
                // or in the grid's chosen order in the filter branch.
                while (dr.Read())
                {
                    ClientListDetailedInfo obj = new ClientListDetailedInfo();
                    // SafeDataReader returns Guid.Empty and "" for database nulls. A client with
                    // no head office, zone, group, region or contract therefore still gets a cell
                    // item, with an empty ID and blank name.
                    obj.mClient = new GridNameValueCellItem(dr.GetGuid(aIDCol), dr.GetString(aNameCol), RootObjectTypes.Client);
                    obj.mHeadOffice = new GridNameValueCellItem(dr.GetGuid(aHeadOfficeIDCol), dr.GetString(aHeadOfficeNameCol), RootObjectTypes.HeadOffice);
                    obj.mDispatchZone = new GridNameValueCellItem(dr.GetGuid(aDispatchZoneIDCol), dr.GetString(aDispatchZoneNameCol), RootObjectTypes.DispatchZone);
                    obj.mClientGroup = new GridNameValueCellItem(dr.GetGuid(aClientGroupIDCol), dr.GetString(aClientGroupNameCol), RootObjectTypes.ClientGroup);
                    obj.mRegion = new GridNameValueCellItem(dr.GetGuid(aRegionIDCol), dr.GetString(aRegionNameCol), RootObjectTypes.Region);
                    // The last workorder cell shows the service number as text. A number of 0,
                    // which is also what a null reads as, is shown as an empty string rather than
                    // "0".
                    obj.mWorkorder = new GridNameValueCellItem(dr.GetGuid(aLastWorkorderIDCol), dr.GetInt32(aServiceNumberCol) == 0 ? "" : dr.GetInt32(aServiceNumberCol).ToString(), RootObjectTypes.Workorder);
                    // The SmartDate is stored as returned by DBUtil.ToLocal. The same is done for
                    // the contract expiry date below.
                    obj.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate(aLastServiceDateCol));
                    obj.mContact = dr.GetString(aContactCol);
                    obj.mEmail = dr.GetString(aEmailCol);
                    obj.mPhone1 = dr.GetString(aPhoneCol1);
                    obj.mPhone2 = dr.GetString(aPhoneCol2);
                    obj.mPhone3 = dr.GetString(aPhoneCol3);
                    obj.mPhone4 = dr.GetString(aPhoneCol4);
                    obj.mPhone5 = dr.GetString(aPhoneCol5);
                    obj.mContactNotes = dr.GetString(aContactNotesCol);
                    obj.mAccountNumber = dr.GetString(aAccountNumberCol);
                    obj.mDeliveryAddress = dr.GetString(aDeliveryAddressCol);
                    obj.mCity = dr.GetString(aCityCol);
                    obj.mStateProv = dr.GetString(aStateProvCol);
                    obj.mCountry = dr.GetString(aCountryCol);
                    obj.mPostal = dr.GetString(aPostalCol);
                    // Null booleans read as false through SafeDataReader.
                    obj.mActive = dr.GetBoolean(aActiveCol);
                    obj.mWebAddress = dr.GetString(aWebAddressCol);
                    obj.mUsesBanking = dr.GetBoolean(aUsesBankingCol);
                    obj.mBillHeadOffice = dr.GetBoolean(aBillHeadOfficeCol);
                    obj.mContract = new GridNameValueCellItem(dr.GetGuid(aContractIDCol), dr.GetString(aContractNameCol), RootObjectTypes.Contract);
                    obj.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate(aContractExpiresCol));
                    // The stored latitude and longitude are strings formatted by the Address
                    // helpers, not the decimal values. A null coordinate reads as 0 before
                    // formatting.
                    obj.mLatitude = Address.LatitudeToString(dr.GetDecimal(aLatitudeCol));
                    obj.mLongitude = Address.LongitudeToString(dr.GetDecimal(aLongitudeCol));
                    obj.mCountryCode = dr.GetString(aCountryCodeCol);
                    // A client with no service bank rows gets a NULL from the subquery, which
                    // reads as 0 here.
                    obj.mHoursBalance = dr.GetDecimal(aHoursBalanceCol);
                    obj.mIncidentsBalance = dr.GetDecimal(aIncidentsBalanceCol);
                    obj.mCurrencyBalance = dr.GetDecimal(aCurrencyBalanceCol);
                    obj.mPDeliveryAddress = dr.GetString(aPostalDeliveryAddressCol);
                    obj.mPCity = dr.GetString(aPostalCityCol);
                    obj.mPStateProv = dr.GetString(aPostalStateProvCol);
                    obj.mPCountry = dr.GetString(aPostalCountryCol);
                    obj.mPPostal = dr.GetString(aPostalPostalCol);
                    obj.mCustom1 = dr.GetString(aCustom1Col);
                    obj.mCustom2 = dr.GetString(aCustom2Col);
                    obj.mCustom3 = dr.GetString(aCustom3Col);
                    obj.mCustom4 = dr.GetString(aCustom4Col);
                    obj.mCustom5 = dr.GetString(aCustom5Col);
                    obj.mCustom6 = dr.GetString(aCustom6Col);
                    obj.mCustom7 = dr.GetString(aCustom7Col);
                    obj.mCustom8 = dr.GetString(aCustom8Col);
                    obj.mCustom9 = dr.GetString(aCustom9Col);
                    obj.mCustom0 = dr.GetString(aCustom0Col);
                    obj.mTechNotes = dr.GetString(aTechNotesCol);
                    obj.mNotes = dr.GetString(aNotesCol);
                    obj.mPopUpNotes = dr.GetString(aPopUpNotesCol);

                    // InnerList stores object references, so the struct is boxed and a copy is
                    // kept. Later changes to obj would not reach the stored row.
                    InnerList.Add(obj);
                }

            }

            finally
            {
                // The reader is null only if ExecuteReader or an earlier step threw; otherwise it
                // is closed here on success and on error.
                if (dr != null)
                    dr.Close();

            }

        }
        #endregion

        #region Business Rules Override




        #endregion

        #region System.Object overrides

        #endregion

        #region Properties

        //NOTE: some of these columns should never been seen in a grid as they are just linking columns, but have to coordinate with where they are pulled from
        [Serializable()]
        public struct ClientListDetailedInfo
        {
            #region vars
            //Primary Table column names are used as return properties
            internal GridNameValueCellItem mClient;
            /// <summary>
            /// mClient, declared above, holds the client ID in Value and the name in Display.
            /// Equals and the Guid indexer compare on it.
            /// </summary>
            internal GridNameValueCellItem mHeadOffice;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mDispatchZone;
            internal GridNameValueCellItem mRegion;
            internal string mAccountNumber;
            internal string mDeliveryAddress;
            internal string mCity;
            internal string mStateProv;
            internal string mCountry;
            internal string mPostal;
            internal bool mActive;
            internal string mWebAddress;
            /// <summary>
            /// Pairs the last workorder ID with its service number text, or with "" when the number
            /// is 0.
            /// </summary>
            internal GridNameValueCellItem mWorkorder;
            /// <summary>
            /// A SmartDate, exposed through its DBValue by the last-service-date property.
            /// </summary>
            internal SmartDate mServiceDate;
            internal bool mBillHeadOffice;
            internal bool mUsesBanking;
            internal GridNameValueCellItem mContract;
            internal SmartDate mContractExpires;
            /// <summary>
            /// Already formatted text, filled from the Address helpers, not raw coordinates.
            /// </summary>
            internal string mLatitude;
            internal string mLongitude;
            internal string mCountryCode;
            /// <summary>
            /// Balances from the newest service bank row for the client, or 0 when none exists.
            /// </summary>
            internal decimal mHoursBalance;
            internal decimal mIncidentsBalance;
            internal decimal mCurrencyBalance;
            /// <summary>
            /// Fields with the P prefix come from the aPOSTAL join. Fields without it, such as
            /// mCity, come from aPHYSICAL.
            /// </summary>
            internal string mPDeliveryAddress;
            internal string mPCity;
            internal string mPStateProv;
            internal string mPCountry;
            internal string mPPostal;
            internal string mCustom1;
            internal string mCustom2;
            internal string mCustom3;
            internal string mCustom4;
            internal string mCustom5;
            internal string mCustom6;
            internal string mCustom7;
            internal string mCustom8;
            internal string mCustom9;
            internal string mCustom0;
            internal string mTechNotes;
            internal string mNotes;
            internal string mPopUpNotes;
            //Derived Contact
            internal string mContact;
            /// <summary>
            /// Filled from the client's own contact columns (ACONTACT, AEMAIL, APHONE1 to APHONE5,
            /// ACONTACTNOTES), not from a joined table.
            /// </summary>
            internal string mEmail;
            internal string mPhone1;
            internal string mPhone2;
            internal string mPhone3;
            internal string mPhone4;
            internal string mPhone5;
            internal string mContactNotes;
            #endregion vars
            #region public properties if needed
            //Tried to use attributes to change presentation but hard to inherit from and time consuming to build interfaces for this and don't need the niceties of a fully fleshed
            //out CSLA biz object so rolling my own properties
            public string LT_Address_Label_PostalDeliveryAddress { get { return mPDeliveryAddress; } }
            /// <summary>
            /// These getters only return the stored fields. Nothing is computed when they are read.
            /// </summary>
            public string LT_Address_Label_PostalCity { get { return mPCity; } }
            public string LT_Address_Label_PostalStateProv { get { return mPStateProv; } }
            public string LT_Address_Label_PostalCountry { get { return mPCountry; } }
            public string LT_Address_Label_PostalPostal { get { return mPPostal; } }
            public string LT_Client_Label_Custom1 { get { return mCustom1; } }
            public string LT_Client_Label_Custom2 { get { return mCustom2; } }
            public string LT_Client_Label_Custom3 { get { return mCustom3; } }
            public string LT_Client_Label_Custom4 { get { return mCustom4; } }
            public string LT_Client_Label_Custom5 { get { return mCustom5; } }
            public string LT_Client_Label_Custom6 { get { return mCustom6; } }
            public string LT_Client_Label_Custom7 { get { return mCustom7; } }
            public string LT_Client_Label_Custom8 { get { return mCustom8; } }
            public string LT_Client_Label_Custom9 { get { return mCustom9; } }
            public string LT_Client_Label_Custom0 { get { return mCustom0; } }
            /// <summary>
            /// The three notes properties carry "grid" in place of a table-qualified column name.
            /// </summary>
            [SqlColumnName("grid")]
            public string LT_Client_Label_TechNotes { get { return mTechNotes; } }
            [SqlColumnName("grid")]
            public string LT_Client_Label_Notes { get { return mNotes; } }
            [SqlColumnName("grid")]
            public string LT_Client_Label_PopUpNotes { get { return mPopUpNotes; } }
            /// <summary>
            /// The attribute names the display column and the ID column as they appear in the SQL
            /// above. Grid criteria and sort text are expected to use these names.
            /// </summary>
            [SqlColumnName("aClient.aName", "aClient.aID")]
            public GridNameValueCellItem LT_O_Client { get { return mClient; } }
            [SqlColumnName("aHeadOffice.aName", "aHeadOffice.aID")]
            public GridNameValueCellItem LT_O_HeadOffice { get { return mHeadOffice; } }
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }
            public string LT_Client_Label_AccountNumber { get { return mAccountNumber; } }
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            public GridNameValueCellItem LT_O_ClientGroup { get { return mClientGroup; } }
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            public GridNameValueCellItem LT_O_DispatchZone { get { return mDispatchZone; } }
            public string LT_Address_Label_DeliveryAddress { get { return mDeliveryAddress; } }
            public string LT_Address_Label_City { get { return mCity; } }
            public string LT_Address_Label_StateProv { get { return mStateProv; } }
            public string LT_Address_Label_Country { get { return mCountry; } }
            public string LT_Address_Label_Postal { get { return mPostal; } }
            public bool LT_Client_Label_Active { get { return mActive; } }
            public string LT_Client_Label_WebAddress { get { return mWebAddress; } }
            /// <summary>
            /// Sorting or filtering this cell refers to the service number, while its ID is the
            /// client's last workorder ID, not the service row's own ID.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aClient.aLastWorkorderID")]
            public GridNameValueCellItem LT_UI_Label_LastWorkorder { get { return mWorkorder; } }
            [SqlColumnName("aClient.aLastServiceDate")]
            public object LT_UI_Label_LastServiceDate { get { return mServiceDate.DBValue; } }
            public bool LT_Client_Label_UsesBanking { get { return mUsesBanking; } }
            public bool LT_Client_Label_BillHeadOffice { get { return mBillHeadOffice; } }
            [SqlColumnName("aContract.aName", "aClient.aContractID")]
            public GridNameValueCellItem LT_O_Contract { get { return mContract; } }
            [SqlColumnName("aClient.aContractExpires")]
            public object LT_Client_Label_ContractExpires { get { return mContractExpires.DBValue; } }
            public string LT_Address_Label_Latitude { get { return mLatitude; } }
            public string LT_Address_Label_Longitude { get { return mLongitude; } }
            public string LT_Address_Label_CountryCode { get { return mCountryCode; } }
            /// <summary>
            /// The attribute names the select alias HOURSBAL. Filter text that uses this name is
            /// rewritten into the full subquery in DataPortal_Fetch.
            /// </summary>
            [SqlColumnName("HOURSBAL")]
            public decimal LT_ServiceBank_Label_HoursBalance { get { return mHoursBalance; } }
            [SqlColumnName("INCIDENTSBAL")]
            public decimal LT_ServiceBank_Label_IncidentsBalance { get { return mIncidentsBalance; } }
            [SqlColumnName("CURRENCYBAL")]
            public decimal LT_ServiceBank_Label_CurrencyBalance { get { return mCurrencyBalance; } }


            //Derived columns
                        //Additions to contact item 
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Contact { get { return mContact; } }
            /// <summary>
            /// Marked with the email URL display type; the other contact fields use plain text, and
            /// contact notes use multi-line text.
            /// </summary>
            [Display(DisplayType.URL_Email)]
            public string LT_Client_Label_Email { get { return mEmail; } }
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Phone1 { get { return mPhone1; } }
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Phone2 { get { return mPhone2; } }
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Phone3 { get { return mPhone3; } }
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Phone4 { get { return mPhone4; } }
            [Display(DisplayType.Text)]
            public string LT_Client_Label_Phone5 { get { return mPhone5; } }
            [Display(DisplayType.MultiLineText)]
            public string LT_Client_Label_ContactNotes { get { return mContactNotes; } }
            #endregion public properties if needed

            //See Client.cs for more notes on Equals in lists. 
            public bool Equals(ClientListDetailedInfo obj)
            {
                // Two rows are equal when their client IDs match, whatever their other fields.
                // This is an overload, not an override of object.Equals, so it is used only when
                // the argument is typed as ClientListDetailedInfo, as it is in Contains.
                return mClient.Value.Equals(obj.mClient.Value);
            }
        }

        //The report key for this type
        public static string ReportKey
        {
            // A fixed key string for this list type, the same on every call.
            get { return "ClientListDetailed"; }
        }

        public static string IDField
        {
            // Reuses the ID field name defined by ClientList rather than a name of its own.
            get { return ClientList.IDField; }
        }

        //Used for most grids and needs to be a name that exists in the XML of the grid usually aXXX.
        public static string IDFieldDetailed
        {
            // Returns the same value as IDField, so grid code that asks for either name gets one
            // field.
            get { return ClientList.IDField; }//same as base list ID because kisses, you should use same convention in basic and detailed anyway
        }

        #endregion

        #region Data Access Portal 

        #region Criteria
        //Criteria is typically the ID or nul or for complex lists will be whatever gets passed in
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Null selects the filter branch in DataPortal_Fetch; any non-null list, even one
            /// built by Get with a filter, selects the ID branch.
            /// </summary>
            public List<Guid> IDList;
            /// <summary>
            /// Read only in the filter branch, where it supplies both the WHERE text and the sort
            /// order.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// Used only in the filter branch: a value above 0 becomes a TOP clause, and 0 or less
            /// means no limit.
            /// </summary>
            public int MaxRecords;

            /// <summary>
            /// Stores the arguments unchanged. The ID list is kept by reference, so the caller's
            /// list is what gets read when the fetch runs.
            /// </summary>
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {

                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion

        #endregion

        #region Constructor
        /// <summary>
        /// Protected, so outside code gets instances only through the factories; the data portal
        /// builds the instance it fills.
        /// </summary>
        protected ClientListDetailed() { }
        #endregion

        #region Indicator and other Read helpers

        /// <summary>
        /// Unboxes and returns a copy of the stored struct. An out-of-range index throws from
        /// InnerList.
        /// </summary>
        public ClientListDetailedInfo this[int Item]
        {
            get { return (ClientListDetailedInfo)InnerList[Item]; }
        }

        /// <summary>
        /// Scans the rows in order and returns the first client name whose ID matches. It never
        /// returns null: an unknown ID gives "Missing: " followed by the GUID's default string
        /// form.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ClientListDetailedInfo obj in InnerList)
                {
                    if (obj.mClient.Value == ItemID)
                        return obj.mClient.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// A linear scan that uses the ID-only Equals overload. It returns true as soon as any row
        /// has the same client ID as obj.
        /// </summary>
        public bool Contains(ClientListDetailedInfo obj)
        {
            foreach (ClientListDetailedInfo item in InnerList)
            {
                if (item.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion
    }//eoc
}//eons
